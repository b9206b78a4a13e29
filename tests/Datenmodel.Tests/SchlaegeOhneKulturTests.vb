Imports Xunit
Imports Datenmodel.GrundDaten
Imports Datenmodel.Stuff.KeyFunktionen

''' <summary>
''' The support console's "schläge ohne anbau": a new PostDatenUpdate gives fields without a main
''' crop the fallback crop 219.
''' </summary>
<Collection("MariaDB")>
Public Class SchlaegeOhneKulturTests
    Private ReadOnly f As DatenbankFixture

    Public Sub New(fixture As DatenbankFixture)
        f = fixture
    End Sub

    <Fact>
    Public Sub Schlag_ohne_Kultur_bekommt_die_Ersatzkultur()
        Dim d = f.Daten
        Dim s As New Schlaege.Schlag(d.Grunddaten.Schlaege) With {.Name = "Ohne", .Erntejahr = 2026, .Betrieb = d.Grunddaten.Betriebe.BetriebsListe.Values.First}
        s.CreateNewId()
        d.Query(s.Speichern(False, True), True)

        Call New PostDatenUpdate().SchlaegeOhneKultur()

        Dim ersatz = GetUUIDfromValue(UUIDArt.Kultur, 219).Value
        Assert.Equal(ersatz, s.Hauptkultur.Id)
        Assert.Equal(ersatz.ToString, f.Wert($"SELECT Hauptkultur FROM schlag WHERE Id='{s.Id}'"))
    End Sub
End Class
