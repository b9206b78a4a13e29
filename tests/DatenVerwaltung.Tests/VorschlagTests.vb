Imports DatenVerwaltung.MitarbeiterVerwaltung

''' <summary>
''' The proposal of a new adviser or provider can be sent once its five fields are filled; the
''' organisation's name goes into the proposal.
''' </summary>
Public Class VorschlagTests

    <Fact>
    Public Sub AusgefuellterVorschlagIstSendebereit()
        Dim VS As New Vorschlag With {.Base = New Datenmodel.DienstLeister With {.VorschlagTyp = Datenmodel.VorschlagsTypen.Berater}}
        VS.Organisation = "Beratungsring Neckar"
        VS.PLZ = "72070"
        VS.Ort = "Tübingen"
        VS.Telefon = "07071 12345"
        VS.EMail = "info@beratung.example"
        For Each Feld In {"Organisation", "PLZ", "Ort", "Telefon", "EMail"}
            Assert.Equal("", VS(Feld))
        Next
        Assert.True(VS.DatenOK)
        Assert.Contains("""Nachname"":""Beratungsring Neckar""", VS.Base.toJson())
    End Sub
End Class
