Imports ImExport.ISOXML.Lesen

''' <summary>
''' Task data a terminal wrote back (TASKDATA.XML, binary log, link list) read into the booking of
''' the order it worked; a zip that holds no TASKDATA.XML is not read; the same task data read
''' twice is booked once.
''' </summary>
Public Class TaskDataTests
    Inherits DatenbankTest

    ''' <summary>
    ''' Drives TaskDataAnalyse on task data written to temp folders: TASKDATA.XML with device, data
    ''' logging and task, a TLG header, a binary log made by Binaerlog and, where needed, a link
    ''' list naming the order's assignment. StartBackGroundReader works on other threads, so the
    ''' tests poll the database or AllesAusgewertet until a deadline. Analyse keeps the reports for
    ''' the asserts. The last test skips the files and hands TaskdataBuchen a hand-built TSKinfo to
    ''' check how one task is split over two fields.
    ''' </summary>
    Public Sub New(fixture As DatenbankFixture)
        MyBase.New(fixture)
    End Sub

    ''' <summary>
    ''' Reports go into Meldungen, so a test can require none or a given one.
    ''' </summary>
    Private Class Analyse
        Inherits TaskDataAnalyse
        Public Meldungen As New List(Of String)
        Protected Overrides Sub Melden(Text As String)
            Meldungen.Add(Text)
        End Sub
    End Class

    ' ISO 11783 ClientNAME of a fertiliser spreader (device class 5).
    Private Const Streuer As String = "A00A000000000001"

    ''' <summary>Binary log at one position (degrees × 10⁷): per record the time, operating state, worked area (m²) and applied weight (kg).</summary>
    Private Shared Sub Binaerlog(datei As String, beginn As Date, breite As Integer, laenge As Integer, ParamArray werte()() As Integer)
        ' Each record holds milliseconds since midnight (Int32), days since 1 January 1980
        ' (Int16), latitude and longitude (Int32), the count 3, then three pairs of a byte index
        ' and an Int32 value. For {10, 1, 12500, 300} from 08:00 that is 08:10 = 29,400,000 ms,
        ' state 1, 12500 m² and 300 kg.
        Using w As New IO.BinaryWriter(IO.File.Create(datei))
            For Each r In werte
                Dim zeit = beginn.AddMinutes(r(0))
                w.Write(CInt(zeit.TimeOfDay.TotalMilliseconds))
                w.Write(CShort((zeit.Date - New Date(1980, 1, 1)).Days))
                w.Write(breite)
                w.Write(laenge)
                ' Must match the three DLVs of TLG00001.xml; index i names the i-th one.
                w.Write(CByte(3))
                For i = 0 To 2
                    w.Write(CByte(i))
                    w.Write(r(i + 1))
                Next
            Next
        End Using
    End Sub

    <Fact>
    Public Sub Terminalordner_wird_in_die_Buchung_des_Auftrags_gebucht()
        ' The outline encloses 8.15° E, 49.15° N, where the log's records lie.
        Dim schlag = f.SchlagMitUmriss("Lindenacker", 81, "8.1,49.1,0 8.2,49.1,0 8.2,49.2,0 8.1,49.2,0")
        ' The order sent to the terminal.
        Dim auftrag As New Buchen.Sammelbuchung(f.Daten.Buchungen.Sammelbuchungen) With {.Bereich = Buchen.BuchungsBereich.Mineraldüngung, .Status = Buchen.BuchungsStatus.Auftrag}
        auftrag.CreateNewId()
        ' The link list ties the terminal task to this assignment's Id.
        Dim zuordnung As New Buchen.BuchungsZuordnung(f.Daten.Buchungen.BuchungsZuordnungen) With {.Schlag = schlag, .Sammelbuchung = auftrag, .Datum = Now}
        zuordnung.CreateNewId()
        auftrag.Zuordnungen.Add(zuordnung)
        f.Daten.Query(auftrag.Speichern(False, True), True)
        ' The spreader is known as an ISOXML machine, used alone in a machine combination.
        f.BekannteMaschine(Streuer, "Streuer", New GrundDaten.MaschinenKombinationen.MaschinenKombi(f.Daten.Grunddaten.MaschinenKombinationen) With {.Name = "Schlepper + Streuer"})

        Dim ordner = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "terminal_" & Guid.NewGuid.ToString("N"))).FullName
        Dim taskdata = IO.Path.Combine(ordner, "TASKDATA.XML")
        ' AFE points to LINKLIST.XML; the PFD repeats the outline; the device logs state (008D),
        ' area (0074) and weight (0051); TSK1 refers to the field, the device and TLG00001.
        IO.File.WriteAllText(taskdata,
            "<ISO11783_TaskData VersionMajor=""4"" VersionMinor=""2"" DataTransferOrigin=""2""><AFE A=""LINKLIST"" B=""1""/>" &
            "<PFD A=""PFD1"" C=""Lindenacker"" D=""25000""><PLN A=""1""><LSG A=""1"">" &
            "<PNT A=""2"" C=""49.1"" D=""8.1""/><PNT A=""2"" C=""49.1"" D=""8.2""/><PNT A=""2"" C=""49.2"" D=""8.2""/><PNT A=""2"" C=""49.2"" D=""8.1""/></LSG></PLN></PFD>" &
            $"<DVC A=""DVC1"" B=""Streuer"" D=""{Streuer}""><DET A=""DET1"" B=""1"" C=""1"" D=""Streuer"" E=""0"" F=""0""/>" &
            "<DPD A=""1"" B=""008D"" D=""1"" E=""Status""/><DPD A=""2"" B=""0074"" D=""1"" E=""Fläche""/><DPD A=""3"" B=""0051"" D=""1"" E=""Menge""/></DVC>" &
            $"<TSK A=""TSK1"" B=""Lindenacker"" E=""PFD1"" G=""4""><DAN A=""{Streuer}"" C=""DVC1""/><TLG A=""TLG00001""/></TSK></ISO11783_TaskData>")
        ' The header lists its DLVs in the order of the binary log's indices 0, 1 and 2.
        IO.File.WriteAllText(IO.Path.Combine(ordner, "TLG00001.xml"),
            "<TIM A="""" D=""4""><PTN A="""" B=""""/><DLV A=""008D"" C=""DET1""/><DLV A=""0074"" C=""DET1""/><DLV A=""0051"" C=""DET1""/></TIM>")
        Dim beginn = New Date(Now.Year, 3, 10, 8, 0, 0)
        ' At 49.15° N, 8.15° E; minute, operating state, area counter, weight counter: 2.5 ha and
        ' 600 kg in half an hour.
        Binaerlog(IO.Path.Combine(ordner, "TLG00001.bin"), beginn, 491500000, 81500000, {0, 1, 0, 0}, {10, 1, 12500, 300}, {20, 1, 25000, 600}, {30, 0, 25000, 600})
        ' Links TSK1 to the order's assignment, so the reading books into that order.
        IO.File.WriteAllText(IO.Path.Combine(ordner, "LINKLIST.XML"),
            $"<ISO11783LinkList VersionMajor=""4"" VersionMinor=""2""><LGP A=""LGP1"" B=""1""><LNK A=""TSK1"" B=""{zuordnung.Id}""/></LGP></ISO11783LinkList>")

        ' Without the program's window the readers report on their worker threads; the last one
        ' saves the bookings.
        Dim analyse As New Analyse With {.TaskDataPfad = taskdata}
        ' Returns at once; the readers run on worker threads.
        analyse.StartBackGroundReader(taskdata)
        Dim id = auftrag.Id.ToString
        Dim bis = Now.AddSeconds(60)
        ' Polls for up to 60 s until the order is saved with status 0, a mineral fertiliser detail
        ' and a duration above zero.
        While CLng(f.Wert($"SELECT COUNT(*) FROM sammelbuchung s JOIN mineralduengerdetail d ON d.Sammelbuchung=s.Id JOIN buchungszuordnung z ON z.Sammelbuchung=s.Id WHERE s.Id='{id}' AND s.Status=0 AND z.Dauer>0")) = 0 AndAlso Now < bis
            Threading.Thread.Sleep(100)
        End While

        Assert.True(analyse.AllesAusgewertet)
        Assert.Empty(analyse.Meldungen)
        Assert.Equal(CInt(Buchen.BuchungsStatus.Gebucht), CInt(f.Wert($"SELECT Status FROM sammelbuchung WHERE Id='{id}'")))
        Assert.Equal(CInt(Buchen.Buchungsherkuenfte.IsoXmlLesen), CInt(f.Wert($"SELECT BuchungsHerkunft FROM sammelbuchung WHERE Id='{id}'")))
        ' 600 kg on 2.5 ha.
        Assert.Equal(240.0, CDbl(f.Wert($"SELECT GrundMenge FROM mineralduengerdetail WHERE Sammelbuchung='{id}'")))
        ' Half an hour on 2.5 ha, ending with the log.
        Assert.Equal(0.2, CDbl(f.Wert($"SELECT Dauer FROM buchungszuordnung WHERE Id='{zuordnung.Id}'")))
        ' The date is the last record's time, 08:30. The expected 240 is 600 kg / 2.5 ha (25000
        ' m²), and the 0.2 is 0.5 h / 2.5 ha.
        Assert.Equal(beginn.AddMinutes(30), CDate(f.Wert($"SELECT Datum FROM buchungszuordnung WHERE Id='{zuordnung.Id}'")))
    End Sub

    <Fact>
    Public Sub Zip_ohne_TASKDATA_wird_nicht_gelesen()
        Dim ordner = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "zip_" & Guid.NewGuid.ToString("N"))).FullName
        IO.File.WriteAllText(IO.Path.Combine(ordner, "Notiz.txt"), "keine Auftragsdaten")
        ' The zip lies beside the folder, holds only Notiz.txt, and its name ends in _TASKDATA.
        Dim zip = ordner & "_TASKDATA.zip"
        IO.Compression.ZipFile.CreateFromDirectory(ordner, zip)
        Dim analyse As New Analyse With {.TaskDataPfad = zip}

        ' With no TASKDATA.XML inside, preparing fails with exactly one report, and TaskDataPfad
        ' still names the zip.
        Assert.False(analyse.DateiVorbereiten())

        Assert.Equal({"Zip-Datei mit unbekanntem Inhalt"}, analyse.Meldungen)
        Assert.Equal(zip, analyse.TaskDataPfad)
    End Sub

    ''' <summary>Task data without a link list, read in the background a second time, is not booked again.</summary>
    <Fact>
    Public Sub Dieselben_Auftragsdaten_werden_einmal_gebucht()
        Dim schlag = f.SchlagMitUmriss("Bachwiese", 82, "9.1,50.1,0 9.2,50.1,0 9.2,50.2,0 9.1,50.2,0")
        ' A known spreader (device class 5), used alone for mineral fertilising.
        f.BekannteMaschine("A00A000000000002", "Streuer 2", New GrundDaten.MaschinenKombinationen.MaschinenKombi(f.Daten.Grunddaten.MaschinenKombinationen) With {.Name = "Streuer 2 solo", .Einsatzbereich = f.Daten.Stammdaten.Einsatzbereich.GetElement(4)})

        Dim ordner = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "terminal_" & Guid.NewGuid.ToString("N"))).FullName
        Dim taskdata = IO.Path.Combine(ordner, "TASKDATA.XML")
        ' The task names no field and there is no link list, so nothing in the files ties it to an
        ' order.
        IO.File.WriteAllText(taskdata,
            "<ISO11783_TaskData VersionMajor=""4"" VersionMinor=""2"" DataTransferOrigin=""2"">" &
            "<DVC A=""DVC1"" B=""Streuer 2"" D=""A00A000000000002""><DET A=""DET1"" B=""1"" C=""1"" D=""Streuer"" E=""0"" F=""0""/>" &
            "<DPD A=""1"" B=""008D"" D=""1"" E=""Status""/><DPD A=""2"" B=""0074"" D=""1"" E=""Fläche""/><DPD A=""3"" B=""0051"" D=""1"" E=""Menge""/></DVC>" &
            "<TSK A=""TSK1"" B=""Bachwiese"" G=""4""><DAN A=""A00A000000000002"" C=""DVC1""/><TLG A=""TLG00001""/></TSK></ISO11783_TaskData>")
        IO.File.WriteAllText(IO.Path.Combine(ordner, "TLG00001.xml"),
            "<TIM A="""" D=""4""><PTN A="""" B=""""/><DLV A=""008D"" C=""DET1""/><DLV A=""0074"" C=""DET1""/><DLV A=""0051"" C=""DET1""/></TIM>")
        ' At 50.15° N, 9.15° E: 2.5 ha and 500 kg.
        Binaerlog(IO.Path.Combine(ordner, "TLG00001.bin"), New Date(Now.Year, 4, 2, 9, 0, 0), 501500000, 91500000, {0, 1, 0, 0}, {20, 1, 25000, 500}, {30, 0, 25000, 500})
        ' Counts assignments on the field; a second booking of the same data would raise it to 2.
        Dim anzahl = Function() CLng(f.Wert($"SELECT COUNT(*) FROM buchungszuordnung WHERE Schlag='{schlag.Id}'"))

        ' The base class, so reports are not collected here.
        Call New TaskDataAnalyse With {.TaskDataPfad = taskdata}.StartBackGroundReader(taskdata)
        Dim bis = Now.AddSeconds(60)
        While anzahl() = 0 AndAlso Now < bis
            Threading.Thread.Sleep(100)
        End While
        Assert.Equal(1L, anzahl())
        ' A new instance reads the same file.
        Dim zweite As New TaskDataAnalyse With {.TaskDataPfad = taskdata}
        zweite.StartBackGroundReader(taskdata)
        bis = Now.AddSeconds(60)
        While Not zweite.AllesAusgewertet AndAlso Now < bis
            Threading.Thread.Sleep(100)
        End While
        ' A second booking is saved right after the reading ends.
        bis = Now.AddSeconds(3)
        ' Waits up to 3 s more for a second booking to appear; the count must stay at 1.
        While anzahl() = 1 AndAlso Now < bis
            Threading.Thread.Sleep(100)
        End While

        Assert.True(zweite.AllesAusgewertet)
        Assert.Equal(1L, anzahl())
        ' The single booking's info row records the path of the file that was read.
        Assert.Equal(taskdata, f.Wert($"SELECT i.DateiPfad FROM isoxmlbuchungsinfo i JOIN sammelbuchung s ON s.IsoXmlBuchungsInfo=i.Id JOIN buchungszuordnung z ON z.Sammelbuchung=s.Id WHERE z.Schlag='{schlag.Id}'"))
    End Sub

    ''' <summary>A task whose binary log holds no record yet is still read to the end.</summary>
    <Fact>
    Public Sub Task_mit_leerem_Binaerlog_wird_ausgewertet()
        f.BekannteMaschine("A00A000000000003", "Streuer 3", New GrundDaten.MaschinenKombinationen.MaschinenKombi(f.Daten.Grunddaten.MaschinenKombinationen) With {.Name = "Streuer 3 solo", .Einsatzbereich = f.Daten.Stammdaten.Einsatzbereich.GetElement(4)})
        Dim ordner = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "terminal_" & Guid.NewGuid.ToString("N"))).FullName
        Dim taskdata = IO.Path.Combine(ordner, "TASKDATA.XML")
        ' The device logs only its state, and the header below lists that one DLV.
        IO.File.WriteAllText(taskdata,
            "<ISO11783_TaskData VersionMajor=""4"" VersionMinor=""2"" DataTransferOrigin=""2"">" &
            "<DVC A=""DVC1"" B=""Streuer 3"" D=""A00A000000000003""><DET A=""DET1"" B=""1"" C=""1"" D=""Streuer"" E=""0"" F=""0""/><DPD A=""1"" B=""008D"" D=""1"" E=""Status""/></DVC>" &
            "<TSK A=""TSK1"" B=""Leer"" G=""4""><DAN A=""A00A000000000003"" C=""DVC1""/><TLG A=""TLG00001""/></TSK></ISO11783_TaskData>")
        IO.File.WriteAllText(IO.Path.Combine(ordner, "TLG00001.xml"), "<TIM A="""" D=""4""><PTN A="""" B=""""/><DLV A=""008D"" C=""DET1""/></TIM>")
        ' A zero-length binary log, so there is no record to read.
        IO.File.WriteAllBytes(IO.Path.Combine(ordner, "TLG00001.bin"), {})

        Dim analyse As New Analyse With {.TaskDataPfad = taskdata}
        analyse.StartBackGroundReader(taskdata)
        Dim bis = Now.AddSeconds(10)
        ' Polls only AllesAusgewertet, for up to 10 s.
        While Not analyse.AllesAusgewertet AndAlso Now < bis
            Threading.Thread.Sleep(100)
        End While

        Assert.True(analyse.AllesAusgewertet)
    End Sub

    ''' <summary>A task of an order that went on from the order's field to a second one.</summary>
    <Fact>
    Public Sub Auftrag_ueber_zwei_Schlaege_bucht_jeden_Schlag_mit_seiner_Zeit()
        Dim a = f.NeuerSchlag("Oberfeld", 83)
        Dim b = f.NeuerSchlag("Unterfeld", 84)
        Dim beginn = New Date(Now.Year, 4, 7, 8, 0, 0)
        ' No files are written; the analysis object only carries the map from task to assignment.
        Dim analyse As New TaskDataAnalyse
        Dim auftrag As New Buchen.Sammelbuchung(f.Daten.Buchungen.Sammelbuchungen) With {.Status = Buchen.BuchungsStatus.Auftrag}
        Dim zuordnung As New Buchen.BuchungsZuordnung(f.Daten.Buchungen.BuchungsZuordnungen) With {.Schlag = a, .Sammelbuchung = auftrag}
        auftrag.Zuordnungen.Add(zuordnung)
        ' Key TSK1 ties the task below to the order's one assignment, which is on field a.
        analyse.TSKZuodrdnungMAP("TSK1") = zuordnung
        ' Half an hour on a, then an hour on b.
        Dim tsk As New TSKinfo(analyse) With {.Key = "TSK1", .ArbeitsEnde = beginn.AddMinutes(90), .Sekunden = 5400}
        tsk.SchlagMAP(a) = New ISOxmlSchlag(a) With {.BeginnZeitpunkt = beginn, .Endzeitpunkt = beginn.AddMinutes(30)}
        ' b's span starts where a's ends and takes the remaining hour.
        tsk.SchlagMAP(b) = New ISOxmlSchlag(b) With {.BeginnZeitpunkt = beginn.AddMinutes(30), .Endzeitpunkt = beginn.AddMinutes(90)}

        ' Books in Direkt mode, with TASKDATA.XML as the file name.
        Call New TaskdataBuchen(analyse).BuchungErstellen({tsk}, BuchungsModi.Direkt, "TASKDATA.XML")

        ' The order keeps its assignment for a first and gains one for b after it.
        Assert.Equal({a, b}, auftrag.Zuordnungen.Select(Function(z) z.Schlag))
        ' The durations keep the 1:2 ratio of a's half hour to b's hour.
        Assert.Equal({0.2, 0.4}, auftrag.Zuordnungen.Select(Function(z) z.Dauer))
    End Sub
End Class
