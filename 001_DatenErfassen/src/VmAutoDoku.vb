' View model behind the automatic-documentation window. It lists tracking devices and their
' recorded sequences, shows the selected sequence's route and assigned fields on an embedded map,
' and runs context-menu actions on sequences and their collective bookings. GetControl must run
' first: it installs the device filter and the sequence sort, then picks a device, and that device
' drives the sequence filter through AktuellesDevice. Selecting a sequence through AktuelleSequenz
' rebuilds the map, the assignment view and the DirektBuchen and HatKultur flags. A separate
' sketch mode collects map clicks, computes an area and can save the outline as geodata and,
' optionally, as a new field.
Imports System.ComponentModel
Imports System.Windows.Data
Imports Datenmodel
Imports Datenmodel.Buchen
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.GeoDaten
Imports Datenmodel.GrundDaten.Schlaege
Imports Datenmodel.GrundDaten.Terminals
Public Class VmAutoDoku
    Inherits ViewModelMaster
    Public Parent As MassnahmenBuchen
    Private WithEvents MapView As New MapViewer.ucMapForm
    ''' <summary>
    ''' Declared WithEvents so that MapObjectChanged on the shared sequence collection re-applies
    ''' the sequence filter in SequenzListe_MapObjectChanged.
    ''' </summary>
    Private WithEvents SequenzListe As TrackingSequenzen = DModell.Buchungen.TrackingSequenzen
    ''' <summary>
    ''' Filter for SequenzView. It has no state of its own beyond Device and Alle, and it rejects
    ''' everything until AktuellesDevice has set Device.
    ''' </summary>
    Private Class TrackingSequenzFilter
        Public Alle As Boolean = False
        Public Device As Terminal
        Public Function Filter(item As Object) As Boolean
            If Device Is Nothing Then Return False
            Dim Item_ As TrackingSequenzen.TrackingSequenz = TryCast(item, TrackingSequenzen.TrackingSequenz)

            ' Terminals are matched by Id, so a sequence with no Device never passes.
            If Item_ IsNot Nothing AndAlso Item_.geloescht = False AndAlso Item_.Device?.Id = Device.Id Then
                ' An unfinished sequence that has no points yet is hidden even when Alle is set.
                If Item_.abgeschlossen = False AndAlso Item_.PunktListe.Count = 0 Then Return False
                If Alle Then
                    Return True
                Else
                    ' Without Alle, only sequences with a booking in status VorschlagAutodoku,
                    ' VorschlagAutodouUnberechnet or ZeigerAufAltauftragsdaten are listed.
                    Return Item_.Sammelbuchung IsNot Nothing AndAlso (Not (Item_.Sammelbuchung.Status <> Datenmodel.Buchen.BuchungsStatus.VorschlagAutodoku AndAlso Item_.Sammelbuchung.Status <> Datenmodel.Buchen.BuchungsStatus.VorschlagAutodouUnberechnet AndAlso Item_.Sammelbuchung.Status <> Datenmodel.Buchen.BuchungsStatus.ZeigerAufAltauftragsdaten) OrElse Item_.Sammelbuchung.Status = Datenmodel.Buchen.BuchungsStatus.VorschlagAutodoku)
                End If
            Else
                Return False
            End If
        End Function
    End Class
    Public Event BuchungEdit(Sammelbuchung As Sammelbuchung)
    Private fSkizze As fwpSkizzenpunkte
    Private SequenzFilter As New TrackingSequenzFilter
    ''' <summary>
    ''' Both views wrap the shared model collections. Their filters are attached later, in
    ''' GetControl and FiltereSequenzen, so they show everything until then.
    ''' </summary>
    Public Property DeviceView As New ListCollectionView(DModell.Grunddaten.Terminal.TerminalListe.DataCollection)
    Public Property SequenzView As New ListCollectionView(DModell.Buchungen.TrackingSequenzen.SequenzListe.DataCollection)
    Private Class TerminalFilter
        Public Function Filter(item As Object) As Boolean
            Dim Item_ As Terminal = TryCast(item, Terminal)
            ' Only devices of the types Trackingbox, AppTracking and TeltonikaBox with Anzeigen
            ' set appear in the device list.
            Return Item_ IsNot Nothing AndAlso (Item_.GeraeteTyp = GeraeteTypen.Trackingbox OrElse Item_.GeraeteTyp = GeraeteTypen.AppTracking OrElse Item_.GeraeteTyp = GeraeteTypen.TeltonikaBox) AndAlso Item_.Anzeigen
        End Function
    End Class
    Public Property IstMultiWahl As Boolean
        Get
            Return _IstMultiWahl
        End Get
        Set(value As Boolean)
            _IstMultiWahl = value
            OnPropertyChanged("IstMultiWahl")
        End Set
    End Property
    Private _IstMultiWahl As Boolean

    Public Property DirektBuchen As Boolean
    Public Property HatKultur As Boolean
    ''' <summary>
    ''' Set from outside through WriteMultiListe. The multi-delete branch and SequenzenZusammenfügen
    ''' read it, and the merge needs it to be non-null and non-empty.
    ''' </summary>
    Private MultiWahlListe As List(Of TrackingSequenzen.TrackingSequenz)
    ''' <summary>
    ''' Always returns True. The declared return type is Object because none is given.
    ''' </summary>
    Public Function WriteMultiListe(value As List(Of TrackingSequenzen.TrackingSequenz))
        MultiWahlListe = value
        Return True
    End Function
    Private _AktuellesDevice As Terminal
    Public Property AktuellesDevice As Terminal
        Get
            Return _AktuellesDevice
        End Get
        Set(value As Terminal)
            ' Setting the device updates the filter's Device and reassigns the filter. This makes
            ' the sequence list switch to that terminal's sequences. No PropertyChanged is raised
            ' here.
            _AktuellesDevice = value
            SequenzFilter.Device = value
            FiltereSequenzen()
        End Set
    End Property
    Private ZOFilter As New ZuordnungsFilter
    Private Class ZuordnungsFilter
        Public Function Filter(item As Object) As Boolean
            Dim Item_ As Buchen.BuchungsZuordnung = TryCast(item, BuchungsZuordnung)
            ' Only assignments with Anzeigen set are shown in ZuordnungsView.
            Return Item_ IsNot Nothing AndAlso Item_.Anzeigen
        End Function
    End Class

    Private _GebuchteZeigen As Boolean
    Private _AktuelleSequenz As TrackingSequenzen.TrackingSequenz
    Public Property AktuelleSequenz As TrackingSequenzen.TrackingSequenz
        Get
            Return _AktuelleSequenz
        End Get
        Set(value As TrackingSequenzen.TrackingSequenz)
            _AktuelleSequenz = value
            OnPropertyChanged("AktuelleSequenz")
            ' The map's base layer is cleared before fields and the route for the new selection
            ' are drawn, so nothing from the previous sequence remains.
            MapView.OnBasisClear()
            Dim SchlagListe As New List(Of Schlag)
            If _AktuelleSequenz?.Sammelbuchung IsNot Nothing Then
                ' DirektBuchen is False only when the status is VorschlagAutodoku and Ende has a
                ' value. For example, a VorschlagAutodoku sequence with no Ende yet gets True, and
                ' any other status gets True.
                DirektBuchen = _AktuelleSequenz.Sammelbuchung.Status <> Datenmodel.Buchen.BuchungsStatus.VorschlagAutodoku
                If DirektBuchen = False AndAlso _AktuelleSequenz.Sammelbuchung.Status = Datenmodel.Buchen.BuchungsStatus.VorschlagAutodoku AndAlso _AktuelleSequenz.Ende.HasValue = False Then
                    DirektBuchen = True
                End If
                OnPropertyChanged("DirektBuchen")
                HatKultur = _AktuelleSequenz.Sammelbuchung.VorlageKulturgruppe IsNot Nothing
                OnPropertyChanged("HatKultur")
                ' Fields are collected once each from visible assignments. They are also the
                ' fallback for centring the map when the sequence has no points.
                For Each Z As BuchungsZuordnung In _AktuelleSequenz.Sammelbuchung.Zuordnungen
                    If Z.Anzeigen Then
                        If SchlagListe.Contains(Z.Schlag) = False Then SchlagListe.Add(Z.Schlag)
                    End If
                    MapView.AddAlleSchläge(SchlagListe, False, True)
                Next
                ' A new view is created for each selection. FiltereZuordnungen then attaches
                ' ZOFilter to it.
                ZuordnungsView = New ListCollectionView(_AktuelleSequenz.Sammelbuchung.Zuordnungen)
            Else
                ZuordnungsView = Nothing
            End If
            OnPropertyChanged("ZuordnungsView")
            FiltereZuordnungen()
            Dim Routenpunkte As New List(Of Punkt)
            ' The extremes start at sentinel values beyond the coordinates, so the first point
            ' sets all four.
            Dim Xmin As Double = 360
            Dim Ymin As Double = 360
            Dim XMax As Double = -360
            Dim Ymax As Double = -360
            If _AktuelleSequenz IsNot Nothing Then
                ' Points are drawn in time order, so the route polyline follows the path that was
                ' driven.
                For Each P As TrackingPunkt In _AktuelleSequenz.PunktListe.OrderBy(Function(TP) TP.Zeitpunkt)
                    Dim pX As Double = P.Xpos()
                    Dim pY As Double = P.YPos()
                    If pX < Xmin Then Xmin = pX
                    If pY < Ymin Then Ymin = pY
                    If pX > XMax Then XMax = pX
                    If pY > Ymax Then Ymax = pY
                    Routenpunkte.Add(New Punkt(pX, pY))
                Next
            End If
            ' With no track points, Xmin stays 360 and XMax stays -360, so the midpoint is 0 and
            ' the fields are used instead. With points at X 9.8 and 10.2, the map centres at X
            ' 10.0. MapCenterAt takes the Y centre first.
            If (Xmin + XMax) / 2 <> 0 Then
                MapView.MapCenterAt((Ymin + Ymax) / 2, (Xmin + XMax) / 2)
            Else
                ' The fallback continues from the same sentinel extremes, so the centre is the
                ' midpoint of the bounding box of all field polygons.
                If SchlagListe.Count > 0 Then
                    For Each Schlag In SchlagListe
                        For Each P As Punkt In Schlag.GeoDaten.Polygon
                            Dim pX As Double = P.X
                            Dim pY As Double = P.Y

                            If pX < Xmin Then Xmin = pX
                            If pY < Ymin Then Ymin = pY
                            If pX > XMax Then XMax = pX
                            If pY > Ymax Then Ymax = pY
                        Next
                    Next
                    MapView.MapCenterAt((Ymin + Ymax) / 2, (Xmin + XMax) / 2)
                Else
                    ' This is reached when there are neither track points nor visible assigned
                    ' fields.
                    MapView.CenterMap(True)
                End If
            End If
            ' Old routes are cleared even when the new selection has no points, so an empty
            ' sequence shows no stale track.
            MapView.ClearRouten(True)
            If Routenpunkte.Count > 0 Then MapView.DrawRoute(Routenpunkte, 0, Nothing, False)
        End Set
    End Property
    ''' <summary>
    ''' Reassigning Filter makes the ListCollectionView re-evaluate every item against ZOFilter.
    ''' </summary>
    Private Sub FiltereZuordnungen()
        If ZuordnungsView IsNot Nothing Then
            ZuordnungsView.Filter = AddressOf ZOFilter.Filter
        End If
    End Sub

    Public Property ZuordnungsView As ListCollectionView
    ''' <summary>
    ''' The Bereich command opens the area dialog instead. Any other command clones the booking,
    ''' stamps the command as Bereich and raises BuchungEdit with the clone, so the handler works on
    ''' a copy and not the stored booking.
    ''' </summary>
    Public Sub OnBuchen(Befehl As SchlagEventTyp)
        If Befehl = SchlagEventTyp.Bereich Then
            OnBereichFestlegen()
            Exit Sub
        End If
        If AktuelleSequenz?.Sammelbuchung IsNot Nothing Then
            Dim Buchung As Sammelbuchung = AktuelleSequenz.Sammelbuchung.Clone
            Buchung.Bereich = Befehl
            RaiseEvent BuchungEdit(Buchung)
        End If
    End Sub
    ''' <summary>
    ''' The method needs AktuelleSequenz and its Sammelbuchung to be set. If Prüfen.Rückfrage
    ''' returns False, nothing changes. An unknown Id only re-applies the filter.
    ''' </summary>
    Public Sub OnZuordnungDelete(Id As Guid)
        If Prüfen.Rückfrage(Nothing) = False Then Exit Sub
        Dim Z As Datenmodel.Buchen.BuchungsZuordnung = AktuelleSequenz.Sammelbuchung.Zuordnungen.FirstOrDefault(Function(BZ) BZ.Id = Id)
        If Z IsNot Nothing Then
            ' The assignment is flagged and saved rather than removed from the collection.
            Z.geloescht = True
            Z.Speichern()
        End If

        FiltereZuordnungen()
    End Sub
    Public Sub OnBereichFestlegen()
        Dim fdok As New fwpDokBereich
        ' The dialog is bound to this view model, so what it edits lands directly in these
        ' properties.
        fdok.DataContext = Me
        fdok.ShowDialog()
    End Sub
    Public Sub OnTrennen()
        Trennen()
    End Sub
    ''' <summary>
    ''' Central dispatcher for context-menu actions. Every action needs a selected sequence.
    ''' </summary>
    Public Sub OnContexMenu(Aktion As SchlagEventTyp)
        If AktuelleSequenz Is Nothing Then Exit Sub
        Select Case Aktion
            Case SchlagEventTyp.Edit
                ' Reopens booking editing with the booking's current Bereich as the command.
                If AktuelleSequenz?.Sammelbuchung IsNot Nothing Then OnBuchen(AktuelleSequenz.Sammelbuchung.Bereich)
            Case SchlagEventTyp.Trennen
                Trennen()
            Case SchlagEventTyp.ZuordnungenEntfernen
                DModell.Buchungen.TrackingSequenzen.SequenzReset(AktuelleSequenz.Id, False)

            ' The culture template is cleared and saved before the sequence is reset.
            Case SchlagEventTyp.KulturenEntfernen
                If AktuelleSequenz.Sammelbuchung IsNot Nothing Then
                    AktuelleSequenz.Sammelbuchung.VorlageKulturgruppe = Nothing
                    AktuelleSequenz.Sammelbuchung.Speichern()
                End If
                DModell.Buchungen.TrackingSequenzen.SequenzReset(AktuelleSequenz.Id, False)
            Case SchlagEventTyp.DetailsEntfernen
                If AktuelleSequenz?.Sammelbuchung IsNot Nothing Then
                    For Each d In AktuelleSequenz.Sammelbuchung.Details
                        d.geloescht = True
                    Next
                    ' After the details are flagged deleted, the area is set back to
                    ' UndefiniertAD.
                    AktuelleSequenz.Sammelbuchung.Bereich = BuchungsBereich.UndefiniertAD
                    AktuelleSequenz.Sammelbuchung.Speichern()
                End If
            Case SchlagEventTyp.Delete
                If Prüfen.Rückfrage(Nothing) = False Then Exit Sub
                ' With a multi-selection, sequences whose booking is not VorschlagAutodoku are
                ' skipped. Sequences without a booking are always deleted. A single delete has
                ' no status check.
                If MultiWahlListe IsNot Nothing Then
                    For Each SQ As TrackingSequenzen.TrackingSequenz In MultiWahlListe
                        If SQ.Sammelbuchung IsNot Nothing Then
                            If SQ.Sammelbuchung.Status <> Datenmodel.Buchen.BuchungsStatus.VorschlagAutodoku Then Continue For
                            DeleteSequenz(SQ)
                        Else
                            DeleteSequenz(SQ)
                        End If
                    Next

                Else
                    If AktuelleSequenz IsNot Nothing Then
                        DeleteSequenz(AktuelleSequenz)
                    End If
                End If
            Case SchlagEventTyp.Abschliessen
                ' Passes True to SequenzAuswerten for the selected sequence.
                DModell.Buchungen.TrackingSequenzen.SequenzAuswerten(AktuelleSequenz.Id, True)
            Case SchlagEventTyp.Zusammenlegen
                SequenzenZusammenfügen()
            Case SchlagEventTyp.BuchenMM, SchlagEventTyp.BuchenBE, SchlagEventTyp.BuchenPS, SchlagEventTyp.BuchenMD, SchlagEventTyp.BuchenWD, SchlagEventTyp.BuchenBW, SchlagEventTyp.BuchenER, SchlagEventTyp.BuchenKO
                If AktuelleSequenz?.Sammelbuchung IsNot Nothing Then
                    OnBuchen(Aktion)
                End If
            Case Else
                ' Any action not handled above only shows a message containing the action value.
                MsgBox("Nicht angelegt " & Aktion)
        End Select

    End Sub
    ''' <summary>
    ''' Cascading soft delete: assignments and details are flagged first, and the booking is saved
    ''' once with them. Then the sequence itself is flagged and saved.
    ''' </summary>
    Private Sub DeleteSequenz(SQ As TrackingSequenzen.TrackingSequenz)
        If SQ.Sammelbuchung IsNot Nothing Then
            For Each Z As BuchungsZuordnung In SQ.Sammelbuchung.Zuordnungen
                Z.geloescht = True
            Next
            For Each Z As Buchen.BuchungsDetailElementMaster In SQ.Sammelbuchung.Details
                Z.geloescht = True
            Next
            SQ.Sammelbuchung.geloescht = True
            SQ.Sammelbuchung.Speichern()
        End If
        SQ.geloescht = True
        SQ.Speichern()
    End Sub
    ''' <summary>
    ''' The first sequence in MultiWahlListe is the target. The others are merged into it from the
    ''' last one back to index 1. Each source must have a Sammelbuchung.
    ''' </summary>
    Private Sub SequenzenZusammenfügen()
        Dim Zeitpunkt As Date = Now
        Dim EndSQ As TrackingSequenzen.TrackingSequenz = MultiWahlListe(0)
        ' Running backwards keeps indexes stable while sources are deleted from the store.
        For index1 = MultiWahlListe.Count - 1 To 1 Step -1
            Dim SQ As TrackingSequenzen.TrackingSequenz = MultiWahlListe(index1)
            EndSQ.PunkteSpeichernZusammenfuegen(SQ)
            ' Runs backwards because assignments can be removed from this same collection inside
            ' the loop.
            For index = SQ.Sammelbuchung.Zuordnungen.Count - 1 To 0 Step -1
                Dim Z As BuchungsZuordnung = SQ.Sammelbuchung.Zuordnungen(index)
                'Zuordnungen 
                Dim IstVorhanden As Boolean = False
                If Z.geloescht = False Then
                    For Each Ziel As BuchungsZuordnung In EndSQ.Sammelbuchung.Zuordnungen
                        ' Fields are compared by reference. An assignment whose field the target
                        ' already has is flagged deleted instead of being moved.
                        If Ziel.Schlag Is Z.Schlag Then
                            IstVorhanden = True
                        End If
                    Next
                    If IstVorhanden = False Then
                        ' A moved assignment is removed from the source, repointed to the target
                        ' booking and added there. The target booking is then linked back to the
                        ' target sequence.
                        SQ.Sammelbuchung.Zuordnungen.Remove(Z)
                        Z.Sammelbuchung = EndSQ.Sammelbuchung
                        EndSQ.Sammelbuchung.Zuordnungen.Add(Z)
                        EndSQ.Sammelbuchung.TrackingSequenz = EndSQ
                    Else
                        Z.geloescht = True
                    End If
                End If
                For Each Detail In SQ.Sammelbuchung.Details
                    Detail.geloescht = True
                Next
            Next

            ' The source booking and sequence are removed through Delete, not only flagged as in
            ' DeleteSequenz.
            SQ.Sammelbuchung.Delete()
            SQ.Delete()
        Next
        ' After merging, the target's times are reset and the sequence is reset with True.
        EndSQ.ResetZeiten()

        DModell.Buchungen.TrackingSequenzen.SequenzReset(EndSQ.Id, True)
    End Sub
    Public Sub Trennen()
        ' The current sequence is handed to a separate splitting view model, which shows its own
        ' window.
        Dim VTrenn As New VmSpurTrennen
        VTrenn.Trennen(AktuelleSequenz)
        VTrenn.ShowTrennen()
    End Sub
    Private Sub FiltereSequenzen()
        SequenzView.Filter = AddressOf SequenzFilter.Filter
    End Sub
    ''' <summary>
    ''' Model changes to sequences re-apply the filter, so the list reflects updated status or
    ''' points.
    ''' </summary>
    Private Sub SequenzListe_MapObjectChanged(ID As Guid) Handles SequenzListe.MapObjectChanged
        FiltereSequenzen()
    End Sub

    Public Property PunktListe As New ObjectModel.ObservableCollection(Of DatenVerwaltung.Skizzen.ClickPos)
    ''' <summary>
    ''' The outline is saved only if the save dialog confirms and at least one point exists. The
    ''' sketch is cleared in every case afterwards.
    ''' </summary>
    Public Sub OnSkizzenSpeichern()
        Dim VmS As New VmSkizze
        If VmS.ShowSpeichern(DModell.MainWindow) AndAlso PunktListe.Count > 0 Then
            Dim GeoDataOut As New Datenmodel.GrundDaten.GeoDaten.GeoData(DModell.Grunddaten.GeoDaten)
            GeoDataOut.Name = VmS.Skizzenname
            GeoDataOut.Datum = Now
            GeoDataOut.CreateNewId()
            Dim html_ As New Text.StringBuilder
            For Each KP In Me.PunktListe
                ' Each point is written as "lng,lat " with commas turned into dots. For example,
                ' Lat 52,5 and Lng 13,4 become "13.4,52.5 ". This keeps the output independent of
                ' a decimal-comma culture.
                html_.AppendFormat("{1},{0} ", KP.Lat.ToString.Replace(",", "."), KP.Lng.ToString.Replace(",", "."))
            Next
            ' The first point is appended again without a trailing space, which closes the ring.
            html_.AppendFormat("{1},{0}", PunktListe(0).Lat.ToString.Replace(",", "."), PunktListe(0).Lng.ToString.Replace(",", "."))
            GeoDataOut.GData = html_.ToString
            GeoDataOut.Speichern()
            If VmS.SchlagErstellen = True Then
                ' Name and area of the new geodata prefill the field editor. Only a confirmed edit
                ' attaches the geodata to the new field and sets NeuerSchlagangelegt.
                Dim InitData = New Collections.Generic.List(Of Object)
                InitData.Add(GeoDataOut.Name)
                InitData.Add(GeoDataOut.Flaeche)

                Dim EditVm = New DatenVerwaltung.SchlagVW With {.DirektEdit = True, .ParentWindow = DModell.MainWindow, .AktuellesJahr = DModell.AktuellesJahr}
                If EditVm.OnSchlagEdit(Nothing, InitData, VmS.AktuellerBetrieb) Then
                    EditVm.EditetSchlag.GeoDaten = GeoDataOut
                    EditVm.EditetSchlag.Speichern()
                    NeuerSchlagangelegt = True
                    OnPropertyChanged("NeuerSchlagangelegt")
                End If
            End If
        End If
        PunkteClear()
    End Sub
    Public Sub OnSkizzenpunkteClear()
        PunkteClear()
    End Sub
    Public Sub OnSpurReset()
        ' Clears the tracking field list held in the shared model.
        DModell.Grunddaten.Schlaege.TrackingSchlaege = Nothing
    End Sub

    Public Property NeuerSchlagangelegt As Boolean
    ''' <summary>
    ''' Clicks are ignored unless sketch mode is on, which is also what creates Points. X is stored
    ''' as Lat and Y as Lng, while the map point is built as (Y, X).
    ''' </summary>
    Private Sub MapView_PoistionClick(X As Double, Y As Double) Handles MapView.PoistionClick
        If PunkteAufzeichnen = False Then Exit Sub
        Points.Add(New Windows.Point(Y, X))
        PunktListe.Add(New DatenVerwaltung.Skizzen.ClickPos With {.Lat = X, .Lng = Y})
        ' A line needs two points, and an area needs three.
        If Points.Count > 1 Then
            MapView.DrawSkizze(Points)
        End If
        If Points.Count > 2 Then
            SkizzeBerechnen()
        End If

    End Sub
    Private Sub SkizzeBerechnen()
        Dim Polygon As New Collections.Generic.List(Of Punkt)
        For Each P As Windows.Point In Points
            Polygon.Add(New Punkt(P.X, P.Y))
        Next

        ' Abs makes the area independent of the sign PolygonFlaeche returns for the click order,
        ' and the result is rounded to four decimals.
        SkizzenFlaeche = System.Math.Round(System.Math.Abs(Datenmodel.GrundDaten.GeoDaten.GeoData.PolygonFlaeche(Polygon)), 4)
        OnPropertyChanged("SkizzenFlaeche")
    End Sub
    Public Property SkizzenFlaeche As Double?
    Private Sub PunkteClear()
        ' Resets the area, both point lists and the map sketch together, so they stay in step.
        SkizzenFlaeche = Nothing
        PunktListe.Clear()
        Points.Clear()
        MapView.OnSkizzenClear()
        OnPropertyChanged("SkizzenFlaeche")
    End Sub
    Private Points As Windows.Media.PointCollection
    Public Property PunkteAufzeichnen As Boolean
        Get
            Return _PunkteAufzeichnen
        End Get
        Set(value As Boolean)
            _PunkteAufzeichnen = value
            ' Switching off clears the sketch and closes the points window. The Catch swallows the
            ' exception when fSkizze was never created.
            If value = False Then
                PunkteClear()
                Try
                    fSkizze.Close()
                Catch
                End Try
                OnPropertyChanged("PunkteAufzeichnen")
            Else
                ' Switching on starts a fresh point collection and opens a non-modal points window
                ' owned by the main window and bound to this view model.
                Points = New Windows.Media.PointCollection
                fSkizze = New fwpSkizzenpunkte
                fSkizze.DataContext = Me
                fSkizze.WindowStartupLocation = Windows.WindowStartupLocation.CenterOwner
                fSkizze.Owner = DModell.MainWindow
                fSkizze.Show()
            End If
        End Set
    End Property

    Private _PunkteAufzeichnen As Boolean
    ''' <summary>
    ''' The device filter and sort are installed here. The device comes from the saved LastTerminal
    ''' if there is one, otherwise the first visible device. Setting it applies the sequence filter
    ''' before the control is returned.
    ''' </summary>
    Public Function GetControl() As Windows.Controls.UserControl
        Dim TFil As New TerminalFilter

        DeviceView.Filter = AddressOf TFil.Filter

        ' Newest sequences come first, sorted by Beginn descending.
        SequenzView.SortDescriptions.Add(New ComponentModel.SortDescription("Beginn", ComponentModel.ListSortDirection.Descending))

        If DModell.AktuelleSettings.LastTerminal.HasValue Then
            AktuellesDevice = DModell.Grunddaten.Terminal.GetElement(DModell.AktuelleSettings.LastTerminal.Value)
        Else
            If DeviceView.Count > 0 Then AktuellesDevice = DeviceView(0)
        End If
        Dim T As New ucAutoDoku
        T.DataContext = Me
        ' The single MapView instance is hosted inside the returned control.
        T.panContent.Children.Add(MapView)
        MapView.CenterMap(True)
        Return T
    End Function
    ''' <summary>
    ''' Runs the window modally. Once it closes, the chosen device is saved as LastTerminal for the
    ''' next call of GetControl.
    ''' </summary>
    Public Sub ShowTracking()
        Dim fAutoDoku As New fwpLeerContainer
        fAutoDoku.ChildContainer.Children.Add(GetControl)
        fAutoDoku.Title = "Automatische Dokumentation"
        fAutoDoku.Owner = DModell.MainWindow
        fAutoDoku.ShowDialog()
        If AktuellesDevice IsNot Nothing Then
            DModell.AktuelleSettings.LastTerminal = AktuellesDevice.Id
            DModell.AktuelleSettings.Speichern()
        End If
    End Sub


End Class
