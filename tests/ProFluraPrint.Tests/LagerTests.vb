Imports Datenmodel
Imports Datenmodel.Lagerung

''' <summary>
''' Storage record (Lagerung) and transport document (Transport) of a cell use.
''' </summary>
Public Class LagerTests
    Inherits BerichtTest

    ''' <summary>
    ''' Owner farm of the store "Halle Nord". The cell use below belongs to that store.
    ''' </summary>
    Private ReadOnly hof As GrundDaten.Betriebe.Betrieb = NeuerBetrieb("Hofmann")
    ''' <summary>
    ''' Each test adds its own actions to this cell use. xUnit builds a new class instance for every
    ''' test, so each test gets a fresh nutzung.
    ''' </summary>
    Private ReadOnly nutzung As LagerNutzungen.LagerNutzung

    ''' <summary>
    ''' Cell "Zelle 2" of the store "Halle Nord", filled with the crop group "Kartoffeln".
    ''' </summary>
    Public Sub New()
        ' The crop group list is created only when it is absent, so a list made by an earlier test
        ' is reused. The addToMap call below needs a list to exist.
        If DModell.Grunddaten.KulturGruppen Is Nothing Then DModell.Grunddaten.KulturGruppen = New GrundDaten.KulturGruppen(DModell).InitServer()
        Dim kartoffeln = NeueKultur("Kartoffeln", "A").Kulturgruppe
        ' The cell use stores only the group's Id as ProduktId. The group is registered in the map
        ' so that Id can be found, and the tests expect the name "Kartoffeln" in their output.
        DModell.Grunddaten.KulturGruppen.addToMap(kartoffeln)
        Dim halle As New LagerStandorte.LagerStandort(Nothing) With {.Name = "Halle Nord", .Betrieb = hof}
        ' A capacity of 120 is expected in the output as "120 t".
        Dim zelle As New LagerZellen.LagerZelle(Nothing) With {.Name = "Zelle 2", .Lager = halle, .Kapazitaet = 120, .LagerEinheit = Einheit(22)}
        nutzung = New LagerNutzungen.LagerNutzung(New LagerNutzungen(DModell)) With {
            .LagerZelle = zelle, .ProduktId = kartoffeln.Id.Value, .ProduktTyp = Stuff.KeyFunktionen.UUIDArt.KulturGruppe}
    End Sub

    <Fact>
    Public Sub LagerdokumentationListetAktionenNachDatum()
        ' The actions are added out of date order (20.10., then 15.09., then 01.10.), so the
        ' report must sort them itself.
        nutzung.LagerAktionsListe.Add(New LagerKontrollen.LagerKontrolle(Nothing) With {.Datum = #10/20/2024#, .LagerNutzung = nutzung, .Temperatur = 6, .Feuchte = 91})
        nutzung.LagerAktionsListe.Add(New Einlagerungen.Einlagerung(Nothing) With {.Datum = #9/15/2024#, .LagerNutzung = nutzung, .Menge = 85})
        ' This control is deleted and carries the distinctive temperature 99. The test checks at
        ' the end that 99 never reaches the PDF.
        nutzung.LagerAktionsListe.Add(New LagerKontrollen.LagerKontrolle(Nothing) With {.Datum = #10/1/2024#, .LagerNutzung = nutzung, .Temperatur = 99, .geloescht = True})

        ' Only the first page is read. Seiten deletes the file after reading it.
        Dim text = PdfLesen.Seiten(New ProFluraPrint.Lagerung("Lagerdokumentation.pdf").Create(nutzung))(0)

        Assert.Contains("Lagerdokumentation", text)
        Assert.Contains("Halle Nord", text)
        Assert.Contains("Zelle 2", text)
        Assert.Contains("120 t", text)
        Assert.Contains("Kartoffeln", text)
        ' IndexOf returns -1 for a missing line. The check below needs ein > 0, so the storage
        ' line must be found after the heading text. It also needs kontrolle > ein, so the later
        ' date must come after it even though it was added first.
        Dim ein = text.IndexOf("15.09.2024 Einlagerung 85 t Kartoffeln")
        Dim kontrolle = text.IndexOf("20.10.2024 Kontrolle Temperatur: 6°C Feuchte: 91%")
        Assert.True(ein > 0 AndAlso kontrolle > ein, text)
        Assert.DoesNotContain("99°C", text)              ' deleted actions are left out
    End Sub

    <Fact>
    Public Sub LagerdokumentationBeginntBeiVielenAktionenNeueSeite()
        ' This adds 90 daily controls, from tag 0 on 01.09.2024 to tag 89 on 29.11.2024. Each
        ' temperature equals its day offset, so the last control reads 89°C.
        For tag = 0 To 89
            nutzung.LagerAktionsListe.Add(New LagerKontrollen.LagerKontrolle(Nothing) With {.Datum = #9/1/2024#.AddDays(tag), .LagerNutzung = nutzung, .Temperatur = tag})
        Next

        Dim seiten = PdfLesen.Seiten(New ProFluraPrint.Lagerung("Lagerdokumentation.pdf").Create(nutzung))

        ' The 90 rows must overflow onto exactly one more page, and the last row must land there.
        Assert.Equal(2, seiten.Count)
        Assert.Contains("29.11.2024 Kontrolle Temperatur: 89°C", seiten(1))
    End Sub

    <Fact>
    Public Sub TransportdokumentNenntEmpfaengerWareUndVorladungen()
        ' The output should combine Menge 24 with the cell's crop group as "24 t Kartoffeln".
        ' VerladeTag differs from Datum, so the asserted "05.11.2024" checks the loading day.
        Dim aus As New Auslagerungen.Auslagerung(Nothing) With {
            .Datum = #11/4/2024#, .LagerNutzung = nutzung, .Menge = 24, .Empfaenger = NeuerBetrieb("Knollen GmbH"),
            .Spedition = "Fracht Müller", .Kennzeichen = "FR-XY 12", .VerladeTag = #11/5/2024#,
            .Vorladung1 = "Weizen", .Nass1 = False, .Desinfekt1 = "keine"}

        Dim seiten = PdfLesen.Seiten(New ProFluraPrint.Transport("Transportdokument.pdf").Create(aus))

        Assert.Single(seiten)
        Dim text = seiten(0)
        Assert.Contains("Transportdokument", text)
        Assert.Contains("Knollen GmbH", text)
        Assert.Contains("24 t Kartoffeln", text)
        Assert.Contains("Fracht Müller", text)
        Assert.Contains("FR-XY 12", text)
        Assert.Contains("05.11.2024", text)
        ' The first pre-load is numbered "1.", and Nass1 = False is expected as "Trocken".
        Assert.Contains("1. Weizen Trocken", text)
    End Sub

End Class
