Imports ImExport.ExportExcel

''' <summary>
''' Reports written into their templates through CreateObject("Excel.Application") (the Excel
''' stand-in on ClosedXML): the workbook the user would see is read back cell by cell.
''' </summary>
Public Class ExcelTests
    Inherits ExcelTest

    Public Sub New(fixture As DatenbankFixture)
        MyBase.New(fixture)
    End Sub

    <Fact>
    Public Sub Schlagliste_ab_Zeile_5()
        Dim a = f.NeuerSchlag("Oberfeld", 71)
        Dim b = f.NeuerSchlag("Unterfeld", 72)
        ' Starts at -1, so if AusgabeErfolgt is never raised, the value fails the assertion below.
        Dim fertig As ExportModus = -1
        Dim export As New ExportToExcel
        AddHandler export.AusgabeErfolgt, Sub(m) fertig = m

        ' The scope argument is left out; only the two fields in the list are exported.
        export.ExportierenSync(ExportModus.SchlagListe, , New List(Of GrundDaten.Schlaege.Schlag) From {a, b})

        ' The finish event has already fired, with its mode, by the time ExportierenSync returns.
        Assert.Equal(ExportModus.SchlagListe, fertig)
        Dim ws = Ergebnis()
        ' The template's sheet name is kept.
        Assert.Equal("Tabelle1", ws.Name)
        ' Data starts in row 5: field number in B, name in D, main crop in E and area in F.
        Assert.Equal(71.0, ws.Cell("B5").GetDouble())
        Assert.Equal("Oberfeld", ws.Cell("D5").GetString())
        Assert.Equal(a.Hauptkultur.Name, ws.Cell("E5").GetString())
        Assert.Equal(2.5, ws.Cell("F5").GetDouble())
        Assert.Equal("Unterfeld", ws.Cell("D6").GetString())
        ' D7 stays empty because only two fields were passed.
        Assert.True(ws.Cell("D7").IsEmpty)
    End Sub

    <Fact>
    Public Sub Maschinenliste_blendet_die_Zeilen_nach_der_letzten_Maschine_aus()
        Dim m As New GrundDaten.Maschinen.Maschine(f.Daten.Grunddaten.Maschinen) With {
            .Name = "Kreiselegge KE 3", .Beschreibung = "3 m", .Anschaffungspreis = 18000, .Nutzungsdauer = 12,
            .MaschinenTyp = f.Daten.Stammdaten.MaschinenTyp.GetElement(10), .Abrechnungsmodus = f.Daten.Stammdaten.Abrechnungsmodus.GetElement(1)}
        m.CreateNewId()
        f.Daten.Query(m.Speichern(False, True), True)

        Call New ExportToExcel().ExportierenSync(ExportModus.MaschinenListe)

        Dim ws = Ergebnis()
        ' The farm's name goes into B2 of the template.
        Assert.Equal(f.Daten.AktuellerBetrieb.Name, ws.Cell("B2").GetString())
        Dim z = Zeile(ws, "Kreiselegge KE 3")
        Assert.Equal("3 m", ws.Cell(z, "B").GetString())
        Assert.Equal(m.MaschinenTyp.Name, ws.Cell(z, "C").GetString())
        Assert.Equal(18000.0, ws.Cell(z, "E").GetDouble())
        ' The last used row of column A is taken as the end of the list.
        Dim letzte = ws.Column("A").CellsUsed().Max(Function(c) c.Address.RowNumber)
        ' The row right after the last machine stays visible, while the one after that and row
        ' 1650 far down are hidden.
        Assert.False(ws.Row(letzte + 1).IsHidden)
        Assert.True(ws.Row(letzte + 2).IsHidden)
        Assert.True(ws.Row(1650).IsHidden)
    End Sub

    <Fact>
    Public Sub Arbeitszeit_eines_Mitarbeiters_im_Kalenderjahr_ueber_die_Ausgabe_im_Hintergrund()
        Dim ma As New GrundDaten.Mitarbeitende.Mitarbeiter(f.Daten.Grunddaten.Mitarbeiter) With {.Name = "Jonas Ebert"}
        ma.CreateNewId()
        f.Daten.Query(ma.Speichern(False, True), True)
        Dim s = f.NeuerSchlag("Hofwiese", 91)
        ' The booking names the employee, which is what the single-employee export selects by.
        Dim sb As New Buchen.Sammelbuchung(f.Daten.Buchungen.Sammelbuchungen) With {.Bereich = Buchen.BuchungsBereich.Mechanisch, .Mitarbeiter = ma}
        sb.CreateNewId()
        ' 0.8 h per ha on 2.5 ha.
        Dim z As New Buchen.BuchungsZuordnung(f.Daten.Buchungen.BuchungsZuordnungen) With {.Schlag = s, .Sammelbuchung = sb, .Datum = New Date(Now.Year, 4, 2), .Dauer = 0.8}
        z.CreateNewId()
        sb.Zuordnungen.Add(z)
        f.Daten.Query(sb.Speichern(False, True), True)
        Dim export As New ExportToExcel
        Dim fertig As New Threading.ManualResetEventSlim
        AddHandler export.AusgabeErfolgt, Sub(modus) fertig.Set()

        ' The export covers this one employee over the calendar year and runs in the background,
        ' hence the wait below.
        export.Exportieren(ExportModus.EinzelMitarbeiter, New ZeitModell With {.Element = ma, .Umfang = ExportUmfang.Kalenderjahr})

        Assert.True(fertig.Wait(30000))
        Dim ws = Ergebnis()
        Assert.Equal("Jonas Ebert", ws.Cell("B3").GetString())
        ' One line per booking from row 5: the date in B and the hours in F, 0.8 × 2.5 = 2.0.
        Assert.Equal(New Date(Now.Year, 4, 2), ws.Cell("B5").GetDateTime())
        Assert.Equal(2.0, ws.Cell("F5").GetDouble(), 6)
        ' B6 being empty shows that only the one booking was listed.
        Assert.True(ws.Cell("B6").IsEmpty)
    End Sub

    <Fact>
    Public Sub Bodenuntersuchungen_je_Schlag_mit_Klassen_und_alten_Proben_markiert()
        Dim s = f.NeuerSchlag("Lehmkuhle", 92)
        ' The sample is dated six years back, so it falls on the "older than five years" side
        ' checked at the end.
        Dim probe As New GrundDaten.BodenProben.BUWert(f.Daten.Grunddaten.BodenProben) With {
            .Name = "Lehmkuhle", .ProbenNr = "L7", .Datum = Now.AddYears(-6), .Betrieb = f.Daten.AktuellerBetrieb,
            .P2O5Gehalt = 18, .K2OGehalt = 21, .MgGehalt = 6, .pHWert = 6.2, .KalkBedarf = 15,
            .PKlasse = f.Daten.Stammdaten.PKlasse.GetElement("C"), .KKlasse = f.Daten.Stammdaten.KKlasse.GetElement("C"),
            .MgKlasse = f.Daten.Stammdaten.MgKlasse.GetElement("B"), .Bodenart = f.Daten.Stammdaten.Bodenart.GetElement("sL"),
            .NutzTyp = f.Daten.Stammdaten.NutzTyp.GetElement(1)}
        probe.CreateNewId()
        f.Daten.Query(probe.Speichern(False, True), True)
        ' Weight 1 makes this sample the field's only one. It is added to the field's list and
        ' saved.
        Dim zo As New GrundDaten.BodenuntersuchungsZuordnungen.BUZuodnung(f.Daten.Grunddaten.ProbenZuodrnung) With {.Schlag = s, .Probe = probe, .Gewichtung = 1}
        zo.CreateNewId()
        s.BodenUntersuchungsZuordnungen.Add(zo)
        f.Daten.Query(zo.Speichern(False, True), True)

        Call New ExportToExcel().ExportierenSync(ExportModus.BodenuntersuchungAlle)

        Dim ws = Ergebnis()
        ' The field's row is found by its name; the sample's own name is the same text, but the
        ' sample row shows "L7 Lehmkuhle", so the match stays unique.
        Dim z = Zeile(ws, "Lehmkuhle")
        Assert.Equal(92.0, ws.Cell(z, "B").GetDouble())
        Assert.Equal("C", ws.Cell(z, "F").GetString())
        ' The field row carries the classes: P class C in F and Mg class B in J.
        Assert.Equal("B", ws.Cell(z, "J").GetString())
        ' Column L of the field row must take the fill colour of template cell I3.
        Assert.Equal(ws.Cell("I3").Style.Fill.BackgroundColor, ws.Cell(z, "L").Style.Fill.BackgroundColor)
        ' The row below the field is a header row with P2O5 in E.
        Assert.Equal("P2O5", ws.Cell(z + 1, "E").GetString())
        ' The sample row joins sample number and name in C, with the P2O5 content in E and the
        ' lime need in L.
        Assert.Equal("L7 Lehmkuhle", ws.Cell(z + 2, "C").GetString())
        Assert.Equal(18.0, ws.Cell(z + 2, "E").GetDouble())
        Assert.Equal(15.0, ws.Cell(z + 2, "L").GetDouble())
        ' Older than five years: the date takes the colour of J3.
        Assert.Equal(ws.Cell("J3").Style.Fill.BackgroundColor, ws.Cell(z + 2, "B").Style.Fill.BackgroundColor)
    End Sub

    <Fact>
    Public Sub Stoffstrombuch_des_Jahres_nach_Datum()
        ' Using last year means the booking dated January of this year lies outside the exported
        ' year.
        Dim jahr = Now.Year - 1
        Dim typ = f.Daten.Stammdaten.StoffStromTyp.GetList.OfType(Of Stammdaten.StoffStromTypen.StoffStromTyp).First
        ' The issue in September is saved before the receipt in March, and the January entry of
        ' the next year is saved last.
        For Each b In {(New Date(jahr, 9, 1), 12.5, True), (New Date(jahr, 3, 1), 40.0, False), (New Date(jahr + 1, 1, 5), 7.0, False)}
            Dim x As New GrundDaten.StoffStromBuchungen.StoffStromBuchung(f.Daten.Grunddaten.StoffStromBuchungen) With {
                .DosierEH = f.Daten.Stammdaten.DosierEH.getEinheit("t"), .Datum = b.Item1, .Menge = b.Item2, .Abgabe = b.Item3,
                .StoffStromTyp = typ, .Betrieb = f.Daten.AktuellerBetrieb}
            x.CreateNewId()
            f.Daten.Query(x.Speichern(False, True), True)
        Next

        Call New ExportToExcel().ExportierenSync(ExportModus.StoffStromListe, ExportUmfang.Detailiert, jahr)

        Dim ws = Ergebnis()
        Assert.Equal(f.Daten.AktuellerBetrieb.Name, ws.Cell("B3").GetString())
        ' Rows 7 and 8 are in date order, although the September entry was saved first.
        Assert.Equal({New Date(jahr, 3, 1), New Date(jahr, 9, 1)}, {ws.Cell("B7").GetDateTime(), ws.Cell("B8").GetDateTime()})
        ' Abgabe False is printed as Zugang and True as Abgabe.
        Assert.Equal({"Zugang", "Abgabe"}, {ws.Cell("C7").GetString(), ws.Cell("C8").GetString()})
        Assert.Equal(typ.Name, ws.Cell("D7").GetString())
        Assert.Equal(40.0, ws.Cell("E7").GetDouble())
        Assert.Equal("t", ws.Cell("F8").GetString())
        ' B9 stays empty, showing the next year's entry is left out.
        Assert.True(ws.Cell("B9").IsEmpty)
    End Sub

    <Fact>
    Public Sub Schlagbilanz_in_die_benannten_Zellen_der_Bilanzmappe()
        Dim s = f.NeuerSchlag("Brunnenstück", 93)

        ' The field balance is exported for this single field, with no scope.
        Call New ExportToExcel().ExportierenSync(ExportModus.DungFruchtEinzel, ExportUmfang.keiner, New List(Of GrundDaten.Schlaege.Schlag) From {s})

        Dim mappe = Me.Mappe()
        Dim acker = mappe.Worksheet("Acker_B")
        ' The cells named Name and Jahr.
        Assert.Equal(f.Daten.AktuellerBetrieb.Name, acker.Cell("B1").GetString())
        ' The year is written as a number.
        Assert.Equal(CDbl(Now.Year), acker.Cell("B3").GetDouble())
        ' The first field takes rows 10 and 11; without soil samples the classes read "(C)".
        Assert.Equal(93.0, acker.Cell("B10").GetDouble())
        Assert.Equal("Brunnenstück", acker.Cell("C10").GetString())
        Assert.Equal(s.Hauptkultur.Name, acker.Cell("C11").GetString())
        Assert.Equal(2.5, acker.Cell("E11").GetDouble())
        Assert.Equal("(C)", acker.Cell("T10").GetString())
        ' Each field takes two rows, so row 12 and beyond are hidden after the only field.
        Assert.False(acker.Row(11).IsHidden)
        Assert.True(acker.Row(12).IsHidden)
        ' No grassland field: its rows are hidden from row 10.
        Assert.True(mappe.Worksheet("Grünland_B").Row(10).IsHidden)
    End Sub

    <Fact>
    Public Sub Fehlende_Vorlage_meldet_den_Fehler_und_schliesst_die_Ausgabe_ab()
        Dim fehler As Exception = Nothing
        Dim meldung As EventHandler = Nothing
        ' Records the exception that RaisError reports instead of letting it be thrown.
        Dim h As Daten.RaisErrorEventHandler = Sub(ex, wo, r) fehler = ex
        AddHandler f.Daten.RaisError, h
        Dim fertig As ExportModus = -1
        Dim export As New ExportToExcel
        AddHandler export.AusgabeErfolgt, Sub(m) fertig = m
        Dim vorher = Environment.CurrentDirectory
        ' The test relies on the template being looked up from the current directory; pointing
        ' that at the temp folder leaves it unfound.
        Environment.CurrentDirectory = IO.Path.GetTempPath()
        Try
            export.ExportierenSync(ExportModus.MaschinenListe)
        Finally
            ' The directory and the handler are restored even if the export throws, so the change
            ' does not outlive this test.
            Environment.CurrentDirectory = vorher
            RemoveHandler f.Daten.RaisError, h
        End Try

        ' The missing template is reported as FileNotFoundException through RaisError.
        Assert.IsType(Of IO.FileNotFoundException)(fehler)
        ' The finish event still fires with the mode.
        Assert.Equal(ExportModus.MaschinenListe, fertig)
        ' No output folder exists because no workbook was shown.
        Assert.False(IO.Directory.Exists(ausgabe))
    End Sub
End Class
