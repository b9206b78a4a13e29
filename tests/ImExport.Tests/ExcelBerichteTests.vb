Imports ClosedXML.Excel
Imports Datenmodel.Buchen
Imports ImExport.ExportExcel

''' <summary>
''' Reports with sum rows and reports of the current-year scope, written through
''' CreateObject("Excel.Application") and read back from the workbook shown.
''' </summary>
Public Class ExcelBerichteTests
    Inherits ExcelTest

    ''' <summary>
    ''' Current-year scope for the background exports. It runs from 1 January to 31 December of the
    ''' year the test runs in, so the bookings dated 2 April fall inside it.
    ''' </summary>
    Private ReadOnly jahr As New ZeitModell With {.Umfang = ExportUmfang.AktuellesJahr, .Von = New Date(Now.Year, 1, 1), .Bis = New Date(Now.Year, 12, 31)}

    Public Sub New(fixture As DatenbankFixture)
        MyBase.New(fixture)
    End Sub

    ''' <summary>A booked collective booking of one field on 2 April of this year, saved as the program saves it.</summary>
    Private Function Buchung(s As GrundDaten.Schlaege.Schlag, bereich As BuchungsBereich, ParamArray details As BuchungsDetailElementMaster()) As Sammelbuchung
        ' The booking is marked Gebucht and gets its own ID before any detail or assignment is
        ' attached to it.
        Dim sb As New Sammelbuchung(f.Daten.Buchungen.Sammelbuchungen) With {.Bereich = bereich, .Status = BuchungsStatus.Gebucht}
        sb.CreateNewId()
        ' Each detail gets an ID of its own before it joins the booking's detail list.
        For Each d In details
            d.CreateNewId()
            sb.Details.Add(d)
        Next
        ' A single assignment ties the booking to the field, dated 2 April of the running year,
        ' which lies inside both the jahr scope and a calendar-year scope.
        Dim z As New BuchungsZuordnung(f.Daten.Buchungen.BuchungsZuordnungen) With {.Schlag = s, .Sammelbuchung = sb, .Datum = New Date(Now.Year, 4, 2)}
        z.CreateNewId()
        sb.Zuordnungen.Add(z)
        ' Saving goes through f.Daten.Query with what Speichern returns, the same pair of calls
        ' used for every object these tests store before an export reads it.
        f.Daten.Query(sb.Speichern(False, True), True)
        Return sb
    End Function

    ''' <summary>A variety sown in plants (Pfl.), saved as the program saves it.</summary>
    Private Function SorteInPflanzen(name As String, gruppe As GrundDaten.KulturGruppen.KulturGruppe) As Datenmodel.Betriebsmittel.Sorten.Sorte
        ' The dosing unit is looked up by the name "Pfl.", which the tests below expect the
        ' reports to print next to the plant counts.
        Dim sorte As New Datenmodel.Betriebsmittel.Sorten.Sorte(f.Daten.Betriebsmittel.Saatgut) With {
            .Name = name, .KulturGruppe = gruppe, .DosierEH = f.Daten.Stammdaten.DosierEH.getEinheit("Pfl.")}
        sorte.CreateNewId()
        f.Daten.Query(sorte.Speichern(False, True), True)
        Return sorte
    End Function

    ''' <summary>Runs the export in the background, as the output menu does, and waits for its end.</summary>
    Private Function ImHintergrund(modus As ExportModus) As IXLWorksheet
        Dim export As New ExportToExcel
        Dim fertig As New Threading.ManualResetEventSlim
        ' The handler ignores the mode it receives and only releases the wait below.
        AddHandler export.AusgabeErfolgt, Sub(m) fertig.Set()
        ' Exportieren returns before the workbook is shown, so the result cannot be read straight
        ' after this call.
        export.Exportieren(modus, jahr)
        ' Fails the test if the finish event does not arrive within 30 seconds.
        Assert.True(fertig.Wait(30000))
        Return Ergebnis()
    End Function

    <Fact>
    Public Sub Weidetagebuch_summiert_per_Formel()
        ' The second argument is the field number; the tests below read the field's area as 2.5
        ' ha.
        Dim s = f.NeuerSchlag("Koppel am Bach", 94)
        ' The made-up animal type carries N 5, P 2 and K 6, and the group RINDER selects the
        ' cattle factor of 0.7 used in the expected value.
        Dim rind As New Stammdaten.Tierarten.Tierart(999, "R", 0, 0, 1, "Weiderind", "wr", Nothing) With {
            .DungInfo = New Stammdaten.Tierarten.Tierart.WDTier With {.N = 5, .P = 2, .K = 6, .Gruppe = "RINDER"}}
        ' 10 animals graze the field for 30 days at 24 hours a day.
        Buchung(s, BuchungsBereich.Weide, New WeideDetail(WeideDetails.Instance(Nothing)) With {.Tierart = rind, .Tierzahl = 10, .Tage = 30, .Stunden = 24})

        ' The workbook is read right after ExportierenSync returns, so the test relies on that
        ' call finishing the output first.
        Call New ExportToExcel().ExportierenSync(ExportModus.Weidetagebuch)

        Dim ws = Ergebnis()
        ' Zeile fails unless exactly one used cell holds the field's name; the grazing rows are
        ' counted from that row.
        Dim z = Zeile(ws, "Koppel am Bach")
        ' N 5 × 0.7 (cattle) × 30 of the year's days × 10 animals.
        Dim n = 5 * 0.7 * 30 / If(Date.IsLeapYear(Now.Year), 366, 365) * 10
        ' In a non-leap year the value is 5 × 0.7 × 30 / 365 × 10 ≈ 2.877. It is compared to 9
        ' decimal places two rows below the name.
        Assert.Equal(n, ws.Cell(z + 2, "K").GetDouble(), 9)
        ' The total row three rows down must hold a live SUM over the two rows under the name, not
        ' a pasted number.
        Assert.Equal($"SUM(K{z + 1}:K{z + 2})", ws.Cell(z + 3, "K").FormulaA1)
        ' ClosedXML evaluates the formula, and with one grazing entry the sum equals that entry.
        Assert.Equal(n, ws.Cell(z + 3, "K").GetDouble(), 9)
    End Sub

    <Fact>
    Public Sub Betriebsmittel_des_aktuellen_Jahres_je_Mittel()
        Dim s = f.NeuerSchlag("Lange Breite", 95)
        Dim kg = f.Daten.Stammdaten.DosierEH.getEinheit("kg")
        Dim details As New List(Of BuchungsDetailElementMaster)
        ' Quantities per hectare. On the 2.5 ha field they become 250 (Kornkali) and 500 (KAS 27).
        For Each m In {("Kornkali", 100.0), ("KAS 27", 200.0)}
            Dim md As New Datenmodel.Betriebsmittel.MineralDuenger(f.Daten.Betriebsmittel.Mineralduenger) With {.Name = m.Item1, .DosierEH = kg}
            md.CreateNewId()
            f.Daten.Query(md.Speichern(False, True), True)
            details.Add(New MdDetail(MDDetails.Instance(Nothing)) With {.Mittel = md, .Menge = m.Item2})
        Next
        Buchung(s, BuchungsBereich.Mineraldüngung, details.ToArray)

        Dim ws = ImHintergrund(ExportModus.Mittel)

        ' Each fertiliser has its own row: KAS 27 is expected first and Kornkali directly under
        ' it.
        Dim z = Zeile(ws, "KAS 27")
        ' Column F holds the totals for the field area, 200 × 2.5 = 500 and 100 × 2.5 = 250.
        Assert.Equal({500.0, 250.0}, {ws.Cell(z, "F").GetDouble(), ws.Cell(z + 1, "F").GetDouble()})
        ' On the Kornkali row, column C holds the name and G the dosing unit kg.
        Assert.Equal({"Kornkali", "kg"}, {ws.Cell(z + 1, "C").GetString(), ws.Cell(z + 1, "G").GetString()})
        ' The row above the first fertiliser carries the group heading in column B.
        Assert.Equal("Mineralduenger", ws.Cell(z - 1, "B").GetString())
    End Sub

    <Fact>
    Public Sub Maschineneinsatz_des_aktuellen_Jahres()
        ' Type and accounting mode are taken from existing master data by key; the report must
        ' show the accounting mode's name in column E.
        Dim m As New GrundDaten.Maschinen.Maschine(f.Daten.Grunddaten.Maschinen) With {
            .Name = "Pflug PV 4", .MaschinenTyp = f.Daten.Stammdaten.MaschinenTyp.GetElement(10), .Abrechnungsmodus = f.Daten.Stammdaten.Abrechnungsmodus.GetElement(1)}
        m.CreateNewId()
        f.Daten.Query(m.Speichern(False, True), True)
        Dim kombi As New GrundDaten.MaschinenKombinationen.MaschinenKombi(f.Daten.Grunddaten.MaschinenKombinationen) With {.Name = "Pflügen"}
        ' The combination holds one use entry, which links this machine back to the combination.
        kombi.MaschinenEinsatzListe.Add(New GrundDaten.MaschinenEinsaetze.MaschinenEinsatz(f.Daten.Grunddaten.MaschinenEinsatz) With {.Maschine = m, .Kombination = kombi})
        ' The combination is set on the booking that Buchung returns, for a mechanical booking on
        ' a new field.
        Buchung(f.NeuerSchlag("Sandacker", 96), BuchungsBereich.Mechanisch).MaschinenKombi = kombi

        Dim ws = ImHintergrund(ExportModus.MaschinenEinsatz)

        Dim z = Zeile(ws, "Pflug PV 4")
        ' Column D holds the worked area, which is the field's 2.5 ha.
        Assert.Equal(2.5, ws.Cell(z, "D").GetDouble())
        Assert.Equal(m.Abrechnungsmodus.Name, ws.Cell(z, "E").GetString())
    End Sub

    <Fact>
    Public Sub Gemuesesorten_einer_Pflanzung()
        Dim s = f.NeuerSchlag("Gartenland", 97)
        ' The variety shares the field's main crop group, so the test expects it under that
        ' group's heading row.
        Dim sorte = SorteInPflanzen("Rucola Runway", s.Hauptkultur.Kulturgruppe)
        ' 20000 plants/ha on 2.5 ha.
        Buchung(s, BuchungsBereich.Bestellung, New BeDetail(BEDetails.Instance(Nothing)) With {.Mittel = sorte, .Menge = 20000})

        Call New ExportToExcel().ExportierenSync(ExportModus.GemueseSorten)

        Dim ws = Ergebnis()
        ' The variety's row is found by name; the group heading sits on the row above it.
        Dim z = Zeile(ws, "Rucola Runway")
        Assert.Equal(s.Hauptkultur.Kulturgruppe.Name, ws.Cell(z - 1, "B").GetString())
        ' The heading row carries the field area of 2.5 ha in column D.
        Assert.Equal(2.5, ws.Cell(z - 1, "D").GetDouble())
        ' 20000 × 2.5 = 50000 plants, both on the variety row and two rows down in the total.
        Assert.Equal({50000.0, 50000.0}, {ws.Cell(z, "E").GetDouble(), ws.Cell(z + 2, "E").GetDouble()})
        Assert.Equal("Pfl.", ws.Cell(z, "F").GetString())
    End Sub

    <Fact>
    Public Sub Aberntung_in_der_Grundeinheit()
        Dim s = f.NeuerSchlag("Rucolabeet", 98)
        ' 180 dt/ha (the crop's unit) on 2.5 ha: 450 dt.
        Buchung(s, BuchungsBereich.Ernte, New ErDetail(ERDetails.Instance(Nothing)) With {.Mittel = s.Hauptkultur, .Menge = 180})
        ' The variety's crop group is fetched from base data by a fixed Guid, not taken from the
        ' field's main crop.
        Dim sorte = SorteInPflanzen("Kohlrabi Azur", f.Daten.Grunddaten.KulturGruppen(New Guid("AAAAAAAA-AAAA-AAAA-0008-000000000096")))
        ' 12000 plants/ha on 2.5 ha: 30000 plants, so 45000 kg give 1.5 kg/Pfl.
        Buchung(s, BuchungsBereich.Bestellung, New BeDetail(BEDetails.Instance(Nothing)) With {.Mittel = sorte, .Menge = 12000})

        Call New ExportToExcel().ExportierenSync(ExportModus.GemueseAberntung)

        Dim ws = Ergebnis()
        Dim z = Zeile(ws, "Rucolabeet")
        ' Checks the premise first: the crop is dosed in dt, so the report has to convert 450 dt
        ' to 45000 kg at 100 kg per dt.
        Assert.Equal("dt", s.Hauptkultur.DosierEH.Name)
        ' The harvest sits on the row under the field's name: quantity in G, unit in H.
        Assert.Equal(45000.0, ws.Cell(z + 1, "G").GetDouble())
        Assert.Equal("kg", ws.Cell(z + 1, "H").GetString())
        ' 45000 kg over 12000 × 2.5 = 30000 plants gives 1.5 kg per plant in J, with its unit in
        ' K.
        Assert.Equal(1.5, ws.Cell(z + 1, "J").GetDouble())
        Assert.Equal("kg/Pfl.", ws.Cell(z + 1, "K").GetString())
    End Sub

    <Fact>
    Public Sub Aberntung_in_Gebinden()
        Dim s = f.NeuerSchlag("Kistenbeet", 84)
        ' A crate of 1 t, saved like the other master data before the booking refers to it.
        Dim kiste As New GrundDaten.Verpackungen.Verpackung(f.Daten.Grunddaten.Verpackungen) With {
            .Name = "Kiste 1 t", .DosierEH = f.Daten.Stammdaten.DosierEH.getEinheit("t"), .Menge = 1}
        kiste.CreateNewId()
        f.Daten.Query(kiste.Speichern(False, True), True)
        ' 10 crates of 1 t as the booking screen stores them: the total in the crate's unit (t).
        Buchung(s, BuchungsBereich.Ernte, New ErDetail(ERDetails.Instance(Nothing)) With {.Mittel = s.Hauptkultur, .Verpackung = kiste, .Gebinde = 10, .GesamtMenge = 10})

        Call New ExportToExcel().ExportierenSync(ExportModus.GemueseAberntung)

        Dim ws = Ergebnis()
        ' 10 crates × 1 t = 10 t, expected as 10000 kg in column G under the field's row.
        Assert.Equal(10000.0, ws.Cell(Zeile(ws, "Kistenbeet") + 1, "G").GetDouble())
    End Sub

    <Fact>
    Public Sub Anlage5_mit_dem_Weidegang_des_Jahres()
        ' A year of its own, so no other test's bookings count.
        Const j = 2012
        ' The third argument ties the new field to the year 2012.
        Dim s = f.NeuerSchlag("Weidekamp", 58, j)
        Dim kuh As New Stammdaten.Tierarten.Tierart(998, "R", 0, 0, 1, "Weidekuh", "wk", Nothing) With {
            .DungInfo = New Stammdaten.Tierarten.Tierart.WDTier With {.N = 100, .P = 40, .Gruppe = "RINDER"}}
        ' 10 animals × 73 days × 12 of 24 hours give 365 full animal-days.
        Buchung(s, BuchungsBereich.Weide, New WeideDetail(WeideDetails.Instance(Nothing)) With {.Tierart = kuh, .Tierzahl = 10, .Tage = 73, .Stunden = 12})
        ' The farm's own manure as a year value, with no quantity at the start of the year.
        Dim wd As New Datenmodel.Betriebsmittel.WirtschaftsDuenger(f.Daten.Betriebsmittel.Wirtschftsduenger) With {
            .Name = "Jahreswert 2012", .Betrieb = f.Daten.AktuellerBetrieb, .Jahr = j, .NGehalt = 5, .NwirkGruenland = 50,
            .WirtschaftsduengerTyp = f.Daten.Stammdaten.WirtschaftsduengerTyp.GetElement(4), .DosierEH = f.Daten.Stammdaten.DosierEH.getEinheit("m³")}
        ' The manure's year value is saved before its start quantity, which refers to it.
        wd.CreateNewId()
        f.Daten.Query(wd.Speichern(False, True), True)
        Dim start As New Datenmodel.Betriebsmittel.BetriebsmittelJahresStartMengen.BetriebsmittelJahresStartMenge(f.Daten.Betriebsmittel.JahresStartMengen) With {
            .Jahr = j, .Betrieb = f.Daten.AktuellerBetrieb, .Mittel = wd, .Menge = 0}
        start.CreateNewId()
        ' The start quantity of 0 is saved for the same farm and year as the manure.
        f.Daten.Query(start.Speichern(False, True), True)

        ' The year is handed over directly, with the scope keiner, instead of a date range.
        Call New ExportToExcel().ExportierenSync(ExportModus.FoerderProtokoll, ExportUmfang.keiner, j)

        ' The appendix is read from its named sheet, not from the first sheet.
        Dim ws = Mappe().Worksheet("Anlage 5 DueV")
        ' 10 animals for 12 hours a day over 73 days make one animal-year: N 100 × 0.7 (cattle)
        ' and P 40.
        Assert.Equal(70.0, ws.Cell("I21").GetDouble(), 9)
        ' P is taken without the cattle factor: 40 for the one animal-year.
        Assert.Equal(40.0, ws.Cell("L21").GetDouble(), 9)
    End Sub
End Class
