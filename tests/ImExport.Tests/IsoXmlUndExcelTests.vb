Imports Datenmodel.Buchen
Imports ImExport.ExportExcel
Imports ImExport.ISOXML.Lesen

''' <summary>
''' Reports (Ökonomik, Weidetagebuch) read back from the workbook shown, and task data and field
''' boundaries of a terminal read the way the program reads them.
''' </summary>
Public Class IsoXmlUndExcelTests
    Inherits ExcelTest

    Public Sub New(fixture As DatenbankFixture)
        MyBase.New(fixture)
    End Sub

    ''' <summary>A booked collective booking on 2 April of this year over the fields, saved as the program saves it.</summary>
    Private Function Buchung(schlaege As GrundDaten.Schlaege.Schlag(), bereich As BuchungsBereich, ParamArray details As BuchungsDetailElementMaster()) As Sammelbuchung
        ' Like the one-field helper, but with one assignment per field, each dated 2 April of this
        ' year.
        Dim sb As New Sammelbuchung(f.Daten.Buchungen.Sammelbuchungen) With {.Bereich = bereich, .Status = BuchungsStatus.Gebucht}
        sb.CreateNewId()
        For Each d In details
            d.CreateNewId()
            sb.Details.Add(d)
        Next
        For Each s In schlaege
            Dim z As New BuchungsZuordnung(f.Daten.Buchungen.BuchungsZuordnungen) With {.Schlag = s, .Sammelbuchung = sb, .Datum = New Date(Now.Year, 4, 2)}
            z.CreateNewId()
            sb.Zuordnungen.Add(z)
        Next
        f.Daten.Query(sb.Speichern(False, True), True)
        Return sb
    End Function

    ''' <summary>A spreader (device class 5) known as ISOXML machine, used alone for mineral fertilising.</summary>
    Private Sub Streuer(clientName As String)
        ' Registers the client name as a known machine with a combination of the same name; the
        ' devices written by Terminal carry that name in their D attribute.
        f.BekannteMaschine(clientName, clientName, New GrundDaten.MaschinenKombinationen.MaschinenKombi(f.Daten.Grunddaten.MaschinenKombinationen) With {.Name = clientName, .Einsatzbereich = f.Daten.Stammdaten.Einsatzbereich.GetElement(4)})
    End Sub

    ''' <summary>
    ''' A terminal folder with one spreader and one task per entry, each logging the given DDIs of
    ''' its device; every record holds the minute and one value per DDI (status first). It is read
    ''' in the background until the bookings are saved.
    ''' </summary>
    Private Sub Terminal(ParamArray tasks() As (Client As String, Ddis As String(), Beginn As Date, Breite As Integer, Laenge As Integer, Werte As Integer()()))
        ' A fresh folder per call keeps the path stored with the bookings unique, which the count
        ' below filters on.
        Dim ordner = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "terminal_" & Guid.NewGuid.ToString("N"))).FullName
        Dim xml As New Text.StringBuilder("<ISO11783_TaskData VersionMajor=""4"" VersionMinor=""2"" DataTransferOrigin=""2"">")
        For n = 1 To tasks.Length
            Dim t = tasks(n - 1)
            ' Device n with a single element DET n.
            xml.Append($"<DVC A=""DVC{n}"" B=""Streuer"" D=""{t.Client}""><DET A=""DET{n}"" B=""1"" C=""1"" D=""Streuer"" E=""0"" F=""0""/>")
            Dim tim As New Text.StringBuilder("<TIM A="""" D=""4""><PTN A="""" B=""""/>")
            For i = 0 To t.Ddis.Length - 1
                ' Each DDI becomes a process data entry of the device and a DLV of the time log
                ' bound to DET n. The DLV position is the index written before each value in the
                ' binary log.
                xml.Append($"<DPD A=""{i + 1}"" B=""{t.Ddis(i)}"" D=""1"" E=""{t.Ddis(i)}""/>")
                tim.Append($"<DLV A=""{t.Ddis(i)}"" C=""DET{n}""/>")
            Next
            xml.Append("</DVC>")
            ' The log header TLG0000n.xml belongs to the binary log of the same name.
            IO.File.WriteAllText(IO.Path.Combine(ordner, $"TLG0000{n}.xml"), tim.Append("</TIM>").ToString)
            Using w As New IO.BinaryWriter(IO.File.Create(IO.Path.Combine(ordner, $"TLG0000{n}.bin")))
                For Each r In t.Werte
                    ' The first entry of a record is its minute offset from the task's start.
                    Dim zeit = t.Beginn.AddMinutes(r(0))
                    ' Record layout: time of day in ms (Int32), days since 1 January 1980 (Int16),
                    ' then latitude and longitude (Int32 each), then the count of values and, per
                    ' value, its DLV index (byte) and the value (Int32).
                    w.Write(CInt(zeit.TimeOfDay.TotalMilliseconds))
                    w.Write(CShort((zeit.Date - New Date(1980, 1, 1)).Days))
                    w.Write(t.Breite)
                    w.Write(t.Laenge)
                    w.Write(CByte(t.Ddis.Length))
                    For i = 0 To t.Ddis.Length - 1
                        w.Write(CByte(i))
                        w.Write(r(i + 1))
                    Next
                Next
            End Using
        Next
        For n = 1 To tasks.Length
            ' Task n uses device n and its log TLG0000n; the DAN names the client again.
            xml.Append($"<TSK A=""TSK{n}"" B=""Auftrag {n}"" G=""4""><DAN A=""{tasks(n - 1).Client}"" C=""DVC{n}""/><TLG A=""TLG0000{n}""/></TSK>")
        Next
        Dim taskdata = IO.Path.Combine(ordner, "TASKDATA.XML")
        IO.File.WriteAllText(taskdata, xml.Append("</ISO11783_TaskData>").ToString)
        Dim analyse As New TaskDataAnalyse With {.TaskDataPfad = taskdata}
        ' The reader works in the background, so the loop below polls the database for the saved
        ' bookings.
        analyse.StartBackGroundReader(taskdata)
        ' Counts the fertiliser bookings whose import info carries this TASKDATA path.
        Dim gespeichert = Function() CLng(f.Wert($"SELECT COUNT(*) FROM isoxmlbuchungsinfo i JOIN sammelbuchung s ON s.IsoXmlBuchungsInfo=i.Id JOIN mineralduengerdetail d ON d.Sammelbuchung=s.Id WHERE i.DateiPfad='{taskdata}'"))
        Dim bis = Now.AddSeconds(60)
        ' Waits until every task has a booking, or 60 seconds have passed.
        While gespeichert() < tasks.Length AndAlso Now < bis
            Threading.Thread.Sleep(100)
        End While
        ' Beyond the count, the analysis must also report all tasks as evaluated.
        Assert.True(analyse.AllesAusgewertet)
    End Sub

    ''' <summary>The fertiliser quantity per ha booked on the field.</summary>
    Private Function Menge(s As GrundDaten.Schlaege.Schlag) As Double
        ' Reads GrundMenge, the quantity per ha, of the fertiliser detail on the booking assigned
        ' to the field.
        Return CDbl(f.Wert($"SELECT d.GrundMenge FROM mineralduengerdetail d JOIN buchungszuordnung z ON z.Sammelbuchung=d.Sammelbuchung WHERE z.Schlag='{s.Id}'"))
    End Function

    <Fact>
    Public Sub Oekonomik_zieht_sonstige_Einnahmen_von_den_Kosten_ab()
        Dim s = f.NeuerSchlag("Blühstreifen", 61)
        ' 100 per ha of income (a premium) on 2.5 ha.
        Buchung({s}, BuchungsBereich.SonstigeKosten, New SonstigeDetail(SonstigeDetails.Instance(Nothing)) With {.Einnahme = True, .GrundPreis = 100, .Zweck = "Prämie"})

        ' The async export is waited on, so the workbook exists before it is read.
        Call New ExportToExcel().ExportierenAsync(ExportModus.Oekonomik, , True, New List(Of GrundDaten.Schlaege.Schlag) From {s}).Wait()

        Dim ws = Mappe().Worksheet("Ökonomik")
        ' The field's name is in A8, and its values are one row below.
        Assert.Equal("Blühstreifen", ws.Cell("A8").GetString())
        ' Column Q holds other costs less other income.
        Assert.Equal(-250.0, ws.Cell("Q9").GetDouble(), 9)
    End Sub

    <Fact>
    Public Sub Weidetagebuch_zeigt_den_Weidegang_bei_jedem_Schlag_der_Buchung()
        Dim a = f.NeuerSchlag("Obere Koppel", 62)
        Dim b = f.NeuerSchlag("Untere Koppel", 63)
        Dim rind As New Stammdaten.Tierarten.Tierart(998, "R", 0, 0, 1, "Jungrind", "jr", Nothing) With {
            .DungInfo = New Stammdaten.Tierarten.Tierart.WDTier With {.N = 5, .P = 2, .K = 6, .Gruppe = "RINDER"}}
        Buchung({a, b}, BuchungsBereich.Weide, New WeideDetail(WeideDetails.Instance(Nothing)) With {.Tierart = rind, .Tierzahl = 10, .Tage = 30, .Stunden = 24})

        Call New ExportToExcel().ExportierenSync(ExportModus.Weidetagebuch)

        Dim ws = Ergebnis()
        ' N 5 × 0.7 (cattle) × 30 of the year's days × 10 animals, on each field.
        Dim n = 5 * 0.7 * 30 / If(Date.IsLeapYear(Now.Year), 366, 365) * 10
        For Each name In {"Obere Koppel", "Untere Koppel"}
            Dim z = Zeile(ws, name)
            ' For each field, the animal type is expected two rows under the name and the N sum
            ' one row further down in K.
            Assert.Equal("Jungrind", ws.Cell(z + 2, "B").GetString())
            Assert.Equal(n, ws.Cell(z + 3, "K").GetDouble(), 9)
        Next
    End Sub

    <Fact>
    Public Sub Feldgrenze_westlich_von_Greenwich_findet_ihren_Schlag_ueber_den_Schwerpunkt()
        Dim s = f.SchlagMitUmriss("Westfeld", 64, "-1.2,52.1,0 -1.1,52.1,0 -1.1,52.2,0 -1.2,52.2,0")
        ' The same outline from another corner, so only its centroid (-1.15, 52.15) can match it.
        Dim pfd As New PFDinfo With {.SchlagKontur = New List(Of Punkt) From {New Punkt(-1.1, 52.1), New Punkt(-1.1, 52.2), New Punkt(-1.2, 52.2), New Punkt(-1.2, 52.1)}}

        ' Matches the boundary points against the stored field outlines.
        pfd.OnErkennen()

        Assert.Same(s, pfd.Schlag)
    End Sub

    <Fact>
    Public Sub Feldgrenze_mit_Dezimalpunkt_unter_englischer_Kultur()
        Dim s = f.SchlagMitUmriss("Hangfeld", 65, "7.1,48.1,0 7.2,48.1,0 7.2,48.2,0 7.1,48.2,0")
        Dim doc As New Xml.XmlDocument
        ' PNT C is the latitude and D is the longitude, as decimal-point text.
        doc.LoadXml("<PFD A=""PFD9"" C=""Hangfeld""><PLN A=""1""><LSG A=""1"">" &
            "<PNT A=""2"" C=""48.1"" D=""7.1""/><PNT A=""2"" C=""48.1"" D=""7.2""/><PNT A=""2"" C=""48.2"" D=""7.2""/><PNT A=""2"" C=""48.2"" D=""7.1""/></LSG></PLN></PFD>")
        Dim analyse As New TaskDataAnalyse
        Dim kultur = Threading.Thread.CurrentThread.CurrentCulture
        ' The points are parsed under en-US and must still match. The culture is restored in
        ' Finally, so the thread keeps its own culture.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
        Try
            Call New PFDreader(analyse).StartRead(doc.DocumentElement)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = kultur
        End Try

        ' The field is looked up by the boundary's key PFD9.
        Assert.Same(s, analyse.Schlaege("PFD9").Schlag)
    End Sub

    <Fact>
    Public Sub Task_ohne_Flaechenzaehler_bezieht_die_Menge_auf_die_Schlagflaeche()
        Dim s = f.SchlagMitUmriss("Kiesgrube", 66, "10.1,51.1,0 10.2,51.1,0 10.2,51.2,0 10.1,51.2,0")
        Streuer("A00A000000000066")

        ' 500 kg on the field of 2.5 ha; the spreader logs no worked area.
        Terminal(("A00A000000000066", {"008D", "0051"}, New Date(Now.Year, 4, 3, 9, 0, 0), 511500000, 101500000, {New Integer() {0, 1, 0}, New Integer() {20, 1, 500}, New Integer() {30, 0, 500}}))

        ' 500 kg over the 2.5 ha field area gives 200 per ha.
        Assert.Equal(200.0, Menge(s))
    End Sub

    <Fact>
    Public Sub Jede_Buchung_erhaelt_die_Menge_ihrer_eigenen_Tasks()
        Dim a = f.SchlagMitUmriss("Rübenacker", 67, "11.1,51.1,0 11.2,51.1,0 11.2,51.2,0 11.1,51.2,0")
        Dim b = f.SchlagMitUmriss("Rapsacker", 68, "12.1,51.1,0 12.2,51.1,0 12.2,51.2,0 12.1,51.2,0")
        Streuer("A00A000000000067")
        Streuer("A00A000000000068")
        Dim ddis = {"008D", "0074", "0051"}

        ' Two spreaders, so two bookings: 600 kg and 300 kg, each on 2.5 ha.
        Terminal(("A00A000000000067", ddis, New Date(Now.Year, 4, 4, 8, 0, 0), 511500000, 111500000, {New Integer() {0, 1, 0, 0}, New Integer() {20, 1, 25000, 600}, New Integer() {30, 0, 25000, 600}}),
                 ("A00A000000000068", ddis, New Date(Now.Year, 4, 4, 10, 0, 0), 511500000, 121500000, {New Integer() {0, 1, 0, 0}, New Integer() {20, 1, 25000, 300}, New Integer() {30, 0, 25000, 300}}))

        ' 600 / 2.5 = 240 and 300 / 2.5 = 120: neither booking takes the other's quantity.
        Assert.Equal({240.0, 120.0}, {Menge(a), Menge(b)})
    End Sub

    <Fact>
    Public Sub Zaehler_die_nicht_bei_null_beginnen_buchen_nur_ihren_Zuwachs()
        Dim s = f.SchlagMitUmriss("Wiesengrund", 73, "13.1,50.1,0 13.2,50.1,0 13.2,50.2,0 13.1,50.2,0")
        Streuer("A00A000000000073")

        ' The spreader's counters go on from earlier work (1 ha, 400 kg): 2.5 ha and 600 kg on this field.
        Terminal(("A00A000000000073", {"008D", "0074", "0051"}, New Date(Now.Year, 4, 6, 8, 0, 0), 501500000, 131500000, {New Integer() {0, 1, 10000, 400}, New Integer() {20, 1, 35000, 1000}, New Integer() {30, 0, 35000, 1000}}))

        ' The growth is 25000 in area and 600 in quantity: 600 / 2.5 = 240.
        Assert.Equal(240.0, Menge(s))
    End Sub

    <Fact>
    Public Sub Task_auf_einem_gebuchten_und_einem_neuen_Schlag_bucht_beide()
        Dim a = f.NeuerSchlag("Vorderfeld", 69)
        Dim b = f.NeuerSchlag("Hinterfeld", 70)
        Dim beginn = New Date(Now.Year, 4, 5, 8, 0, 0)
        Dim analyse As New TaskDataAnalyse
        ' The first task works field a, the second, an hour later, a and then b: one booking.
        Dim erste As New TSKinfo(analyse) With {.Key = "TSK1", .ArbeitsEnde = beginn.AddMinutes(30), .Sekunden = 1800}
        erste.SchlagMAP(a) = New ISOxmlSchlag(a) With {.BeginnZeitpunkt = beginn, .Endzeitpunkt = beginn.AddMinutes(30)}
        Dim zweite As New TSKinfo(analyse) With {.Key = "TSK2", .ArbeitsEnde = beginn.AddMinutes(150), .Sekunden = 3600}
        zweite.SchlagMAP(a) = New ISOxmlSchlag(a) With {.BeginnZeitpunkt = beginn.AddMinutes(90), .Endzeitpunkt = beginn.AddMinutes(120)}
        zweite.SchlagMAP(b) = New ISOxmlSchlag(b) With {.BeginnZeitpunkt = beginn.AddMinutes(120), .Endzeitpunkt = beginn.AddMinutes(150)}
        Dim buchen As New TaskdataBuchen(analyse)

        ' Books both tasks in Direkt mode under the given TASKDATA name.
        buchen.BuchungErstellen({erste, zweite}, BuchungsModi.Direkt, "TASKDATA.XML")

        ' Both tasks end up in one booking.
        Dim sb = Assert.Single(buchen.SBListe)
        ' Field a is assigned once, although both tasks worked it, and b follows it.
        Assert.Equal({a, b}, sb.Zuordnungen.Select(Function(z) z.Schlag))
        ' Field b's assignment is dated beginn + 150 minutes, the end both of its window and of
        ' the second task.
        Assert.Equal(beginn.AddMinutes(150), sb.Zuordnungen(1).Datum)
    End Sub
End Class
