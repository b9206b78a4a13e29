' Reads an ISOXML task-data set, evaluates it into tasks with their fields and machines, and turns
' the result into collective bookings, either in a dialog or in the background. ShowAuslesen
' prepares the file with DateiVorbereiten, opens the dialog and starts TSKAuswerten;
' StartBackGroundReader starts TSKAuswerten alone. ReadNode and ReadXFR sort the XML into node
' lists and lookup maps, the field and device readers report through AddPFD and AddDVC,
' PFDundDVCgelesen starts the task readers once, and each AddTSK ends in CloseLadeHinweis, which
' builds the bookings and checks unknown machines. Reports are marshalled to a dispatcher and
' counted under SyncLock Me; OnBuchen books after user checks, BackGroundReadCompletet repeats
' them without asking.
Imports Datenmodel
Imports Datenmodel.Buchen
Imports Datenmodel.Buchen.VerbundBuchungen
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.Schlaege

Namespace ISOXML.Lesen
    Partial Public Class TaskDataAnalyse
        Inherits ViewModelMaster

        ''' <summary>
        ''' A field with no owner collection, named Unbekannt; it is Friend, so other classes of the
        ''' assembly can use it.
        ''' </summary>
        Friend UnbekannterSchlag As New Datenmodel.GrundDaten.Schlaege.Schlag(Nothing) With {.Name = "Unbekannt"}
        ''' <summary>
        ''' Path actually loaded: DateiVorbereiten replaces a zip path with the unpacked
        ''' TASKDATA.XML, and ReadXFR looks for referenced files in its folder.
        ''' </summary>
        Public Property TaskDataPfad As String
        ''' <summary>
        ''' Path as the user gave it, zip included; passed to BuchungErstellen and used by
        ''' DateiGebucht.
        ''' </summary>
        Public Property OrginalDateiPfad As String
        Private _DateiName As String
        Public Property DateiName As String
            Get
                ' Until a name is set the path is shown. Otherwise the last path segment is cut at
                ' its first dot and given .XML, and the result is stored back:
                ' C:\Daten\Auftrag.2.xml gives Auftrag.XML.
                If String.IsNullOrWhiteSpace(_DateiName) Then Return TaskDataPfad
                Dim t = _DateiName.Split("\")
                Dim Name = t(t.Length - 1).Split(".")
                _DateiName = Name(0) & ".XML"
                Return _DateiName
            End Get
            Set(value As String)
                _DateiName = value
            End Set
        End Property
        ''' <summary>
        ''' Set only by SkizzenEinlesen, so sketch import skips the link list.
        ''' </summary>
        Private IgnoreLinkList As Boolean
        ''' <summary>
        ''' Set when DateiVorbereiten stops: file dialog cancelled, or a zip without TASKDATA.XML.
        ''' </summary>
        Friend Canceld As Boolean
        Friend ReadGuidLines As Boolean
        ''' <summary>
        ''' TSKAuswerten raises PropertyChanged for ShowReadPFD and ShowReadTSK right after setting
        ''' the counts.
        ''' </summary>
        Public ReadOnly Property ShowReadPFD As Boolean
            Get
                Return PFDcount > 0
            End Get
        End Property
        Public ReadOnly Property ShowReadTSK As Boolean
            Get
                Return TSKcount > 0
            End Get
        End Property
        Friend ClearGesamtSpur As Boolean
        ''' <summary>
        ''' Clears the map's base layer and switches the whole track on for every task in TaskListe,
        ''' whether the view filters it out or not.
        ''' </summary>
        Public Sub OnGesamtspur()
            MapViewer.OnBasisClear()
            ClearGesamtSpur = False
            For Each t As TSKinfo In TaskListe
                t.ShowGesamtspur = True
            Next
        End Sub
        ' The dialog (fwpTaskAuswertung), held as Object so the class loads where WPF is missing.
        Private fTaus As Object
        ''' <summary>
        ''' Set by TSKAuswerten; DateiGebuchtHash looks it up in the stored booking records.
        ''' </summary>
        Friend TaskHash As Integer
        ' Held as Object so the class loads where WPF is missing; made on first use, filtered by MaKoFilter.
        Private _MaschinenKombiView As Object
        Public Property MaschinenKombiView As System.Windows.Data.ListCollectionView
            Get
                ' Made on first read over all machine combinations; MaKoFilter shows only those
                ' using a machine that UnbekannteMaschinenCheck collected.
                If _MaschinenKombiView Is Nothing Then _MaschinenKombiView = New System.Windows.Data.ListCollectionView(DModell.Grunddaten.MaschinenKombinationen.MaschinenKombiListe.DataCollection) With {.Filter = AddressOf MaKoFilter.Filter}
                Return _MaschinenKombiView
            End Get
            Set(value As System.Windows.Data.ListCollectionView)
                _MaschinenKombiView = value
            End Set
        End Property
        ''' <summary>
        ''' Builds the bookings from the tasks; its SBListe, RBListe, ZO2TSKmap, ErkannteSchläge and
        ''' UnbekannteMaschinen are read throughout this class.
        ''' </summary>
        Friend TSKBuchen As New TaskdataBuchen(Me)
        ''' <summary>
        ''' Last average quantity worked out by SBErstellen; in the per-area branch it is
        ''' overwritten once per area.
        ''' </summary>
        Friend DMenge As Double
        Friend TSKZuodrdnungMAP As New Dictionary(Of String, BuchungsZuordnung)
        ''' <summary>
        ''' Chooses the branch in SBErstellen that averages field values (WertEins) instead of task
        ''' booking values.
        ''' </summary>
        Friend DetailsAusBinData As Boolean
        ''' <summary>
        ''' Builds the bookings, then for each booking splits off assignments that belong to no task
        ''' into a linked new booking and sets detail quantities from the tasks it covers. Runs from
        ''' CloseLadeHinweis once all tasks are in, and must run before BackGroundReadCompletet,
        ''' which saves SBListe and RBListe.
        ''' </summary>
        Private Sub SBErstellen()
            ' Tasks gives the tasks in view order while the dialog's view exists, else in reading
            ' order.
            TSKBuchen.BuchungErstellen(Tasks, BuchungsModi.Direkt, OrginalDateiPfad)
            Dim ZuodrdnungSB As New List(Of BuchungsZuordnung)
            For Each SB In TSKBuchen.SBListe
                ' Used as a set of the distinct tasks behind this booking's assignments; the
                ' Double value stays 0.
                Dim EnthalteneFlächen As New Dictionary(Of TSKinfo, Double)
                ZuodrdnungSB.Clear()
                For Each z In SB.Zuordnungen
                    ' An assignment without a task is collected for the split below.
                    If TSKBuchen.ZO2TSKmap.ContainsKey(z) Then
                        If Not EnthalteneFlächen.ContainsKey(TSKBuchen.ZO2TSKmap(z)) Then
                            EnthalteneFlächen(TSKBuchen.ZO2TSKmap(z)) = 0
                        End If
                    Else
                        ZuodrdnungSB.Add(z)
                    End If
                Next
                If ZuodrdnungSB.Count > 0 Then
                    ' The split copy sb2 gets new IDs for itself and for each detail, and each
                    ' detail is pointed at sb2.
                    Dim sb2 As New Sammelbuchung(DModell.Buchungen.Sammelbuchungen)
                    sb2.VerbundBuchungen.Clear()
                    sb2.Status = SB.Status
                    sb2.CopyFrom(SB)
                    sb2.CreateNewId()
                    For Each det As BuchungsDetailElementMaster In sb2.Details
                        det.CreateNewId()
                        det.Sammelbuchung = sb2
                    Next

                    ' Runs backwards so RemoveAt leaves lower indices valid, and uses the same
                    ' index on both lists. An entry found in ZuodrdnungSB is kept in sb2 and
                    ' removed from SB; any other entry, and any marked deleted, is removed from
                    ' sb2 only.
                    For i As Integer = sb2.Zuordnungen.Count - 1 To 0 Step -1
                        If sb2.Zuordnungen(i).geloescht = False Then
                            If ZuodrdnungSB.Contains(sb2.Zuordnungen(i)) Then
                                SB.Zuordnungen.RemoveAt(i)
                            Else
                                sb2.Zuordnungen.RemoveAt(i)
                            End If
                        Else
                            sb2.Zuordnungen.RemoveAt(i)
                        End If
                    Next
                    ' SB loses its earlier links and is tied to sb2 through one new link held by
                    ' sb2; sb2 goes to RBListe, which BackGroundReadCompletet saves.
                    Dim vbrelNeu As New Datenmodel.Buchen.VerbundBuchungen.VerbundBuchung(DModell.Buchungen.Verbundbuchungen)
                    SB.VerbundBuchungen.Clear()
                    vbrelNeu.Sammelbuchung = sb2
                    vbrelNeu.VerbundeneBuchung = SB
                    sb2.VerbundBuchungen.Add(vbrelNeu)
                    TSKBuchen.RBListe.Add(sb2)
                End If

                ' No task: no detail. One task with one booking value: the detail takes that raw
                ' amount as GesamtMenge. Otherwise the quantity is an average, worked out below.
                If EnthalteneFlächen.Count = 0 Then
                    'nichts zu Buchen
                ElseIf EnthalteneFlächen.Count = 1 _
                    AndAlso EnthalteneFlächen.First.Key.Buchungswerte.Count = 1 Then
                    Dim bW As TSKinfo.BuchungsWert = EnthalteneFlächen.First.Key.Buchungswerte(0)
                    Dim det = CreateDetail(SB, bW.Bereich)
                    det.GesamtMenge = bW.RohMenge
                Else
                    Dim AnzahlBW As Integer = 0
                    Dim Mengen As New Dictionary(Of BuchungsBereich, Double)
                    Mengen.Clear()
                    ' This branch walks only the tasks collected for this booking.
                    If DetailsAusBinData Then
                        Dim bw As TSKinfo.BuchungsWert = Nothing
                        Dim Bereichsart As BuchungsBereich
                        Dim Teilmenge As Double = 0
                        Dim Rahmenmenge As Double = 0

                        For Each Tsk In EnthalteneFlächen.Keys
                            For Each s In Tsk.SchlagMAP.Values
                                ' Only fields with a finite WertEins count; the first one also
                                ' fixes the booking value and area. For WertEins 2, 3 and 4:
                                ' Teilmenge 9, AnzahlBW 3, Rahmenmenge 4.
                                If s.WertEins.HasValue AndAlso Not Double.IsInfinity(s.WertEins) Then
                                    If bw Is Nothing Then
                                        bw = s.BuchungsWerte(0)
                                        Bereichsart = s.GetBereich
                                    End If
                                    AnzahlBW += 1
                                    Teilmenge += s.WertEins
                                    If s.WertEins > Rahmenmenge Then Rahmenmenge = s.WertEins
                                End If
                            Next
                        Next
                        If AnzahlBW > 0 Then
                            'Bufferflächen können nicht gemessen werden, weil der Buffer
                            'flächenübergrienend Verläuft
                            Dim DMenge As Double = 0
                            ' With the values above, a PSRahmen booking takes the largest value,
                            ' 4, any other the mean, 3.
                            If bw.Bereich = BuchungsBereich.PSRahmen Then
                                'Bei Bufferflächen werden die Linienmeter gezählt nicht die Feldfläche
                                DMenge = Rahmenmenge
                            Else
                                DMenge = Teilmenge / AnzahlBW
                            End If
                            ' Rounded to one decimal here; the other branch rounds to two. The
                            ' local DMenge hides the field, hence Me.DMenge.
                            DMenge = Math.Round(DMenge, 1)
                            Me.DMenge = DMenge
                            CreateDetail(SB, Bereichsart).GrundMenge = DMenge

                            'Gültig Flächen einer Buchungszuordnung setzen
                            For Each b As BuchungsZuordnung In SB.Zuordnungen
                                ' Each assignment of a task gets the share of its own field,
                                ' matched by reference: WertEins 2 over DMenge 3 gives Faktor
                                ' 0.667; a field without WertEins gives 0.
                                If TSKBuchen.ZO2TSKmap.ContainsKey(b) Then
                                    Dim tsk = TSKBuchen.ZO2TSKmap(b)
                                    For Each m In tsk.SchlagMAP
                                        If b.Schlag Is m.Key Then
                                            b.Faktor = If(m.Value.WertEins, 0) / DMenge
                                            b.Teilflaeche = m.Value.GetTeilFläche
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    Else
                        ' Sums the positive amounts per area, but AnzahlBW counts values of all
                        ' areas. Mineraldüngung 100 and 200 plus Ernte 300 give sums 300 and 300
                        ' over 3 values, so each area gets 100.
                        For Each tsk In EnthalteneFlächen.Keys
                            'Liste aller Beuchungsdetails sammeln
                            For Each b In tsk.Buchungswerte
                                If b.MengeFläche > 0 Then
                                    AnzahlBW += 1
                                    If Not Mengen.ContainsKey(b.Bereich) Then
                                        Mengen.Add(b.Bereich, 0)
                                    End If
                                    Mengen(b.Bereich) += b.MengeFläche
                                End If
                            Next
                        Next
                        If AnzahlBW > 0 Then
                            'Buchungs Details aggregieren
                            If Mengen.Count > 0 Then
                                For Each M In Mengen
                                    Dim dm As Double = 0
                                    dm = Math.Round(M.Value / AnzahlBW, 2)

                                    DMenge = dm
                                    If Mengen.Count = 1 OrElse M.Key = BuchungsBereich.Mineraldüngung Then
                                        'Bei gemischtBuchung keine Faktoren für Flächen setzen
                                        For Each z In SB.Zuordnungen
                                            ' Each booking value in this area gets its amount over
                                            ' the average, copied onto the assignment; with dm 100
                                            ' an amount of 150 gives 1.5. With several values in
                                            ' the area the last one sets z.Faktor.
                                            Dim tsk = TSKBuchen.ZO2TSKmap(z)
                                            For Each b In tsk.Buchungswerte
                                                If b.Bereich = M.Key Then
                                                    b.Faktor = b.MengeFläche / dm
                                                    z.Faktor = b.Faktor
                                                End If
                                            Next
                                        Next
                                    End If
                                    ' CreateDetail makes a detail only while SB has none;
                                    ' otherwise it returns the existing detail of the area's type.
                                    ' SB.Bereich takes each area in turn, and several areas end as
                                    ' Bestellung.
                                    CreateDetail(SB, M.Key).GrundMenge = dm
                                    SB.Bereich = M.Key
                                Next
                            End If
                            If Mengen.Count > 1 Then
                                SB.Bereich = BuchungsBereich.Bestellung
                            End If
                        End If
                    End If
                End If

            Next

        End Sub

        ''' <summary>
        ''' Maps the area to its detail type. A booking without details gets a new one, linked back
        ''' and given an ID; a booking with details gets its first detail of that type, or Nothing
        ''' if it has none. An area outside the six cases gives Nothing.
        ''' </summary>
        Private Function CreateDetail(SBuchung As Sammelbuchung, Bereich As BuchungsBereich) As BuchungsDetailElementMaster
            Dim Detail As BuchungsDetailElementMaster = Nothing
            If SBuchung.Details.Count = 0 Then
                Select Case Bereich
                    Case BuchungsBereich.Bestellung
                        Detail = New Datenmodel.Buchen.BeDetail(BEDetails.Instance)
                    Case BuchungsBereich.PSRahmen
                        Detail = New Datenmodel.Buchen.PSRahmenDetail(PSRahmenDetails.Instance)
                    Case BuchungsBereich.Mineraldüngung
                        Detail = New MdDetail(MDDetails.Instance)
                    Case BuchungsBereich.Wirtschaftsdünger
                        Detail = New WdDetail(WDDetails.Instance)
                    Case BuchungsBereich.Wassergabe
                        Detail = New WaDetail(WADetails.Instance)
                    Case BuchungsBereich.Ernte
                        Detail = New ErDetail(ERDetails.Instance)
                End Select
                If Detail IsNot Nothing Then
                    Detail.Sammelbuchung = SBuchung
                    Detail.CreateNewId()
                    SBuchung.Details.Add(Detail)
                End If
            Else
                Select Case Bereich
                    Case BuchungsBereich.Bestellung
                        Detail = SBuchung.Details.Where(Function(D) TypeOf D Is BeDetail).FirstOrDefault
                    Case BuchungsBereich.PSRahmen
                        Detail = SBuchung.Details.Where(Function(D) TypeOf D Is PSRahmenDetail).FirstOrDefault
                    Case BuchungsBereich.Mineraldüngung
                        Detail = SBuchung.Details.Where(Function(D) TypeOf D Is MdDetail).FirstOrDefault
                    Case BuchungsBereich.Wirtschaftsdünger
                        Detail = SBuchung.Details.Where(Function(D) TypeOf D Is WdDetail).FirstOrDefault
                    Case BuchungsBereich.Wassergabe
                        Detail = SBuchung.Details.Where(Function(D) TypeOf D Is WaDetail).FirstOrDefault
                    Case BuchungsBereich.Ernte
                        Detail = SBuchung.Details.Where(Function(D) TypeOf D Is ErDetail).FirstOrDefault
                End Select
            End If
            Return Detail
        End Function
        ''' <summary>
        ''' After Yes, removes from the selected task's booking each assignment whose field,
        ''' compared by reference, is one of the task's fields, walking backwards so RemoveAt skips
        ''' no entry; then drops the task from TaskListe. Other bookings and counts stay as they
        ''' were.
        ''' </summary>
        Public Sub OnDeleteTSK()
            If AktuellerTSK IsNot Nothing AndAlso MsgBox(AktuellerTSK.Key & " löschen?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                For Each s In AktuellerTSK.SchlagMAP
                    For i As Integer = AktuellerTSK.Sammelbuchung.Zuordnungen.Count - 1 To 0 Step -1
                        Dim z = AktuellerTSK.Sammelbuchung.Zuordnungen(i)
                        If z.Schlag Is s.Key Then
                            AktuellerTSK.Sammelbuchung.Zuordnungen.RemoveAt(i)
                        End If
                    Next
                Next
                TaskListe.Remove(AktuellerTSK)
            End If
        End Sub

        ''' <summary>
        ''' Handlers book the list and set Ausgefuehrt by reference to report success.
        ''' </summary>
        Public Event Buchen(SBListe As List(Of Sammelbuchung), ByRef Ausgefuehrt As Boolean)
        Public Sub OnBuchen()
            ' Each check can stop booking, in this order: task data already booked, no recognised
            ' field at all, a task with unassigned fields not marked to be ignored, then tasks
            ' without a machine combination, where No is the default answer.
            If DateiGebuchtHash(TaskHash) Then
                MsgBox("Diese Auftragsdaten wurden bereits gebucht.", MsgBoxStyle.Information)
                Exit Sub
            End If
            If TSKBuchen.ErkannteSchläge = 0 Then
                MsgBox("Es wurden keine Flächen erkannt, die diesem Betrieb zugeordnet werden können." & vbCrLf & vbCrLf &
                       "Bitte prüfen Sie die Flächenzuordnung!", MsgBoxStyle.Critical)
                Exit Sub
            End If
            For Each t As TSKinfo In TaskListe
                If t.HatNichtzugeordete AndAlso Not t.UnbekannteSchlaegeIgnorieren Then
                    Dim sbinfo As String = "Es wurden Aktivitäten auf Flächen durchgeführt, die in ProFlura nicht der automatischen Dokumentation " &
                           "zugeordnet sind." & vbCrLf & vbCrLf
                    sbinfo &= "Sie haben zwei Möglichkeiten:" & vbCrLf & vbCrLf _
                            & "• Die entsprechenden Schläge (Skizzen) erstellen und neu auswerten" & vbCrLf & vbCrLf _
                            & "• Ignorieren bestätigen" & vbCrLf & vbCrLf _
                            & t.Key
                    MsgBox(sbinfo, MsgBoxStyle.Information, "ProFlura")
                    Exit Sub
                End If
            Next
            If TSKBuchen.UnbekannteMaschinen Then
                Dim Tsks As String = ""
                ' Walks the dialog's view, so only tasks passing its filter are listed, and of
                ' those only tasks with fields but no machine combination.
                For Each T As TSKinfo In TaskViewer
                    If T.MaschinenKombi Is Nothing _
                        AndAlso T.SchlagMAP.Count > 0 Then
                        Tsks &= T.Key & vbCrLf
                    End If
                Next
                If Not Tsks = "" Then
                    If MsgBox(Tsks & "Es wurde keine Maschinenkombination erkannt." & vbCrLf & vbCrLf & "Wollen Sie trotzdem buchen?",
                              MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) = vbNo Then
                        Exit Sub
                    End If
                End If
            End If
            ' Only bookings that still hold assignments are passed to the handlers.
            Dim sbListe = New List(Of Sammelbuchung)
            For Each sb In TSKBuchen.SBListe
                If sb.Zuordnungen.Count > 0 Then
                    sbListe.Add(sb)
                End If
            Next
            If sbListe.Count > 0 Then
                Dim Ausgefuehrt As Boolean
                RaiseEvent Buchen(sbListe, Ausgefuehrt)
                If Ausgefuehrt Then
                    ' Late-bound on the dialog from ShowAuslesen; setting DialogResult closes it
                    ' once booking succeeded.
                    fTaus.DialogResult = False
                End If
            End If

        End Sub


        ''' <summary>
        ''' The map must exist before the dialog takes it into panSpur, and fTaus must be set before
        ''' TSKAuswerten so reader reports are marshalled to the dialog's dispatcher. TSKAuswerten
        ''' returns at its first Await, so ShowDialog opens while reading continues.
        ''' </summary>
        Public Sub ShowAuslesen()
            MapView = New MapViewer.ucMapForm
            If Not DateiVorbereiten() Then Exit Sub

            Dim Tsk As New TaskFilter
            ' TaskFilter lets every TSKinfo through; tasks are sorted by ArbeitsEnde, earliest
            ' first.
            TaskViewer.Filter = AddressOf Tsk.Filter
            TaskViewer.SortDescriptions.Add(New System.ComponentModel.SortDescription("ArbeitsEnde", System.ComponentModel.ListSortDirection.Ascending))

            Dim Dialog As New fwpTaskAuswertung
            fTaus = Dialog
            Dialog.Owner = DModell.MainWindow
            Dialog.panSpur.Children.Add(MapViewer)

            Dialog.DataContext = Me
            TSKAuswerten()
            Dialog.ShowDialog()

        End Sub

        ''' <summary>
        ''' Without a path the user picks the file; cancelling sets Canceld, and nothing is read. A
        ''' zip is unpacked into the temp folder and read when it holds a TASKDATA.XML; otherwise it
        ''' is not task data and nothing is read either.
        ''' </summary>
        Friend Function DateiVorbereiten() As Boolean
            ' The given path is kept before any unpacking replaces TaskDataPfad.
            OrginalDateiPfad = TaskDataPfad
            If String.IsNullOrWhiteSpace(TaskDataPfad) Then
                Dim fTaskData As New Windows.Forms.OpenFileDialog
                ' The filter admits only files named TASKDATA.XML.
                fTaskData.Filter = "TASKDATA-Datei|TASKDATA.XML"
                If fTaskData.ShowDialog = Windows.Forms.DialogResult.OK Then
                    TaskDataPfad = fTaskData.FileName
                    OrginalDateiPfad = TaskDataPfad
                Else
                    Canceld = True
                    Return False
                End If
            ElseIf TaskDataPfad.ToLower.EndsWith(".zip") Then
                OrginalDateiPfad = TaskDataPfad
                ' Unpacked into a folder of the zip's name; what it holds decides its type.
                Dim DestinationPath As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetFileNameWithoutExtension(TaskDataPfad))
                ' A folder left from an earlier unpacking under the same name is deleted first,
                ' since ExtractToDirectory fails when a target file already exists.
                If IO.Directory.Exists(DestinationPath) Then IO.Directory.Delete(DestinationPath, True)
                IO.Compression.ZipFile.ExtractToDirectory(TaskDataPfad, DestinationPath)
                Dim Dateien = IO.Directory.GetFiles(DestinationPath, "*", IO.SearchOption.AllDirectories)
                Dim DI As New FADE.DetailInfo
                Dim ZipTyp As FADE.ZipType = FADE.ZipType.Unknown
                ' The name check ignores case and searches all subfolders; the first match is
                ' read. A zip holding both TASKDATA.XML and shapes counts as task data.
                If Dateien.Any(Function(d) IO.Path.GetFileName(d).ToUpper = "TASKDATA.XML") Then
                    ZipTyp = FADE.ZipType.Taskdata
                    DestinationPath = Dateien.First(Function(d) IO.Path.GetFileName(d).ToUpper = "TASKDATA.XML")
                ElseIf Dateien.Any(Function(d) d.ToLower.EndsWith(".shp")) Then
                    ZipTyp = FADE.ZipType.Shape
                End If
                Select Case ZipTyp
                    ' Shape and unknown contents both end in Canceld below; only unknown contents
                    ' are reported.
                    Case FADE.ZipType.Shape
                    Case FADE.ZipType.Taskdata
                        DI.Pfad = DestinationPath
                        DI.Typ = ZipTyp
                        DI.FilePath = TaskDataPfad
                        TaskDataPfad = DestinationPath
                    Case FADE.ZipType.Unknown
                        Melden("Zip-Datei mit unbekanntem Inhalt")
                End Select
                If ZipTyp <> FADE.ZipType.Taskdata Then
                    Canceld = True
                    Return False
                End If
            End If
            Return True
        End Function

        ''' <summary>Shows a message to the user.</summary>
        Protected Overridable Sub Melden(Text As String)
            MsgBox(Text)
        End Sub

        ' The map (MapViewer.ucMapForm), held as Object so the class loads where WPF is missing.
        Private MapView As Object

        ''' <summary>
        ''' Nothing until ShowAuslesen creates the map; OnGesamtspur and the dialog use it.
        ''' </summary>
        Public ReadOnly Property MapViewer As MapViewer.ucMapForm
            Get
                Return MapView
            End Get
        End Property

        Public Property TSKdata As New Dictionary(Of String, TSKinfo)
        ''' <summary>
        ''' Walks the XML recursively and sorts each element by its code. DVC, PFD and TSK nodes are
        ''' kept whole for their readers; FRM, WKR, PDT, PGP and VPN become entries right here; XFR
        ''' pulls in an external file. Listed codes with no action are skipped with their children,
        ''' and any other element, the root included, is searched through its children. Non-element
        ''' nodes are ignored.
        ''' </summary>
        Private Sub ReadNode(Node As Xml.XmlNode)

            ' Names with P, digits, an underscore and letters are skipped with their subtree; the
            ' match is not anchored, so P12_Abc and XP_ are both skipped.
            Dim ExpressionP As New System.Text.RegularExpressions.Regex("P[0-9]*_[A-Z,a-z]*")
            Dim res As System.Text.RegularExpressions.Match = ExpressionP.Match(Node.Name)
            Dim NameMitEindeutigerID As Boolean = False
            If res.Success Then
            ElseIf Node.NodeType = Xml.XmlNodeType.Element Then
                Select Case Node.Name
                    Case "AFE"
                        HatLinkList = True
                    Case "BSN"
                    Case "CCT"
                    Case "CCG"
                    Case "CLD"
                    Case "CTP"
                    Case "CPC"
                    Case "CTR"
                    Case "DVC"
                        DVCs.Add(Node)
                    Case "FRM"
                        Dim FRM As New FRMinfo
                        ' Attribute A looks up the farm by key: a key met before reuses that
                        ' entry, so later attributes overwrite it. Attributes placed before A land
                        ' on the new object and are lost for a known key; WKR below works the same
                        ' way.
                        For Each pnt As Xml.XmlAttribute In Node.Attributes
                            Select Case pnt.Name
                                Case "A"
                                    FRM.Key = pnt.Value
                                    If Not Betriebe.ContainsKey(FRM.Key) Then
                                        Betriebe(FRM.Key) = FRM
                                    Else
                                        FRM = Betriebe(FRM.Key)
                                    End If
                                Case "B"
                                    FRM.Name = pnt.Value
                                Case "C"
                                    FRM.Strasse = pnt.Value
                                Case "E"
                                    FRM.PLZ = pnt.Value
                                Case "F"
                                    FRM.Ort = pnt.Value
                            End Select
                        Next
                        ' Recognition runs only while the entry is not yet recognised.
                        If Not FRM.Erkannt Then FRM.OnErkennen()
                    Case "OTQ"
                    Case "PFD"
                        PFDs.Add(Node)
                    Case "PDT"
                        Dim PDT As New ISOXML.Element.PDT
                        For Each pnt As Xml.XmlAttribute In Node.Attributes
                            Select Case pnt.Name
                                Case "A"
                                    PDT.Key = pnt.Value
                                Case "B"
                                    PDT.Name = pnt.Value
                                Case "C"
                                    PDT.PGPkey = pnt.Value
                                Case "D"
                                    PDT.VPNkey = pnt.Value
                                Case "F"
                                    PDT.ProduktType = pnt.Value
                            End Select
                        Next

                        ' A later PDT with the same key replaces the earlier one; PGP and VPN
                        ' below do the same.
                        PDTs(PDT.Key) = PDT
                    Case "PGP"
                        Dim Pgp As New ISOXML.Element.PGP
                        For Each pnt As Xml.XmlAttribute In Node.Attributes
                            Select Case pnt.Name
                                Case "A"
                                    Pgp.Key = pnt.Value
                                Case "B"
                                    Pgp.Name = pnt.Value
                                Case "C"
                                    Pgp.Gruppe = pnt.Value
                            End Select
                        Next
                        PGPs(Pgp.Key) = Pgp

                    Case "TCC"
                    Case "TSK"
                        TSKs.Add(Node)
                    Case "VPN"
                        Dim VPN As New ISOXML.Element.VPN
                        For Each pnt As Xml.XmlAttribute In Node.Attributes
                            Select Case pnt.Name
                                Case "A"
                                    VPN.Key = pnt.Value
                                Case "B"
                                    VPN.Offset = pnt.Value
                                Case "C"
                                    ' The file uses a point as decimal separator, so the value
                                    ' is read with the invariant culture.
                                    VPN.Scale = Double.Parse(pnt.Value, System.Globalization.CultureInfo.InvariantCulture)
                                Case "D"
                                    VPN.Digits = pnt.Value
                                Case "E"
                                    VPN.UnitName = pnt.Value
                            End Select
                        Next
                        VPNs(VPN.Key) = VPN

                    Case "WKR"
                        Dim WKR As New WKRinfo
                        For Each pnt As Xml.XmlAttribute In Node.Attributes
                            Select Case pnt.Name
                                Case "A"
                                    WKR.Key = pnt.Value
                                    If Not MArbeiter.ContainsKey(WKR.Key) Then
                                        MArbeiter(WKR.Key) = WKR
                                    Else
                                        WKR = MArbeiter(WKR.Key)
                                    End If
                                Case "B"
                                    WKR.Name = pnt.Value
                                Case "C"
                                    WKR.Vorname = pnt.Value
                                Case "L"
                                    WKR.MaId = pnt.Value
                            End Select
                        Next
                        If Not WKR.Erkannt Then WKR.OnErkennen()
                    Case "XFR"
                        Dim FileName As String = ""
                        For Each pnt As Xml.XmlAttribute In Node.Attributes
                            Select Case pnt.Name
                                Case "A"
                                    FileName = pnt.Value
                                Case "B"
                                    ' Only B="1" loads the file, and the name comes from A, so A
                                    ' must come before B in the attribute order.
                                    If pnt.Value = "1" Then
                                        ReadXFR(FileName)
                                    End If
                            End Select
                        Next
                    Case Else
                        If Node.HasChildNodes Then
                            For Each n As Xml.XmlNode In Node.ChildNodes
                                ReadNode(n)
                            Next
                        End If
                End Select
            End If

        End Sub
        ''' <summary>
        ''' Loads the referenced file next to TaskDataPfad with .XML appended and feeds it through
        ''' ReadNode into the same lists and maps; a missing file is skipped without a message.
        ''' </summary>
        Private Sub ReadXFR(File As String)
            Dim Path = IO.Path.Combine(IO.Path.GetDirectoryName(TaskDataPfad), File & ".XML")
            If IO.File.Exists(Path) Then
                Dim XDoc As New Xml.XmlDocument
                XDoc.XmlResolver = Nothing
                XDoc.Load(Path)
                ReadNode(XDoc.DocumentElement)
            End If
        End Sub

        ''' <summary>
        ''' Reads only the fields of a file, synchronously and without the link list, and turns each
        ''' into a GeoData sketch with line and point children. Devices and tasks are collected but
        ''' not read. Points are written as X,Y pairs separated by spaces, with any decimal comma
        ''' turned into a point: X 10,5 and Y 20,25 under a German culture give 10.5,20.25.
        ''' </summary>
        Public Function SkizzenEinlesen(Pfad As String) As List(Of Datenmodel.GrundDaten.GeoDaten.GeoData)
            IgnoreLinkList = True
            TaskDataPfad = Pfad
            Dim XDoc As New Xml.XmlDocument
            XDoc.XmlResolver = Nothing
            XDoc.Load(TaskDataPfad)
            ReadNode(XDoc.DocumentElement)
            Dim Ergebbnis = New List(Of Datenmodel.GrundDaten.GeoDaten.GeoData)
            ' One reader serves all fields on the calling thread; no handler is attached, so
            ' AddPFD is not called.
            Dim Reader As New PFDreader(Me)
            For Each P In PFDs
                Dim key = Reader.StartRead(P)
                ' Schlaege must hold the key the reader returns; the Dictionary indexer throws
                ' otherwise.
                Dim pfdInfo = Schlaege(key)
                Dim gd As New Datenmodel.GrundDaten.GeoDaten.GeoData(DModell.Grunddaten.GeoDaten)
                gd.CreateNewId()
                gd.Name = pfdInfo.Name
                Dim sb As New Text.StringBuilder
                If pfdInfo.SchlagKontur IsNot Nothing Then
                    For Each pnt As Datenmodel.Punkt In pfdInfo.SchlagKontur
                        sb.AppendFormat("{0},{1} ", pnt.X.ToString.Replace(",", "."), pnt.Y.ToString.Replace(",", "."))
                    Next
                End If
                gd.GData = sb.ToString.Trim()
                For Each lsg In pfdInfo.LSGs
                    Dim sbGeoData As New Text.StringBuilder
                    sbGeoData.Clear()
                    For Each pnt As System.Windows.Point In lsg.Points
                        sbGeoData.AppendFormat("{0},{1} ", pnt.X.ToString.Replace(",", "."), pnt.Y.ToString.Replace(",", "."))
                    Next
                    Dim LinienGeoData As New Datenmodel.GrundDaten.GeoDaten.GeoData(DModell.Grunddaten.GeoDaten)
                    LinienGeoData.CreateNewId()
                    LinienGeoData.LinienTyp = lsg.LinienTyp
                    LinienGeoData.GData = sbGeoData.ToString.Trim
                    LinienGeoData.Name = lsg.Name
                    LinienGeoData.ParentGeoDataID = gd.Id
                    ' Children are keyed by their new ID and point back to the field sketch
                    ' through ParentGeoDataID.
                    gd.GeoChilds.Add(LinienGeoData.Id, LinienGeoData)
                Next
                For Each pnt In pfdInfo.PNTS

                    Dim PntGeoData As New Datenmodel.GrundDaten.GeoDaten.GeoData(DModell.Grunddaten.GeoDaten)
                    PntGeoData.CreateNewId()
                    PntGeoData.LinienTyp = pnt.PunktTyp
                    PntGeoData.GData = pnt.Punkt.X.ToString.Replace(",", ".") & "," & pnt.Punkt.Y.ToString.Replace(",", ".")
                    PntGeoData.Name = pnt.Name
                    PntGeoData.ParentGeoDataID = gd.Id
                    gd.GeoChilds.Add(PntGeoData.Id, PntGeoData)

                Next
                Ergebbnis.Add(gd)
            Next

            Return Ergebbnis
        End Function

        Private _ZeigeDetailColumn As Boolean
        ''' <summary>
        ''' Showing the column gives it 3 star units of width, hiding it 0 pixels; TSKAktuell
        ''' changes with it, so both are announced.
        ''' </summary>
        Public Property ZeigeDetailColumn As Boolean
            Get
                Return _ZeigeDetailColumn
            End Get
            Set(value As Boolean)
                _ZeigeDetailColumn = value
                If value Then
                    DetailColumnWidth = New Windows.GridLength(3, Windows.GridUnitType.Star)
                Else
                    DetailColumnWidth = New Windows.GridLength(0, Windows.GridUnitType.Pixel)
                End If

                OnPropertyChanged("DetailColumnWidth")
                OnPropertyChanged("TSKAktuell")
            End Set
        End Property
        ' Held as Object so the class loads where WPF is missing; hidden (0 pixels) until set.
        Private _DetailColumnWidth As Object
        Public Property DetailColumnWidth As System.Windows.GridLength
            Get
                If _DetailColumnWidth Is Nothing Then _DetailColumnWidth = New System.Windows.GridLength(0, Windows.GridUnitType.Pixel)
                Return _DetailColumnWidth
            End Get
            Set(value As System.Windows.GridLength)
                _DetailColumnWidth = value
            End Set
        End Property
        Public Event MaschineAnlegen(Maschine As Datenmodel.SharedTypes.IsoXmlMaschine)
        ''' <summary>
        ''' Lets helper classes raise MaschineAnlegen, which only this class can raise.
        ''' </summary>
        Friend Sub OnMaschineAnlegen(Maschine As Datenmodel.SharedTypes.IsoXmlMaschine)
            RaiseEvent MaschineAnlegen(Maschine)
        End Sub


        Private _AktuellerTSK As TSKinfo
        Public Property AktuellerTSK As TSKinfo
            Get
                Return _AktuellerTSK
            End Get
            Set(value As TSKinfo)
                _AktuellerTSK = value
                OnPropertyChanged("AktuellerTSK")
                OnPropertyChanged("TSKAktuell")
            End Set
        End Property

        ''' <summary>
        ''' Nothing while the detail column is hidden, so the bound detail view stays empty.
        ''' </summary>
        Public ReadOnly Property TSKAktuell As TSKinfo
            Get
                If ZeigeDetailColumn Then
                    Return AktuellerTSK
                Else
                    Return Nothing
                End If
            End Get
        End Property
        Public Event MaKombiAnlegen()
        Friend Sub OnMaKombiAnlegen()
            RaiseEvent MaKombiAnlegen()
        End Sub
        ''' <summary>
        ''' Unrecognised devices, one per ClientNAME, filled by UnbekannteMaschinenCheck.
        ''' </summary>
        Public Property UnknownDVCListe As New List(Of DVCinfo)
        Public Property MaKombis As New List(Of Datenmodel.GrundDaten.MaschinenKombinationen.MaschinenKombi)
        Public Property DatenOK As Boolean
        Private MaKoFilter As New MaKombiFilter
        Private Class MaKombiFilter
            Public RelevanteMaschinen As New List(Of Datenmodel.GrundDaten.Maschinen.Maschine)
            ''' <summary>
            ''' Keeps combinations marked Anzeigen that use at least one machine in
            ''' RelevanteMaschinen; an empty list hides all of them.
            ''' </summary>
            Public Function Filter(item As Object) As Boolean
                Dim MaKombi As Datenmodel.GrundDaten.MaschinenKombinationen.MaschinenKombi
                MaKombi = TryCast(item, Datenmodel.GrundDaten.MaschinenKombinationen.MaschinenKombi)
                If MaKombi IsNot Nothing AndAlso MaKombi.Anzeigen Then
                    For Each MaEinsatz In MaKombi.MaschinenEinsatzListe
                        If RelevanteMaschinen.Contains(MaEinsatz.Maschine) Then
                            Return True
                        End If
                    Next
                End If
                Return False
            End Function
        End Class

        Private Class TaskFilter
            ''' <summary>
            ''' Passes every TSKinfo and rejects any other item.
            ''' </summary>
            Public Function Filter(item As Object) As Boolean
                Dim Tsk As TSKinfo
                Tsk = TryCast(item, TSKinfo)
                If Tsk IsNot Nothing Then
                    Return True
                End If
                Return False
            End Function
        End Class
        ''' <summary>
        ''' Runs after all tasks are in. An unrecognised device whose ClientNAME is not yet listed
        ''' gets a new ISO machine with a new ID and is listed, so two devices with the same
        ''' ClientNAME give one entry. Each recognised machine is added once to the filter's list.
        ''' The machine dialog opens while the list holds any entry, earlier ones included.
        ''' </summary>
        Public Sub UnbekannteMaschinenCheck()
            For Each D As DVCinfo In Maschinen.Values
                If D.Erkannt = False Then
                    Dim Exostiert As Boolean = False
                    For Each Chk In UnknownDVCListe
                        If Chk.ClientNAME = D.ClientNAME Then Exostiert = True
                    Next
                    If Not Exostiert Then
                        D.ISOmaschine = New Datenmodel.GrundDaten.MaschinenISOxml.MaschineISOxml(DModell.Grunddaten.MaschinenISOxml)
                        D.ISOmaschine.CreateNewId()
                        UnknownDVCListe.Add(D)
                    End If
                End If
                If D.Maschine IsNot Nothing Then
                    If Not MaKoFilter.RelevanteMaschinen.Contains(D.Maschine) Then
                        MaKoFilter.RelevanteMaschinen.Add(D.Maschine)
                    End If
                End If
            Next
            If UnknownDVCListe.Count > 0 Then
                OnShowMaschinen()
            End If
            OnPropertyChanged("HatUnbekannteMaschinen")
            ' A view made before (shown) is filtered again with the complete list; reading in the
            ' background makes none.
            If _MaschinenKombiView IsNot Nothing Then _MaschinenKombiView.Filter = New Predicate(Of Object)(AddressOf MaKoFilter.Filter)
        End Sub
        Public ReadOnly Property HatUnbekannteMaschinen As Boolean
            Get
                Return False
            End Get
        End Property
        ''' <summary>
        ''' DatenOK is cleared before the dialog. On OK, each listed device's name, machine and
        ''' ignore choice go to its ISO machine, which is saved; each task then evaluates its
        ''' machines again.
        ''' </summary>
        Public Sub OnShowMaschinen()
            DatenOK = False
            Dim MaschineErkennen As New fwpUnbekannteMaschine
            ' Late-bound owner: the dialog from ShowAuslesen, or Nothing when reading in the
            ' background.
            MaschineErkennen.Owner = fTaus
            MaschineErkennen.DataContext = Me
            If MaschineErkennen.ShowDialog Then
                'Bezeichnungen übertragen
                For Each M In UnknownDVCListe
                    M.ISOmaschine.ClientName = M.ClientNAME
                    M.ISOmaschine.Maschine = M.Maschine
                    M.ISOmaschine.Ignorieren = M.Ignorieren
                    M.ISOmaschine.Name = M.Name
                    M.ISOmaschine.Speichern()
                Next
                'Kontrolle
                For Each Ts In TaskListe
                    Ts.MaschinenAuswerten()
                    If Ts.MaKombiAnzahl <> 1 Then
                        For Each mk In Ts.DVCTotalMAP.Keys
                        Next
                    End If
                Next

            End If
        End Sub
        ''' <summary>
        ''' DatenOK stays True only if every listed device has a machine assigned or is ignored; one
        ''' device with neither turns it False.
        ''' </summary>
        Friend Sub MaschinenPrüfen()
            DatenOK = True
            For Each M In UnknownDVCListe
                If M.ISOmaschine Is Nothing OrElse M.ISOmaschine.Maschine Is Nothing Then
                    If Not M.Ignorieren Then
                        DatenOK = False
                    End If
                End If
            Next
            OnPropertyChanged("DatenOK")
        End Sub
        ''' <summary>
        ''' Count of devices reported read, kept by AddDVC and compared with DVCcount.
        ''' </summary>
        Private DVCcomplet As Integer

        Public Sub AddDVC(value As DVCinfo)
            ' Readers report from worker threads. The call is marshalled to the dialog's
            ' dispatcher, or to DModell's when running without a dialog, and Invoke blocks the
            ' worker until it has run. Without any dispatcher (no window) it runs right here.
            Dim d As System.Windows.Threading.Dispatcher = If(fTaus Is Nothing, DModell.Dispatcher, fTaus.Dispatcher)
            If d Is Nothing OrElse d.CheckAccess Then
                ' Results are keyed by device key, so a second report of the same key counts once.
                DVCErgebnis(value.Key) = True
                DVCcomplet = (From DV In DVCErgebnis Where DV.Value).Count
                PFDundDVCgelesen()
            Else
                d.Invoke(New Action(Of DVCinfo)(AddressOf AddDVC), value)
            End If
        End Sub
        ''' <summary>
        ''' Count of fields reported read; PFDundDVCgelesen compares it with PFDcount.
        ''' </summary>
        Public Property PFDcomlpet As Integer
        Public Sub AddPFD(value As PFDinfo)
            ' A report without a key is dropped and never counted, so PFDcomlpet stays below
            ' PFDcount.
            If value.Key Is Nothing Then Exit Sub
            ' Marshalled to a dispatcher just as in AddDVC.
            Dim d As System.Windows.Threading.Dispatcher = If(fTaus Is Nothing, DModell.Dispatcher, fTaus.Dispatcher)
            If d Is Nothing OrElse d.CheckAccess Then
                PFDErgebnis(value.Key) = True
                PFDcomlpet = (From P In PFDErgebnis Where P.Value).Count

                OnPropertyChanged("PFDcomlpet")
                PFDundDVCgelesen()
            Else
                d.Invoke(New Action(Of PFDinfo)(AddressOf AddPFD), value)
            End If
        End Sub

        Private TSKlesenGestartet As Boolean
        Public Sub PFDundDVCgelesen()
            ' Without a dispatcher the task readers report on their own threads; the lock holds
            ' their AddTSK back until this check is done, so the evaluation runs once.
            SyncLock Me
                ' Called after each field or device report; task readers start only when both
                ' counts reach their totals, and TSKlesenGestartet lets that happen once.
                If PFDcomlpet = PFDcount AndAlso DVCcomplet = DVCcount Then
                    If Not TSKlesenGestartet Then
                        TSKlesenGestartet = True
                        For Each Ts In TSKs
                            Dim Reader As New TSKreader(Me)
                            AddHandler Reader.TSKeingelesen, AddressOf AddTSK
                            ' Not awaited: all task readers run side by side and report through
                            ' AddTSK.
                            Task.Run(Function() Reader.StartRead(Ts))
                        Next
                        ' Covers task data with no TSK: both task counts are 0, so
                        ' CloseLadeHinweis evaluates at once.
                        CloseLadeHinweis()
                    End If
                End If
            End SyncLock

        End Sub

        ''' <summary>
        ''' Marshalled like AddDVC, so TaskListe grows on the dispatcher thread; the lock keeps
        ''' result, list and count in step with PFDundDVCgelesen.
        ''' </summary>
        Private Sub AddTSK(value As TSKinfo)
            Dim d As System.Windows.Threading.Dispatcher = If(fTaus Is Nothing, DModell.Dispatcher, fTaus.Dispatcher)
            If d Is Nothing OrElse d.CheckAccess Then
                SyncLock Me
                    TSKErgebnis(value.Key) = True
                    TaskListe.Add(value)
                    Try
                        TSKcomplet = (From T In TSKErgebnis Where T.Value).Count
                    Catch ex As Exception

                    End Try
                    OnPropertyChanged("TSKcomplet")
                    ' Each arriving task checks whether it was the last.
                    CloseLadeHinweis()
                End SyncLock
            Else
                d.Invoke(New Action(Of TSKinfo)(AddressOf AddTSK), value)
            End If
        End Sub

        ''' <summary>
        ''' Finishes once the completed count equals TSKcount. SBErstellen comes first, since
        ''' BackGroundReadCompletet reads the bookings it makes.
        ''' </summary>
        Private Sub CloseLadeHinweis()
            If TSKcomplet = TSKcount Then

                SBErstellen()
                AllesAusgewertet = True
                OnPropertyChanged("AllesAusgewertet")
                UnbekannteMaschinenCheck()
                If IstBackgroundReading Then
                    BackGroundReadCompletet()
                End If
            End If
        End Sub
#Region "Background lesen"
        ''' <summary>
        ''' Set only by StartBackGroundReader; CloseLadeHinweis then saves or records the result
        ''' itself.
        ''' </summary>
        Private IstBackgroundReading As Boolean
        Private IsoFile As String
        ''' <summary>
        ''' Reads without a dialog. TSKAuswerten loads TaskDataPfad, which is not set here, so the
        ''' caller sets it first; FileName goes into the booking record and OrginalDateiPfad. With
        ''' fTaus at Nothing, reports are marshalled to DModell's dispatcher.
        ''' </summary>
        Public Sub StartBackGroundReader(FileName As String)
            IstBackgroundReading = True
            IsoFile = FileName
            OrginalDateiPfad = FileName
            TSKAuswerten()
        End Sub

        Public Event IsoXmlUngebucht()
        ''' <summary>
        ''' Repeats the checks of OnBuchen without asking. Task data already booked is not booked
        ''' again. If any other check blocks, only an Ungebucht record for the file is saved and
        ''' IsoXmlUngebucht is raised; otherwise all bookings are saved as booked.
        ''' </summary>
        Private Sub BackGroundReadCompletet()
            If DateiGebuchtHash(TaskHash) Then Exit Sub
            Dim UngBuchnung As New Datenmodel.Buchen.IsoXmlBuchungsInfos.IsoXmlBuchungsInfo(DModell.Buchungen.IsoXmlBuchungsInfos)
            UngBuchnung.Datum = Now
            UngBuchnung.DateiPfad = IsoFile
            Dim Bedingung As Boolean
            If TSKBuchen.ErkannteSchläge = 0 Then
                Bedingung = True
                UngBuchnung.UnbekannteSchlaege = True
            End If
            For Each t As TSKinfo In TaskListe
                If t.HatNichtzugeordete AndAlso Not t.UnbekannteSchlaegeIgnorieren Then
                    UngBuchnung.UnbekannteSchlaege = True
                    Bedingung = True
                End If
            Next
            If TSKBuchen.UnbekannteMaschinen Then
                Dim Tsks As String = ""
                ' No view exists in the background, so Tasks yields TaskListe.
                For Each T As TSKinfo In Tasks
                    If T.MaschinenKombi Is Nothing _
                        AndAlso T.SchlagMAP.Count > 0 Then
                        Tsks &= T.Key & vbCrLf
                    End If
                Next
                If Not Tsks = "" Then
                    UngBuchnung.UnbekannteMaschine = True
                    ' A task without machine combination sets the flag, but blocks booking only
                    ' when the setting does not say to ignore it.
                    If Not DModell.AktuelleSettings.IsoXmlUnbekannteMaschineIgnorieren Then Bedingung = True
                End If
            End If
            If Bedingung Then
                UngBuchnung.Status = IsoXmlBuchungsStatus.UngebuchtFehlerhaft
                ' The record is saved only on this path; its flags show which checks failed.
                UngBuchnung.Speichern()
                RaiseEvent IsoXmlUngebucht()
            Else
                Dim ids = New List(Of Datenmodel.Datenbank.Query)
                ' Every booking is marked booked from ISOXML, but only those with assignments are
                ' saved; the split bookings in RBListe are all saved. The collected queries run in
                ' one DModell.Query call.
                For Each sb In TSKBuchen.SBListe
                    sb.BuchungsHerkunft = Buchungsherkuenfte.IsoXmlLesen
                    sb.Status = BuchungsStatus.gebucht
                    If sb.Zuordnungen.Count > 0 Then
                        ids.AddRange(sb.Speichern(False))
                    End If
                Next
                For Each sb In TSKBuchen.RBListe
                    ids.AddRange(sb.Speichern(False))
                Next
                DModell.Query(ids, False, False)
            End If

        End Sub

        ''' <summary>
        ''' Counts stored records, failed ones excluded, whose path contains the file's base name:
        ''' C:\Daten\TASKDATA.XML gives TASKDATA, which matches any path holding that text.
        ''' </summary>
        Private Function DateiGebucht() As Integer
            Dim dateiname As String
            Dim t = OrginalDateiPfad.Split("\")
            dateiname = t(t.Length - 1).Split(".")(0)
            Return (From Ixml In DModell.Buchungen.IsoXmlBuchungsInfos.IsoXmlBuchungsListe.Values Where Ixml.Status <> Datenmodel.Buchen.IsoXmlBuchungsStatus.UngebuchtFehlerhaft AndAlso Ixml.DateiPfad.Contains(dateiname)).Count
        End Function
        ''' <summary>
        ''' True when a stored record with this hash is not marked UngebuchtFehlerhaft; failed
        ''' records do not block a new booking.
        ''' </summary>
        Private Function DateiGebuchtHash(HashCode As Object) As Boolean
            Return (From Ixml In DModell.Buchungen.IsoXmlBuchungsInfos.IsoXmlBuchungsListe.Values Where Ixml.Status <> Datenmodel.Buchen.IsoXmlBuchungsStatus.UngebuchtFehlerhaft AndAlso Ixml.TSKHashcode = HashCode).Count > 0
        End Function

#End Region
    End Class
End Namespace
