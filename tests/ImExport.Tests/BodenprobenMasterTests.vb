Imports ImExport.Bodenproben

''' <summary>
''' The rows of a lab file read into soil samples by the shared reader of the lab importers.
''' </summary>
Public Class BodenprobenMasterTests
    Inherits DatenbankTest

    Public Sub New(fixture As DatenbankFixture)
        MyBase.New(fixture)
    End Sub

    <Fact>
    Public Sub Leere_Bodenklasse_ohne_Bodenartspalte_laesst_Bodenart_und_Klassen_offen()
        Dim hessen As New LLHessen With {.ProbenDatum = #3/1/2025#}
        hessen.HeaderAnalyse({"BOD-STD_PrbBez", "BOD-STD_Schlag", "BOD-STD_Bodenart", "P2O5", "K2O", "Mg"})
        hessen.ZeileAuswerten({"1", "Rain", "m", "15", "20", "5"})
        hessen.ZeileAuswerten({"2", "Senke", "", "15", "20", "5"})

        ' Medium soil is sandy loam (group 2): P2O5 15 ≤ 24 → C, K2O 20 ≤ 25 → C, Mg 5 ≤ 7 → B.
        Dim rain = hessen.ProbenListe(0)
        Assert.Equal({"sL", "C", "C", "B"}, {rain.Bodenart.Id, rain.PKlasse.Id, rain.KKlasse.Id, rain.MgKlasse.Id})
        ' Without a soil class there is no soil type to take the thresholds from.
        Dim senke = hessen.ProbenListe(1)
        Assert.Null(senke.Bodenart)
        Assert.Equal({Nothing, Nothing, Nothing}, {senke.PKlasse, senke.KKlasse, senke.MgKlasse})
    End Sub
End Class
