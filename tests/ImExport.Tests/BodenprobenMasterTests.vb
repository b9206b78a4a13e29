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

    <Fact>
    Public Sub Elementgehalte_werden_in_Oxidform_umgerechnet()
        Dim agrolab As New AgroLab With {.ProbenDatum = #3/1/2025#}
        agrolab.HeaderAnalyse({"Schlag", "P", "K"})
        agrolab.ZeileAuswerten({"Rain", "10", "10"})

        ' 10 mg P are 22.914 mg P2O5, 10 mg K are 12.045 mg K2O.
        Dim rain = agrolab.ProbenListe(0)
        Assert.Equal({22.914, 12.045}, {Math.Round(rain.P2O5Gehalt, 3), Math.Round(rain.K2OGehalt, 3)})
    End Sub
End Class
