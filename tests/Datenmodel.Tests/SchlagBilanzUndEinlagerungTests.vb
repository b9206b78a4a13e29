Imports Xunit
Imports Datenmodel.Buchen
Imports Datenmodel.GrundDaten
Imports Datenmodel.Stuff.KeyFunktionen

''' <summary>
''' A field's fertiliser balance around a catch crop, the link between a field and its follow-up
''' field when both are read again, and a storage intake with its booking after the next start.
''' </summary>
<Collection("MariaDB")>
Public Class SchlagBilanzUndEinlagerungTests
    Private ReadOnly f As DatenbankFixture
    Private ReadOnly d As Daten

    Public Sub New(fixture As DatenbankFixture)
        f = fixture
        d = fixture.Daten
    End Sub

    Private Function NeuerSchlag(name As String, jahr As Integer) As Schlaege.Schlag
        Dim s As New Schlaege.Schlag(d.Grunddaten.Schlaege) With {.Name = name, .Flaeche = 2, .Erntejahr = jahr,
            .Hauptkultur = d.Grunddaten.Kulturen(GetUUIDfromValue(UUIDArt.Kultur, 1).Value),
            .Betrieb = d.Grunddaten.Betriebe.BetriebsListe.Values.First}
        s.CreateNewId()
        Return s
    End Function

    ''' <summary>
    ''' One booking of the field with one detail, kept in memory as the loaded bookings are.
    ''' </summary>
    Private Sub Buchen(s As Schlaege.Schlag, bereich As BuchungsBereich, datum As Date, detail As BuchungsDetailElementMaster)
        Dim sb As New Sammelbuchung(d.Buchungen.Sammelbuchungen, bereich)
        sb.CreateNewId()
        detail.CreateNewId()
        detail.Sammelbuchung = sb
        sb.Details.Add(detail)
        Dim z As New BuchungsZuordnung(d.Buchungen.BuchungsZuordnungen) With {.Schlag = s, .Sammelbuchung = sb, .Datum = datum}
        z.CreateNewId()
        sb.Zuordnungen.Add(z)
        s.BuchungsZuordnungen(z.Id.Value) = z
    End Sub

    <Fact>
    Public Sub Guelle_kurz_vor_der_Aussaat_der_Hauptkultur_zaehlt_trotz_Zwischenfrucht()
        Dim s = NeuerSchlag("Bilanz", 2026)
        Dim zf = d.Betriebsmittel.Zwischenfruechte.ZFListe.Values.First
        Buchen(s, BuchungsBereich.Bestellung, #8/1/2025#, New BeDetail(BEDetails.Instance(d)) With {.Mittel = zf, .IstZwischenfrucht = True, .ZwischenfruchtAbfuhr = True})
        Buchen(s, BuchungsBereich.Bestellung, #9/20/2025#, New BeDetail(BEDetails.Instance(d)))
        Dim guelle = d.Betriebsmittel.Wirtschftsduenger.WDListe.Values.First(Function(w) w.NGehalt > 0)
        ' Nine days before the main crop's sowing: fertilises the main crop.
        Buchen(s, BuchungsBereich.Wirtschaftsdünger, #9/11/2025#, New WdDetail(WDDetails.Instance(d)) With {.Mittel = guelle, .GrundMenge = 20000})
        ' Two months before: fertilises the catch crop and stays out of the main crop's balance.
        Buchen(s, BuchungsBereich.Wirtschaftsdünger, #7/20/2025#, New WdDetail(WDDetails.Instance(d)) With {.Mittel = guelle, .GrundMenge = 30000})

        Dim info = s.GetDungInfos(0)

        Assert.Equal(guelle.NGehalt * 20000 / 1000, info.WdNges, 6)
    End Sub

    <Fact>
    Public Sub Vorschlag_und_Folgeschlag_bleiben_beim_Nachladen_verknuepft()
        Dim vor = NeuerSchlag("Vorjahr", 2025)
        Dim folge = NeuerSchlag("Folgejahr", 2026)
        folge.Vornummer = vor.Id
        folge.Vorschlag = vor
        vor.FolgeSchlag = folge
        d.Query(vor.Speichern(False, True), True)
        d.Query(folge.Speichern(False, True), True)

        ' Both rows are read again into the loaded fields, as a table refresh does.
        d.Grunddaten.Schlaege.readFromDatabase(New Datenbank.Querybuilder($"Id='{vor.Id}' OR Id='{folge.Id}'"))

        Assert.Same(vor, d.Grunddaten.Schlaege.GetElement(vor.Id.Value))
        Assert.Same(folge, d.Grunddaten.Schlaege.GetElement(folge.Id.Value))
        Assert.Same(folge, vor.FolgeSchlag)
        Assert.Same(vor, folge.Vorschlag)
    End Sub

    <Fact>
    Public Sub Einlagerung_kommt_mit_ihrer_Buchung_beim_naechsten_Start_zurueck()
        Dim s = NeuerSchlag("Ernte", 2026)
        d.Query(s.Speichern(False, True), True)
        Dim sb As New Sammelbuchung(d.Buchungen.Sammelbuchungen, BuchungsBereich.Ernte)
        sb.CreateNewId()
        Dim z As New BuchungsZuordnung(d.Buchungen.BuchungsZuordnungen) With {.Schlag = s, .Sammelbuchung = sb, .Datum = #8/1/2026#}
        z.CreateNewId()
        sb.Zuordnungen.Add(z)
        d.Query(sb.Speichern(False, True), True)
        Dim ein As New Lagerung.Einlagerungen.Einlagerung(d.Lagerung.Einlagerungen) With {.Datum = #8/1/2026#, .Menge = 40, .Sammelbuchung = sb}
        ein.CreateNewId()
        d.Query(ein.Speichern(False, True), True)
        Assert.Equal(sb.Id.ToString, f.Wert($"SELECT Sammelbuchung FROM einlagerung WHERE Id='{ein.Id}'"))

        Assert.True(f.Neustart())

        Dim geladen As Lagerung.Einlagerungen.Einlagerung = d.Lagerung.Einlagerungen.EinlagerListe(ein.Id.Value)
        Assert.NotNull(geladen)
        Assert.Same(d.Buchungen.Sammelbuchungen.GetElement(sb.Id.Value), geladen.Sammelbuchung)
        Assert.Equal(40.0, geladen.Menge)
    End Sub
End Class
