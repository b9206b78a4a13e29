Imports Datenmodel
Imports Datenmodel.Lagerung
Imports DatenVerwaltung.LagerVerwaltung

''' <summary>
''' Fill level of a storage cell's current use, as the storage view and LagerVerwaltung show it.
''' </summary>
Public Class LagerTests
    Inherits DeutscheKultur

    ''' <summary>
    ''' Intakes count, removals and transfers out are taken off, transfers from other cells into
    ''' this use are added; deleted actions do not count. The level is the stock against capacity.
    ''' </summary>
    <Fact>
    Public Sub FuellstandAusEinAusUndUmlagerungen()
        Dim DModell = Daten.createInstance(False)
        If DModell.Lagerung.Umlagerungen Is Nothing Then DModell.Lagerung.Umlagerungen = New Umlagerungen(DModell)
        Dim Zelle As New LagerZellen.LagerZelle(Nothing) With {.Id = Guid.NewGuid, .Name = "Zelle 1", .Kapazitaet = 120}
        Dim Nutzung As New LagerNutzungen.LagerNutzung(Nothing) With {.Id = Guid.NewGuid, .LagerZelle = Zelle}
        Nutzung.LagerAktionsListe.Add(New Einlagerungen.Einlagerung(Nothing) With {.AktionsTyp = LagerAktionsTyp.Einlagerung, .Menge = 100})
        Nutzung.LagerAktionsListe.Add(New Einlagerungen.Einlagerung(Nothing) With {.AktionsTyp = LagerAktionsTyp.Einlagerung, .Menge = 50, .geloescht = True})
        Nutzung.LagerAktionsListe.Add(New Auslagerungen.Auslagerung(Nothing) With {.AktionsTyp = LagerAktionsTyp.Auslagerung, .Menge = 30})
        Nutzung.LagerAktionsListe.Add(New Umlagerungen.Umlagerung(Nothing) With {.AktionsTyp = LagerAktionsTyp.Umlagerung, .Menge = 20})
        Dim Zugang As New Umlagerungen.Umlagerung(Nothing) With {.Id = Guid.NewGuid, .Menge = 10, .ZielLager = Nutzung}
        DModell.Lagerung.Umlagerungen.UmlagerungsListe.Add(Zugang.Id.Value, Zugang)
        Try
            Dim Zeile As New VmLagerMitNutzung With {.Lagerzelle = Zelle, .Nutzung = Nutzung}
            Zeile.FuellStandBerechnen()
            Assert.Equal(60.0, Zeile.Bestand, 6)
            Assert.Equal(50.0, Zeile.FuellStand, 6)
        Finally
            DModell.Lagerung.Umlagerungen.UmlagerungsListe.Remove(Zugang.Id.Value)
        End Try
    End Sub
End Class
