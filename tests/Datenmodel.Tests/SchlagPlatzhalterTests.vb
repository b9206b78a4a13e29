Imports Xunit
Imports Datenmodel.GrundDaten

''' <summary>
''' A new field of the crop plan: SchlagVW gives it the placeholder "[Kultur festlegen]" as main
''' crop, Vorfrucht and Vor-Vorfrucht; it saves and is loaded by the next start.
''' </summary>
<Collection("MariaDB")>
Public Class SchlagPlatzhalterTests
    Private ReadOnly f As DatenbankFixture

    Public Sub New(fixture As DatenbankFixture)
        f = fixture
    End Sub

    <Fact>
    Public Sub Neuer_Schlag_mit_Platzhalterkultur_kommt_beim_naechsten_Start_zurueck()
        Dim d = f.Daten
        Dim platzhalter = d.Grunddaten.Kulturen.GetElement(Guid.Empty)
        Dim s As New Schlaege.Schlag(d.Grunddaten.Schlaege) With {.Name = "Ostfeld", .Flaeche = 3.2, .Erntejahr = 2026, .Betrieb = d.Grunddaten.Betriebe.BetriebsListe.Values.First,
            .Hauptkultur = platzhalter, .Vorkultur = platzhalter, .VorVorkultur = platzhalter}
        s.CreateNewId()
        d.Query(s.Speichern(False, True), True)

        Assert.True(f.Neustart())

        Dim geladen As Schlaege.Schlag = d.Grunddaten.Schlaege.GetElement(s.Id.Value)
        Assert.NotSame(s, geladen)
        Assert.Equal("Ostfeld", geladen.Name)
        Assert.Equal(3.2, geladen.Flaeche)
        Assert.Equal("[Kultur festlegen]", geladen.Vorkultur.Name)
    End Sub
End Class
