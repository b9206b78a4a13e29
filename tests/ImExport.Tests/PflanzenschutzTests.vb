Imports ImExport.Pflanzenschutz

''' <summary>
''' The automatic update of the farm's plant-protection products from the shared product schema
''' PSMittel on the database server (its name is fixed in the program's SQL).
''' </summary>
Public Class PflanzenschutzTests
    Inherits DatenbankTest

    Public Sub New(fixture As DatenbankFixture)
        MyBase.New(fixture)
    End Sub

    <Fact>
    Public Sub Geaenderte_Mittel_des_Servers_ersetzen_die_lokalen_mit_Indikationen()
        Dim db = "DB" & DatenbankFixture.Betrieb
        Dim mittel As New Betriebsmittel.PsMittel(f.Daten.Betriebsmittel.Pflanzenschutzmittel) With {.Name = "Altname", .PSNummer = "024711-00", .AusPSMListe = True}
        mittel.CreateNewId()
        f.Daten.Query(mittel.Speichern(False, True), True)
        Dim id = mittel.Id.Value
        Dim indi = Guid.NewGuid
        Dim serverStand = Now.AddDays(1).ToString("yyyy-MM-dd HH:mm:ss")
        DatenbankFixture.Ausfuehren("CREATE DATABASE IF NOT EXISTS PSMittel")
        For Each t In {"psmittel", "psindikation", "pswirkstoffgehalte", "pswirkstoffe", "kulturzo", "psauflagenzuordnung", "kontakt", "settings"}
            DatenbankFixture.Ausfuehren($"CREATE TABLE IF NOT EXISTS PSMittel.{t} LIKE {db}.{t}")
        Next
        DatenbankFixture.Ausfuehren(
            $"DELETE FROM PSMittel.settings WHERE Id='aaaaaaaa-aaaa-aaaa-0041-000000001028';" &
            $"INSERT INTO PSMittel.settings (Id, Wert) VALUES ('aaaaaaaa-aaaa-aaaa-0041-000000001028', '{serverStand}');" &
            $"INSERT INTO PSMittel.psmittel (Id, PSNummer, Name, AusPSMListe, Version) VALUES ('{id}', '024711-00', 'Neuname', 1, '{serverStand}');" &
            $"INSERT INTO PSMittel.psindikation (Id, PSmittel, Name, AusPSMliste) VALUES ('{indi}', '{id}', 'Apfel: Schorf', 1)")

        Assert.True(New PSautoUpdate().UpdateStarten(False))

        ' The products are written in the background, their indications after them.
        Dim bis = Now.AddSeconds(20)
        While Now < bis AndAlso f.Wert($"SELECT Name FROM psindikation WHERE PSmittel='{id}'") Is Nothing
            Threading.Thread.Sleep(200)
        End While
        Assert.Equal("Neuname", f.Wert($"SELECT Name FROM psmittel WHERE Id='{id}'"))
        Assert.Equal("Apfel: Schorf", f.Wert($"SELECT Name FROM psindikation WHERE PSmittel='{id}'"))
        Assert.Contains(f.Daten.Betriebsmittel.PSIndikationen.IndikationsListe(indi), f.Daten.Betriebsmittel.Pflanzenschutzmittel.PSListe(id).Indikationen)
        ' The farm's data date moves to the server's, so the next run loads nothing again.
        Assert.Equal(CDate(serverStand), f.Daten.AktuelleSettings.PSDatenStand)
    End Sub
End Class
