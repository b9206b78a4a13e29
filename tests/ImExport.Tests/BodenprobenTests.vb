Imports ImExport.Bodenproben

''' <summary>
''' Lab result files: the lab recognised by its header row, the values read into soil samples with
''' their content classes, and the samples stored through the data model.
''' </summary>
Public Class BodenprobenTests
    Inherits DatenbankTest

    Public Sub New(fixture As DatenbankFixture)
        MyBase.New(fixture)
    End Sub

    <Fact>
    Public Sub Laborkopf_erkannt_Klassen_aus_den_Schwellen_der_Bodenart_und_gespeichert()
        Dim erkennen As New BodenProbenErkennen With {.Datei = Datei("AgroLab.csv")}
        erkennen.Einlesen(False)

        Dim labor = Assert.IsType(Of AgroLab)(erkennen.Ergebnis)
        Assert.Equal(2, labor.ProbenListe.Count)
        Dim bach = labor.ProbenListe(0)
        Assert.Equal("Am Bach", bach.Name)
        Assert.Equal("B101", bach.ProbenNr)
        Assert.Equal(#3/12/2025#, bach.Datum)
        Assert.Equal(6.4, bach.pHWert)
        ' sandy loam (group 2): P2O5 15 ≤ 24 → C, K2O 20 ≤ 25 → C, Mg 5 ≤ 7 → B
        Assert.Equal("sL", bach.Bodenart.Id)
        Assert.Equal({"C", "C", "B"}, {bach.PKlasse.Id, bach.KKlasse.Id, bach.MgKlasse.Id})
        ' sand (group 1): P2O5 30 ≤ 34 → D, K2O 10 ≤ 15 → C, Mg 1 ≤ 2 → A
        Dim hof = labor.ProbenListe(1)
        Assert.Equal({"D", "C", "A"}, {hof.PKlasse.Id, hof.KKlasse.Id, hof.MgKlasse.Id})

        erkennen.Ergebnis.Speichern()
        Assert.Equal(15.0, CDbl(f.Wert("SELECT P2O5Gehalt FROM bodenproben WHERE Name='Am Bach'")))
        Assert.Equal("D", f.Wert("SELECT PKlasse FROM bodenproben WHERE Name='Hinterm Hof'"))
    End Sub
End Class
