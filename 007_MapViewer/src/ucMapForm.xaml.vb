' Hosts a GMap.NET WinForms map inside a WPF user control and draws the farm data model on it. It
' draws field outlines (Schlag) and their sub-plots (Satz), soil-test colouring, sketches and
' detail geometry, GPS tracks with stop detection, and info-point circles. Each kind of drawing
' has its own GMapOverlay, so a caller can clear or replace one layer without touching the others.
' The Add… methods grow the shared minX/maxX/minY/maxY bounding box, and CenterMapLocal reads it
' to recentre the map. Map mouse, hover and click events are mapped back to model objects through
' the Guid in each shape's Tag and re-raised as this control's events. The chosen map provider is
' loaded from the current settings and saved back to them.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Shapes
Imports Datenmodel
Imports Datenmodel.Stuff
Imports Controls = System.Windows.Controls
Imports System.Windows.Forms
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports DM = Datenmodel

Public Class ucMapForm

    ''' <summary>
    ''' Raised on a map press that is not over an info-point disc, with latitude first and longitude
    ''' second.
    ''' </summary>
    Public Event PoistionClick(X As Double, Y As Double)
    ''' <summary>
    ''' Raised on a polygon click with the field found from the polygon's Tag, or the parent field
    ''' of a clicked Satz, or Nothing when the Tag matches neither.
    ''' </summary>
    Public Event SchlagClick(Schlag As DM.GrundDaten.Schlaege.Schlag)
    ''' <summary>
    ''' Raised with the field under the pointer on entering a polygon, and with Nothing on leaving
    ''' any polygon or entering a non-field one while Punktliste is Nothing.
    ''' </summary>
    Public Event EnterSchlag(Schlag As DM.GrundDaten.Schlaege.Schlag)
    Public Event MultiWahl(value As Boolean)
    Public Event PunktAngeclick(PT As DM.GrundDaten.GeoDaten.GeoData)
    Public Event ZeigeAlleMarker(value As Boolean)
    ''' <summary>
    ''' Raised once per call of the track overload of DrawRoute, with every stop of more than 900
    ''' seconds found; the list may be empty.
    ''' </summary>
    Public Event LangZeitPunkte(value As List(Of PositionZeitSpanne))

    ''' <summary>
    ''' WithEvents lets the Handles clauses below receive mouse, polygon and zoom events from this
    ''' WinForms map.
    ''' </summary>
    Dim WithEvents FMAP As GMapControl

    ''' <summary>
    ''' One overlay per drawing layer; GMap.NET renders overlays in collection order, so the order
    ''' in which the constructor adds them decides which layer lies on top.
    ''' </summary>
    Dim NummernOverlay As GMapOverlay
    Dim MarkerOverlay As GMapOverlay
    Dim POIMarkerOverlay As GMapOverlay
    Dim PolygonOverlay As GMapOverlay
    Dim SkizzenOverlay As GMapOverlay
    Dim RoutenOverlay As GMapOverlay
    ''' <summary>
    ''' RoutenOverlayTOP is shared by DrawCenterCircle, DrawRouteTOP and DrawAktuellePositon; the
    ''' first two clear it, so each replaces what the others drew there.
    ''' </summary>
    Dim RoutenOverlayTOP As GMapOverlay
    Dim KonturOverlay As GMapOverlay
    Dim PunkteOverlay As GMapOverlay

    ''' <summary>
    ''' Shared model instance that supplies fields, Satz data, settings, the current farm and the
    ''' program configuration to every method here.
    ''' </summary>
    Dim DModell As DM.Daten = DM.Daten.Instance(0)

    Dim CurrentMarker As GMapMarker

    ''' <summary>
    ''' Info points searched by FMAP_OnPolygonEnter to turn a hovered polygon's Guid back into its
    ''' GeoData.
    ''' </summary>
    Public Property Punktliste As System.Collections.ObjectModel.ObservableCollection(Of DM.GrundDaten.GeoDaten.GeoData)
    ''' <summary>
    ''' When True, MouseDown leaves a small gray marker at each press in MarkerOverlay.
    ''' </summary>
    Dim ReagiereAufClick As Boolean

    ''' <summary>
    ''' Bounding box of drawn shapes: minX/maxX hold latitudes (Punkt.Y) and minY/maxY hold
    ''' longitudes (Punkt.X). Callers reset them to 200/-200 so that any real coordinate replaces
    ''' these starting values.
    ''' </summary>
    Dim minX, maxX, minY, maxY As Double

    ''' <summary>
    ''' Produces the bitmaps used as images for pins, plaques and handles.
    ''' </summary>
    Dim Markers As New PinMaker

    ''' <summary>
    ''' Year of the last AddAlleSchläge(Jahr) call; the multi-farm redraw and unchecking chkWählen
    ''' reuse it.
    ''' </summary>
    Dim _Jahr As Integer

    ''' <summary>
    ''' True only when the last AddAlleSchläge(list) call got exactly one field; CenterMapLocal then
    ''' ignores farm positions. No other method changes it.
    ''' </summary>
    Dim NurEinSchlag As Boolean

    ''' <summary>
    ''' Running number for unnamed point-type Satz pins ("S 1", "S 2", …); reset by OnAktuellerSatz.
    ''' </summary>
    Dim SatzCount As Integer

    Sub New()
        InitializeComponent()
        ' The map is a WinForms control; it is placed into the WPF host only after its layers are
        ' set up.
        FMAP = New GMap.NET.WindowsForms.GMapControl
        ' ServerOnly makes GMap.NET load tiles only from the provider's server, without its local
        ' tile cache.
        GMap.NET.GMaps.Instance.Mode = GMap.NET.AccessMode.ServerOnly
        FMAP.MapProvider = GMap.NET.MapProviders.GoogleSatelliteMapProvider.Instance
        ' Zoom starts at 17 within 7 to 22; btPlus and btMinus stay inside these limits.
        FMAP.MinZoom = 7
        FMAP.MaxZoom = 22
        FMAP.Zoom = 17
        ' Initial centre (latitude, longitude), kept until data is drawn and the map is recentred.
        FMAP.Position = New GMap.NET.PointLatLng(47.754, 9.575)
        FMAP.ShowCenter = False
        FMAP.AllowDrop = True
        ' Left-button dragging pans the map, but each press still reaches FMAP_MouseDown, so
        ' starting a drag also raises a click event.
        FMAP.DragButton = Windows.Forms.MouseButtons.Left
        FMAP.MouseWheelZoomEnabled = True

        ' Layers are added bottom to top: field polygons, sketch outlines, field markers, info
        ' discs, routes, sketches, top routes, info pins and finally numbers.
        PolygonOverlay = New GMapOverlay("polygons")
        FMAP.Overlays.Add(PolygonOverlay)
        KonturOverlay = New GMapOverlay("kontur")
        FMAP.Overlays.Add(KonturOverlay)

        MarkerOverlay = New GMapOverlay("markers")
        FMAP.Overlays.Add(MarkerOverlay)

        PunkteOverlay = New GMapOverlay("punkte")
        FMAP.Overlays.Add(PunkteOverlay)

        RoutenOverlay = New GMapOverlay("routen")
        FMAP.Overlays.Add(RoutenOverlay)

        SkizzenOverlay = New GMapOverlay("skizzen")
        FMAP.Overlays.Add(SkizzenOverlay)

        RoutenOverlayTOP = New GMapOverlay("routentop")
        FMAP.Overlays.Add(RoutenOverlayTOP)

        POIMarkerOverlay = New GMapOverlay("POIpunkte")
        FMAP.Overlays.Add(POIMarkerOverlay)

        NummernOverlay = New GMapOverlay("nummern")
        FMAP.Overlays.Add(NummernOverlay)

        ' wfHostRTFJahr is the WindowsFormsHost from the XAML; the map only appears once it is
        ' assigned as the host's Child.
        wfHostRTFJahr.Child = FMAP
        ' Must run after FMAP exists, because selecting the saved provider fires SelectionChanged,
        ' which assigns FMAP.MapProvider.
        ProvierListeErstllen()
    End Sub


    ''' <summary>
    ''' Clears the top layer first, so an earlier circle, top route or track trail disappears even
    ''' when Pos is Nothing. It then centres on Pos and draws an 80 m red disc with alpha 150. The
    ''' disc ignores hit testing, so clicks reach the shapes below.
    ''' </summary>
    Public Sub DrawCenterCircle(Pos As PositionZeitSpanne)
        RoutenOverlayTOP.Clear()
        If Pos Is Nothing Then Exit Sub
        FMAP.Position = Pos.MapPoint

        Dim Rectpoints As New List(Of PointLatLng)
        ' pivotRadius turns its first argument into each vertex's latitude and its second into the
        ' longitude, so passing Lat then Lng places the disc on Pos.
        Rectpoints = pivotRadius(Pos.MapPoint.Lat, Pos.MapPoint.Lng, 80)
        Dim PolyInhaltAlpha As Integer = 150

        Dim Polygon As New GMapPolygon(Rectpoints, "")
        Polygon.Fill = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(PolyInhaltAlpha, ColorConvert(Colors.Red)))
        Polygon.IsHitTestVisible = False
        Polygon.Stroke = New System.Drawing.Pen(ColorConvert(Colors.Red), 2)
        RoutenOverlayTOP.Polygons.Add(Polygon)
    End Sub


    ''' <summary>
    ''' Setaktiv draws a strong (alpha 170), non-hit-testable disc into RoutenOverlay and stops
    ''' there. Otherwise a faint (alpha 80), hit-testable disc goes into PunkteOverlay, plus a small
    ''' white pin in POIMarkerOverlay. Both are tagged with PT.Id, so LöscheInfoPunkt and the hover
    ''' lookup in FMAP_OnPolygonEnter can find them.
    ''' </summary>
    Public Sub ZeichneInfoPunkt(PT As DM.GrundDaten.GeoDaten.GeoData, Optional Setaktiv As Boolean = False)
        If PT Is Nothing Then Exit Sub
        Dim Point As DM.Punkt = PT.Punkt
        Dim plp As New GMap.NET.PointLatLng(Point.Y, Point.X)

        Dim Rectpoints As New List(Of PointLatLng)

        ' Punkt.X is passed first and so becomes the vertex latitude, as in the pin below, which
        ' also takes X as latitude. pivotRadius reads PT.Radius as metres.
        Rectpoints = pivotRadius(PT.Punkt.X, PT.Punkt.Y, PT.Radius)

        Dim PolyInhaltAlpha As Integer = If(Setaktiv, 170, 80)

        Dim Polygon As New GMapPolygon(Rectpoints, PT.Name)
        Polygon.Tag = PT.Id
        Polygon.Fill = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(PolyInhaltAlpha, ColorConvert(Colors.SkyBlue)))
        Polygon.IsHitTestVisible = Not Setaktiv
        Polygon.Stroke = New System.Drawing.Pen(ColorConvert(Colors.SkyBlue), 2)

        ' This runs in both cases, so drawing any info point also removes the previously
        ' highlighted disc.
        RoutenOverlay.Polygons.Clear()
        If Setaktiv Then
            RoutenOverlay.Polygons.Add(Polygon)
            Exit Sub
        End If
        PunkteOverlay.Polygons.Add(Polygon)


        Dim _Maker = New GMarkerGoogle(New GMap.NET.PointLatLng(PT.Punkt.X, PT.Punkt.Y), GMarkerGoogleType.white_small)
        _Maker.ToolTip = New GMapToolTip(_Maker)
        _Maker.ToolTip.Marker.ToolTipText = PT.Name
        _Maker.Tag = PT.Id
        POIMarkerOverlay.Markers.Add(_Maker)
    End Sub

    ''' <summary>
    ''' Degrees to radians, e.g. 180 gives π; toDeg is the inverse.
    ''' </summary>
    Private Function toRad(deegres As Double)
        Return deegres * (Math.PI / 180)
    End Function
    Private Function toDeg(radians As Double)
        Return radians * (180 / Math.PI)
    End Function

    ''' <summary>
    ''' Builds a 36-vertex ring at bearings 0°, 10° … 350° with the spherical destination-point
    ''' formula on an Earth radius of 6378.137 km. dist is divided by the radius in metres, so 80
    ''' gives an angular distance of about 1.25e-5 rad. The asin term yields the coordinate of the
    ''' second argument. The atan2 term, divided by 1.6, is the offset added to the first argument.
    ''' </summary>
    Private Function pivotRadius(Dlzka As Double, Sirka As Double, dist As Double) As List(Of PointLatLng)
        Dim rad As Double = 6378.137
        Dim dkm As Double = dist / rad / 1000
        Dim radblatt As Double = toRad(Sirka)
        Dim radlang As Double = toRad(Dlzka)
        Dim dlat As Double
        Dim dlat1 As Double
        Dim gpunkte As IList(Of PointLatLng) = New List(Of PointLatLng)
        ' Zeichne ein Polygon 
        For x = 0 To 359 Step 10
            Dim rx As Double = toRad(x)
            dlat = Math.Asin(Math.Sin(radblatt) * Math.Cos(dkm) + Math.Cos(radblatt) * Math.Sin(dkm) * Math.Cos(rx))
            dlat1 = radlang + Math.Atan2(Math.Sin(rx) * Math.Sin(dkm) * Math.Cos(radblatt), Math.Cos(dkm) - Math.Sin(radblatt) * Math.Sin(dlat)) / 1.6
            gpunkte.Add(New PointLatLng(toDeg(dlat1), toDeg(dlat)))
            dlat = Nothing
            dlat1 = Nothing
        Next
        Return gpunkte
    End Function

    ''' <summary>
    ''' Clears all of RoutenOverlay, including a highlighted disc, and removes the first faint disc
    ''' and the first pin tagged with Id. CType to Guid requires every Tag in these two overlays to
    ''' be a Guid, which ZeichneInfoPunkt ensures.
    ''' </summary>
    Public Sub LöscheInfoPunkt(Id As Guid)
        RoutenOverlay.Clear()
        For Each pol As GMapPolygon In PunkteOverlay.Polygons
            If CType(pol.Tag, Guid) = Id Then
                ' Exit For straight after Remove keeps the loop from moving on over the changed
                ' collection.
                PunkteOverlay.Polygons.Remove(pol)
                Exit For
            End If
        Next
        For Each Mrk As GMapMarker In POIMarkerOverlay.Markers
            If CType(Mrk.Tag, Guid) = Id Then
                POIMarkerOverlay.Markers.Remove(Mrk)
                Exit For
            End If
        Next
    End Sub


    ''' <summary>
    ''' Only shows or collapses the checkbox; its checked state and the layers stay as they are.
    ''' </summary>
    Public Sub ZeigeSchlagWahl(value As Boolean)
        If value Then chkWählen.Visibility = System.Windows.Visibility.Visible Else chkWählen.Visibility = System.Windows.Visibility.Collapsed
    End Sub

    Public Sub ZeigeMarkerWahl(value As Boolean)
        chkPunkte.Visibility = If(value, System.Windows.Visibility.Visible, System.Windows.Visibility.Collapsed)
    End Sub


#Region "Schläge"
    ''' <summary>
    ''' Redraws the base layers for one field. The field is drawn without a number pin and without
    ''' hit testing, with OhneID skipping one Satz. Pins for consultation booking details are added
    ''' if requested, and the map is centred on the field bounds.
    ''' </summary>
    Public Sub OnAktuellerSchlag(value As DM.GrundDaten.Schlaege.Schlag, MarkerZeigen As Boolean, Optional OhneID As Guid? = Nothing)
        OnBasisClear()

        ' These starting values lie outside ±180, so the first vertex sets all four bounds. If
        ' value has no geometry they stay, the midpoint is (200 + -200) / 2 = 0, and
        ' CenterMapLocal leaves the map where it is.
        minX = 200
        maxX = -200
        minY = 200
        maxY = -200

        If value IsNot Nothing AndAlso value.GeoDaten IsNot Nothing Then
            AddSchlag(value, False, False, OhneID)
        End If

        Try
            If MarkerZeigen AndAlso value IsNot Nothing Then
                For Each bz As DM.Buchen.BuchungsZuordnung In value.BuchungsZuordnungen.Values
                    ' Only non-deleted bookings of area Beratung get pins, and only for their
                    ' non-deleted details that have a position.
                    If bz.Sammelbuchung.Bereich = DM.Buchen.BuchungsBereich.Beratung AndAlso bz.geloescht = False Then

                        For Each bbz As DM.Buchen.BeratungsDetails.BeratungsDetail In bz.Sammelbuchung.Details
                            If bbz.HatPosition AndAlso bbz.geloescht = False Then
                                Dim n As GMarkerGoogle
                                ' A detail without a note gets a plain red pin with tooltips
                                ' switched off. A detail with a note gets a red dot whose navy
                                ' tooltip shows the note on hover.
                                If String.IsNullOrWhiteSpace(bbz.Anmerkung) Then
                                    n = New GMarkerGoogle(New GMap.NET.PointLatLng(bbz.Lat, bbz.Lng), GMarkerGoogleType.red)
                                    n.ToolTipMode = GMap.NET.WindowsForms.MarkerTooltipMode.Never
                                Else
                                    n = New GMarkerGoogle(New GMap.NET.PointLatLng(bbz.Lat, bbz.Lng), GMarkerGoogleType.red_dot)
                                    n.ToolTipText = bbz.Anmerkung
                                    n.ToolTip.Fill = System.Drawing.Brushes.Navy
                                    n.ToolTip.Foreground = System.Drawing.Brushes.White
                                    n.ToolTip.Stroke = System.Drawing.Pens.Red
                                    n.ToolTip.TextPadding = New System.Drawing.Size(20, 10)
                                    n.ToolTipMode = MarkerTooltipMode.OnMouseOver
                                End If
                                MarkerOverlay.Markers.Add(n)
                            End If
                        Next

                    End If
                Next
            End If

        Catch ex As Exception
            ' An error while adding pins is reported and centring still runs; pins added before
            ' the error remain.
            DM.Print.FehlerWindow(ex, "MapViewer -> ucMapForm -> OnAktuellerSchlag", 448, False, Nothing)
        End Try

        CenterMapLocal(False)
    End Sub

    ''' <summary>
    ''' Clears field polygons, Satz pins and field/detail markers. Routes, sketches, numbers and
    ''' info points remain.
    ''' </summary>
    Public Sub OnBasisClear()
        PolygonOverlay.Clear()
        MarkerOverlay.Clear()
    End Sub

#End Region


#Region "Skizze"

    ''' <summary>
    ''' Replaces the sketch layer with a red 4 px line; a WPF Point's X is the longitude and its Y
    ''' the latitude. With more than two points, a thin MistyRose segment joins the last point to
    ''' the first to show the closing edge.
    ''' </summary>
    Public Sub DrawSkizze(Points As System.Windows.Media.PointCollection)

        ' Clearing the whole overlay also removes detail geometry that DrawDetailInfo drew there
        ' in view mode.
        OnSkizzenClear()

        Dim gpunkte As New List(Of PointLatLng)
        For Each sp As System.Windows.Point In Points
            gpunkte.Add(New PointLatLng(sp.Y, sp.X))
        Next

        Dim r = New GMapRoute(gpunkte, "")
        r.Stroke = New System.Drawing.Pen(System.Drawing.Color.Red, 4)
        SkizzenOverlay.Routes.Add(r)

        If Points.Count > 2 Then
            Dim eps As New List(Of PointLatLng)
            eps.Add(New PointLatLng(Points(0).Y, Points(0).X))
            eps.Add(New PointLatLng(Points(Points.Count - 1).Y, Points(Points.Count - 1).X))
            Dim r1 = New GMapRoute(eps, "")
            r1.Stroke = New System.Drawing.Pen(System.Drawing.Color.MistyRose, 2)
            SkizzenOverlay.Routes.Add(r1)
        End If


    End Sub

    Public Sub OnSkizzenClear()
        SkizzenOverlay.Clear()
    End Sub

#End Region

#Region "Punkte, Routen und Tracks"
    ''' <summary>
    ''' Shortcut for a red route with a closing segment.
    ''' </summary>
    Public Sub DrawRoute(Points As List(Of DM.Punkt))
        DrawRoute(Points, System.Drawing.Color.Red)
    End Sub

    ''' <summary>
    ''' ClearRouten(False) empties RoutenOverlay, including highlight discs and AddRemoveSchlag
    ''' polygons, but keeps the number markers.
    ''' </summary>
    Public Sub DrawRoute(Points As List(Of DM.Punkt), Farbe As System.Drawing.Color, Optional AutoClose As Boolean = True)
        ClearRouten(False)
        Dim gpunkte As New List(Of PointLatLng)
        For Each sp As DM.Punkt In Points
            gpunkte.Add(New PointLatLng(sp.Y, sp.X))
        Next


        Dim r = New GMapRoute(gpunkte, "")
        r.Stroke = New System.Drawing.Pen(Farbe, 4)
        RoutenOverlay.Routes.Add(r)

        ' The closing segment from the last point back to the first needs at least three points
        ' and AutoClose.
        If Points.Count > 2 Then
            Dim eps As New List(Of PointLatLng)
            eps.Add(New PointLatLng(Points(0).Y, Points(0).X))
            eps.Add(New PointLatLng(Points(Points.Count - 1).Y, Points(Points.Count - 1).X))
            If AutoClose Then
                Dim r1 = New GMapRoute(eps, "")
                r1.Stroke = New System.Drawing.Pen(System.Drawing.Color.MistyRose, 2)
                RoutenOverlay.Routes.Add(r1)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Replaces everything on the top layer with one yellow 6 px line, removing any centre circle
    ''' or track trail drawn there.
    ''' </summary>
    Public Sub DrawRouteTOP(Points As System.Windows.Media.PointCollection)
        RoutenOverlayTOP.Clear()
        Dim gpunkte As New List(Of PointLatLng)
        For Each sp As System.Windows.Point In Points
            gpunkte.Add(New PointLatLng(sp.Y, sp.X))
        Next
        Dim r = New GMapRoute(gpunkte, "")
        r.Stroke = New System.Drawing.Pen(System.Drawing.Color.Yellow, 6)
        RoutenOverlayTOP.Routes.Add(r)
    End Sub

    ''' <summary>
    ''' On the control's UI thread the route is drawn at once. From another thread,
    ''' DrawRouteZeichnen is queued with BeginInvoke and this method returns before anything is
    ''' drawn.
    ''' </summary>
    Public Sub DrawRouteDispatcher(Points As List(Of DM.Punkt), Optional Nummer As Integer = 0, Optional Farbe As System.Windows.Media.Color = Nothing, Optional ByVal CenterRoute As Boolean = False, Optional KurzeRouteMarkieren As Boolean = False)
        If Me.Dispatcher.CheckAccess = True Then
            DrawRouteZeichnen(Points, Nummer, Farbe, CenterRoute, KurzeRouteMarkieren)
        Else
            Me.Dispatcher.BeginInvoke(New Action(Of List(Of DM.Punkt), Integer, System.Windows.Media.Color, Boolean, Boolean)(AddressOf DrawRouteZeichnen), New Object() {Points, Nummer, Farbe, CenterRoute, KurzeRouteMarkieren})
        End If

    End Sub

    ''' <summary>
    ''' Draws a trail through the terminal's up to ten newest tracking points, newest first, on the
    ''' top layer. An end pin with the terminal name goes into RoutenOverlay at the second-newest
    ''' point, which is also returned. With fewer than two points nothing is drawn and Nothing is
    ''' returned.
    ''' </summary>
    Public Function DrawAktuellePositon(DV As DM.GrundDaten.Terminals.Terminal, Spur As DM.Buchen.TrackingSequenzen.TrackingSequenz) As DM.Punkt
        ' Sorting by Zeitpunkt descending and then taking 10 picks the ten latest points, newest
        ' first.
        Dim TList As List(Of DM.Buchen.TrackingPunkt) = (From P As DM.Buchen.TrackingPunkt In Spur.PunktListe Order By P.Zeitpunkt Descending).Take(10).ToList

        Dim LastPos As New PointLatLng
        Dim _lastpoint As DM.Punkt
        Dim _color As System.Drawing.Color = ColorConvert(DV.Farbe)
        Dim i As Integer = 10

        For Each Pos As DM.Buchen.TrackingPunkt In TList
            Dim Pt As New PointLatLng(Pos.YPos, Pos.Xpos)

            ' A default PointLatLng is empty, so the newest point only seeds LastPos. The top
            ' layer is not cleared here, so trails from repeated calls add up until
            ' DrawCenterCircle or DrawRouteTOP clears it.
            If LastPos.IsEmpty = False Then
                If i = 10 Then
                    _lastpoint = New Punkt(Pos.Xpos, Pos.YPos)
                    Dim _Maker = New GMarkerGoogle(Pt, Markers.CreatEndePin(DV.Farbe))
                    _Maker.ToolTip = New GMapToolTip(_Maker)
                    _Maker.ToolTip.Marker.ToolTipText = DV.Name
                    RoutenOverlay.Markers.Add(_Maker)
                End If

                Dim Route As New List(Of PointLatLng)
                Route.Add(LastPos)
                Route.Add(Pt)

                Dim R As New GMapRoute(Route, "")
                ' The width shrinks by one per segment: 10 for newest to second, 9 for second to
                ' third, so ten points give widths 10 down to 2.
                R.Stroke = New System.Drawing.Pen(_color, i)
                RoutenOverlayTOP.Routes.Add(R)
                i -= 1
            End If

            LastPos = Pt
        Next
        Return _lastpoint
    End Function


    ''' <summary>
    ''' GuidanceReferenceA is green, PointFieldEntryPoint yellow, anything else red; empty text
    ''' falls back to the type name.
    ''' </summary>
    Public Sub DrawPin(p As Datenmodel.Punkt, PunktTyp As DM.GrundDaten.GeoDaten.GeoDetailTyp, Text As String)
        ' The pin goes into NummernOverlay, so NummernClear, ClearRouten with its default argument
        ' and toggling chkWählen remove it.
        Dim gt As GMarkerGoogleType
        If PunktTyp = DM.GrundDaten.GeoDaten.GeoDetailTyp.GuidanceReferenceA Then
            gt = GMarkerGoogleType.green
        ElseIf PunktTyp = DM.GrundDaten.GeoDaten.GeoDetailTyp.PointFieldEntryPoint Then
            gt = GMarkerGoogleType.yellow
        Else
            gt = GMarkerGoogleType.red
        End If

        Dim _Maker As New GMarkerGoogle(New GMap.NET.PointLatLng(p.Y, p.X), gt)
        If String.IsNullOrWhiteSpace(Text) Then Text = PunktTyp.ToString
        _Maker.ToolTipText = Text
        _Maker.ToolTip.Fill = System.Drawing.Brushes.Navy
        _Maker.ToolTip.Foreground = System.Drawing.Brushes.White
        _Maker.ToolTip.Stroke = System.Drawing.Pens.Red
        _Maker.ToolTip.TextPadding = New System.Drawing.Size(20, 10)
        _Maker.ToolTipMode = MarkerTooltipMode.OnMouseOver
        NummernOverlay.Markers.Add(_Maker)
    End Sub

    ''' <summary>
    ''' Adds the same CreatePoint image at every point in NummernOverlay, tagged with its 0-based
    ''' index in Points. The offset is minus half the image size, which centres the image on the
    ''' point. For a 15 px wide image, -7.5 converts to Integer by rounding to even, giving -8.
    ''' </summary>
    Public Sub DrawAnfasser(Points As List(Of DM.Punkt), Optional Farbe As System.Windows.Media.Color? = Nothing)
        Dim Plakete As System.Drawing.Image = Markers.CreatePoint
        Dim i As Integer
        For Each sp As DM.Punkt In Points
            Dim _Maker = New GMarkerGoogle(New GMap.NET.PointLatLng(sp.Y, sp.X), Plakete)
            _Maker.Offset = New System.Drawing.Point(Plakete.Width / 2 * -1, Plakete.Height / 2 * -1)
            _Maker.Tag = i
            NummernOverlay.Markers.Add(_Maker)
            i += 1
        Next
    End Sub

    ''' <summary>
    ''' Private overload that passes an explicit layer; AddSchlag uses it to put field details into
    ''' MarkerOverlay.
    ''' </summary>
    Private Sub DrawDetailInfo(GData As DM.GrundDaten.GeoDaten.GeoData, InEdit As Boolean, Layer As GMapOverlay)
        DrawDetailInfos(GData, InEdit, Layer)
    End Sub

    ''' <summary>
    ''' Public entry point: the layer follows from InEdit alone.
    ''' </summary>
    Public Sub DrawDetailInfo(GData As DM.GrundDaten.GeoDaten.GeoData, InEdit As Boolean)
        DrawDetailInfos(GData, InEdit)
    End Sub

    ''' <summary>
    ''' Draws one detail geometry by its LinienTyp. Reference and entry points become single
    ''' coloured pins, FlagArea and ObstacleArea become filled areas with an outline, and every
    ''' other type becomes a coloured polyline. Pins and polylines are tagged with GData.Id for
    ''' RemoveItem; areas are not tagged.
    ''' </summary>
    Private Sub DrawDetailInfos(GData As DM.GrundDaten.GeoDaten.GeoData, InEdit As Boolean, Optional ByVal Layer As GMapOverlay = Nothing)

        Dim SkizzenOverL As GMapOverlay
        ' An explicit layer wins. Otherwise edit mode draws into the numbers layer on top of
        ' everything, and view mode into the sketch layer.
        If Layer Is Nothing Then
            SkizzenOverL = If(InEdit, NummernOverlay, SkizzenOverlay)
        Else
            SkizzenOverL = Layer
        End If

        ' True for PointFieldEntryPoint, GuidanceReferenceA and GuidanceReferenceCenter: these are
        ' single pins, dot variants while editing.
        If Not (GData.LinienTyp <> DM.GrundDaten.GeoDaten.GeoDetailTyp.PointFieldEntryPoint AndAlso GData.LinienTyp <> DM.GrundDaten.GeoDaten.GeoDetailTyp.GuidanceReferenceA) OrElse GData.LinienTyp = DM.GrundDaten.GeoDaten.GeoDetailTyp.GuidanceReferenceCenter Then
            Dim Point As DM.Punkt = GData.Punkt
            Dim _Maker As GMarkerGoogle
            Dim _Type As GMarkerGoogleType
            If GData.LinienTyp = DM.GrundDaten.GeoDaten.GeoDetailTyp.GuidanceReferenceA Then
                ' Dot variants are used while editing and plain pins in view mode;
                ' GuidanceReferenceCenter falls to the red pair.
                _Type = If(InEdit, GMarkerGoogleType.green_dot, GMarkerGoogleType.green)
            ElseIf GData.LinienTyp = DM.GrundDaten.GeoDaten.GeoDetailTyp.PointFieldEntryPoint Then
                _Type = If(InEdit, GMarkerGoogleType.yellow_dot, GMarkerGoogleType.yellow)
            Else
                _Type = If(InEdit, GMarkerGoogleType.red_dot, GMarkerGoogleType.red)
            End If

            _Maker = New GMarkerGoogle(New GMap.NET.PointLatLng(Point.Y, Point.X), _Type)
            Dim _Text As String
            ' The tooltip shows the name, or the type name when the name is blank.
            If String.IsNullOrWhiteSpace(GData.Name) Then _Text = GData.LinienTyp.ToString Else _Text = GData.Name
            _Maker.ToolTipText = _Text
            _Maker.ToolTip.Fill = System.Drawing.Brushes.Navy
            _Maker.ToolTip.Foreground = System.Drawing.Brushes.White
            _Maker.ToolTip.Stroke = System.Drawing.Pens.Red
            _Maker.ToolTip.TextPadding = New System.Drawing.Size(20, 10)
            _Maker.ToolTipMode = MarkerTooltipMode.OnMouseOver
            _Maker.Tag = GData.Id
            SkizzenOverL.Markers.Add(_Maker)
        ElseIf GData.LinienTyp = DM.GrundDaten.GeoDaten.GeoDetailTyp.FlagArea OrElse GData.LinienTyp = DM.GrundDaten.GeoDaten.GeoDetailTyp.ObstacleArea Then
            Dim _Color As System.Drawing.Color
            If GData.LinienTyp = DM.GrundDaten.GeoDaten.GeoDetailTyp.ObstacleArea Then
                _Color = System.Drawing.Color.Red
            Else
                _Color = System.Drawing.Color.Yellow
            End If
            Dim gpunkte As New List(Of PointLatLng)
            For Each sp As DM.Punkt In GData.PolyLine
                gpunkte.Add(New PointLatLng(sp.Y, sp.X))
            Next
            Dim r = New GMapRoute(gpunkte, "")
            r.Stroke = New System.Drawing.Pen(_Color, 4)
            Dim Polygon As New GMapPolygon(gpunkte, GData.Name)
            Polygon.Fill = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(128, _Color))
            Polygon.Stroke = New System.Drawing.Pen(System.Drawing.Color.Transparent)
            SkizzenOverL.Polygons.Add(Polygon)
            SkizzenOverL.Routes.Add(r)
            ' The closing segment needs at least three vertices. While editing it uses a paler
            ' colour (MistyRose or LightGoldenrodYellow); otherwise it uses the area colour.
            If GData.PolyLine.Count > 2 Then
                Dim eps As New List(Of PointLatLng)
                Dim _farbe As System.Drawing.Color
                If InEdit = True Then
                    _farbe = If(GData.LinienTyp = DM.GrundDaten.GeoDaten.GeoDetailTyp.ObstacleArea, System.Drawing.Color.MistyRose, System.Drawing.Color.LightGoldenrodYellow)
                Else
                    _farbe = _Color
                End If
                eps.Add(New PointLatLng(GData.PolyLine(0).Y, GData.PolyLine(0).X))
                eps.Add(New PointLatLng(GData.PolyLine(GData.PolyLine.Count - 1).Y, GData.PolyLine(GData.PolyLine.Count - 1).X))
                Dim r1 = New GMapRoute(eps, "")
                r1.Stroke = New System.Drawing.Pen(_farbe, 2)
                SkizzenOverL.Routes.Add(r1)
            End If
        Else
            Dim eps As New List(Of PointLatLng)
            For Each sp As DM.Punkt In GData.PolyLine
                eps.Add(New PointLatLng(sp.Y, sp.X))
            Next
            Dim _Farbe As Windows.Media.Color
            ' PolygonExterior is orange, PolygonInterior blue, Fence yellow and every other type
            ' red; lines are 6 px while editing and 3 px otherwise.
            Select Case GData.LinienTyp
                Case DM.GrundDaten.GeoDaten.GeoDetailTyp.PolygonExterior
                    _Farbe = Colors.Orange
                Case DM.GrundDaten.GeoDaten.GeoDetailTyp.PolygonInterior
                    _Farbe = Colors.Blue
                Case DM.GrundDaten.GeoDaten.GeoDetailTyp.Fence
                    _Farbe = Colors.Yellow
                Case Else
                    _Farbe = Colors.Red
            End Select
            Dim _Route As New GMapRoute(eps, "")
            _Route.Tag = GData.Id
            _Route.Stroke = New System.Drawing.Pen(ColorConvert(_Farbe), If(InEdit, 6, 3))
            SkizzenOverL.Routes.Add(_Route)
        End If
    End Sub

    ''' <summary>
    ''' Searches only SkizzenOverlay, so items drawn in edit mode or into another layer are not
    ''' found. A matching route ends the method at once; markers are checked only when no route
    ''' matched. Tags are compared as Guid?, and an untagged shape yields Nothing, which If treats
    ''' as no match.
    ''' </summary>
    Public Sub RemoveItem(GData As DM.GrundDaten.GeoDaten.GeoData)

        For Each R As GMapRoute In SkizzenOverlay.Routes
            If CType(R.Tag, Guid?) = GData.Id Then
                SkizzenOverlay.Routes.Remove(R)
                Exit Sub
            End If
        Next

        For Each M As GMapMarker In SkizzenOverlay.Markers
            If CType(M.Tag, Guid?) = GData.Id Then
                SkizzenOverlay.Markers.Remove(M)
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Draws a 4 px route in red or Farbe and, when Nummer &gt; 0, a number plaque on every other
    ''' point of Points. With TimePosMap the line follows the map's positions in key order instead.
    ''' The keys are read as Unix-epoch seconds to time the samples and find stops.
    ''' </summary>
    Public Sub DrawRoute(Points As List(Of DM.Punkt), Optional Nummer As Integer = 0, Optional Farbe As System.Windows.Media.Color = Nothing, Optional ByVal CenterRoute As Boolean = False, Optional TimePosMap As DM.Dictionary(Of Integer, DM.Punkt) = Nothing, Optional ZeichneAlleMarker As Boolean = False)

        Dim Plakete As System.Drawing.Image = Markers.CreatePlakete(Nummer)
        Dim gpunkte As New List(Of PointLatLng)

        ' LastInt is the previous key and delta the gap to it. ShowView counts consecutive samples
        ' equal to the previous position. LastView is the key at which the current position was
        ' first seen.
        Dim i, LastInt, delta, seconds, LastView, counter, ShowView As Integer
        Dim Punkt As DM.Punkt

        Dim LangZeitPositionen As New List(Of PositionZeitSpanne)

        If TimePosMap Is Nothing Then

            For Each sp As DM.Punkt In Points
                gpunkte.Add(New PointLatLng(sp.Y, sp.X))
                ' i runs 1, 2, then back to 0, so plaques land on the 1st, 3rd, 5th … point; five
                ' points get three plaques.
                If Nummer > 0 Then
                    i += 1
                    If i = 1 Then
                        Dim _Maker = New GMarkerGoogle(New GMap.NET.PointLatLng(sp.Y, sp.X), Plakete)
                        NummernOverlay.Markers.Add(_Maker)
                    ElseIf i = 2 Then
                        i = 0
                    End If
                End If
            Next

        Else
            For Each pair As KeyValuePair(Of Integer, DM.Punkt) In TimePosMap
                Dim _UUId As Guid? = Nothing
                counter += 1
                ' The first pair has no predecessor, so delta keeps 0 until LastInt is set.
                If LastInt > 0 Then delta = pair.Key - LastInt
                gpunkte.Add(New PointLatLng(pair.Value.Y, pair.Value.X))

                Dim ShowMarker As Boolean = False

                ' Equal consecutive positions are only counted; a stop is evaluated when the
                ' position changes.
                If Punkt = pair.Value Then
                    ShowView += 1
                Else
                    ' Fewer than two repeats means an ordinary sample. A gap of more than 12
                    ' seconds makes it a yellow dot, otherwise a small blue one; both appear only
                    ' with ZeichneAlleMarker.
                    If ShowView < 2 Then
                        Dim _Type As GMarkerGoogleType
                        If delta > 12 Then
                            _Type = GMarkerGoogleType.yellow_dot
                        Else
                            _Type = GMarkerGoogleType.blue_small
                        End If

                        Dim _Maker As GMarkerGoogle = New GMarkerGoogle(New GMap.NET.PointLatLng(pair.Value.Y, pair.Value.X), _Type)
                        _Maker.ToolTip = New GMapToolTip(_Maker)

                        _Maker.ToolTip.Marker.ToolTipText = New Date(1970, 1, 1, 0, 0, 0, 0).AddSeconds(pair.Key).ToLocalTime
                        If ZeichneAlleMarker = True Then NummernOverlay.Markers.Add(_Maker)
                    Else
                        ' Two or more repeats mean the track stood still. Up to five repeats give
                        ' a blue dot with the time. More than five also compute the stay as a red
                        ' dot, and more than 35 use a big stop marker that is shown even without
                        ' ZeichneAlleMarker.
                        Dim _Type As GMarkerGoogleType = GMarkerGoogleType.red_big_stop
                        Dim Ankunft As Object
                        If ShowView > 5 Then
                            ' seconds runs from the key where the stopped position was first seen
                            ' to the first key after it. For example, 4000 gives hours 1,
                            ' remainder 400, minutes 6 and seconds 40, shown as 1:06:40.
                            seconds = pair.Key - LastView
                            Dim remainder As Integer = seconds Mod 3600
                            Dim hours As Integer = seconds \ 3600
                            Dim minutes As Integer = remainder \ 60
                            Dim secon As Integer = remainder Mod 60

                            If ShowView > 35 Then
                                _Type = GMarkerGoogleType.red_big_stop
                                ShowMarker = True
                            Else
                                _Type = GMarkerGoogleType.red_dot
                            End If
                            Ankunft = New Date(1970, 1, 1, 0, 0, 0, 0).AddSeconds(LastView) & vbNewLine & " bis " & New Date(1970, 1, 1, 0, 0, 0, 0).AddSeconds(pair.Key) & vbNewLine & String.Format("{0}:{1:00}:{2:00}", hours, minutes, secon)

                            ' Stays over 900 seconds are collected once per distinct point. The
                            ' new Id is also put on the marker's Tag, so the marker can be matched
                            ' to its list entry.
                            If seconds > 900 Then
                                Dim Position As PositionZeitSpanne = LangZeitPositionen.FirstOrDefault(Function(p As PositionZeitSpanne) p.Point = New DM.Punkt(pair.Value.X, pair.Value.Y))
                                If Position Is Nothing Then
                                    Dim spanne As New PositionZeitSpanne
                                    With spanne
                                        .Von = New Date(1970, 1, 1, 0, 0, 0, 0).AddSeconds(LastView).ToLocalTime
                                        .Bis = New Date(1970, 1, 1, 0, 0, 0, 0).AddSeconds(pair.Key).ToLocalTime
                                        .Dauer = String.Format("{0}:{1:00}:{2:00}", hours, minutes, secon)
                                        .MapPoint = New PointLatLng(pair.Value.Y, pair.Value.X)
                                        .Point = New DM.Punkt(pair.Value.X, pair.Value.Y)
                                        .Id = Guid.NewGuid
                                    End With
                                    _UUId = spanne.Id
                                    LangZeitPositionen.Add(spanne)
                                End If
                            End If

                        Else
                            _Type = GMarkerGoogleType.blue_dot
                            Ankunft = New Date(1970, 1, 1, 0, 0, 0, 0).AddSeconds(pair.Key).ToLocalTime
                        End If
                        ' The marker sits at the current pair, i.e. the first position after the
                        ' stop.
                        Dim _Maker As GMarkerGoogle = New GMarkerGoogle(New GMap.NET.PointLatLng(pair.Value.Y, pair.Value.X), _Type)
                        _Maker.ToolTip = New GMapToolTip(_Maker)
                        _Maker.ToolTip.Marker.ToolTipText = Ankunft
                        If _UUId IsNot Nothing Then _Maker.Tag = _UUId

                        If ShowMarker = True OrElse ZeichneAlleMarker = True Then NummernOverlay.Markers.Add(_Maker)

                        ' ShowView is reset only here, once a stop has been handled.
                        ShowView = 0
                    End If
                    LastView = pair.Key
                End If
                ' Punkt and LastInt carry this sample into the next comparison.
                Punkt = pair.Value
                LastInt = pair.Key
            Next
        End If

        ' Raised before the line is added, also without a track map, in which case the list is
        ' empty.
        RaiseEvent LangZeitPunkte(LangZeitPositionen)
        Dim r = New GMapRoute(gpunkte, "")
        ' Farbe = Nothing compares with the default Color (all channels 0), so an unset colour and
        ' transparent black both give red.
        If Farbe = Nothing Then
            r.Stroke = New System.Drawing.Pen(System.Drawing.Color.Red, 4)
        Else
            r.Stroke = New System.Drawing.Pen(ColorConvert(Farbe), 4)
        End If

        RoutenOverlay.Routes.Add(r)

        ' Centring uses Points(0) even when the line was built from TimePosMap.
        If CenterRoute AndAlso Points.Count > 0 Then
            MapCenterAt(Points(0).Y, Points(0).X)
        End If


    End Sub


    ''' <summary>
    ''' Does the same plaque and line drawing as the list form of DrawRoute, without track analysis
    ''' and without clearing anything. With KurzeRouteMarkieren, a route of fewer than three points
    ''' also gets a CreatUnkownPin marker on each point.
    ''' </summary>
    Public Sub DrawRouteZeichnen(Points As List(Of DM.Punkt), Optional Nummer As Integer = 0, Optional Farbe As System.Windows.Media.Color = Nothing, Optional ByVal CenterRoute As Boolean = False, Optional KurzeRouteMarkieren As Boolean = False)

        Dim Plakete As System.Drawing.Image = Markers.CreatePlakete(Nummer)
        Dim gpunkte As New List(Of PointLatLng)

        Dim i As Integer

        For Each sp As DM.Punkt In Points
            gpunkte.Add(New PointLatLng(sp.Y, sp.X))
            If Nummer > 0 Then
                i += 1
                If i = 1 Then
                    Dim _Maker = New GMarkerGoogle(New GMap.NET.PointLatLng(sp.Y, sp.X), Plakete)
                    NummernOverlay.Markers.Add(_Maker)
                ElseIf i = 2 Then
                    i = 0
                End If
            End If
        Next

        Dim r = New GMapRoute(gpunkte, "")
        If Farbe = Nothing Then
            r.Stroke = New System.Drawing.Pen(System.Drawing.Color.Red, 4)
        Else
            r.Stroke = New System.Drawing.Pen(ColorConvert(Farbe), 4)
        End If

        RoutenOverlay.Routes.Add(r)

        If Points.Count < 3 AndAlso KurzeRouteMarkieren Then
            For Each sp As DM.Punkt In Points
                Dim _Maker = New GMarkerGoogle(New GMap.NET.PointLatLng(sp.Y, sp.X), Markers.CreatUnkownPin)
                RoutenOverlay.Markers.Add(_Maker)
            Next
        End If

        If CenterRoute AndAlso Points.Count > 0 Then
            MapCenterAt(Points(0).Y, Points(0).X)
        End If

    End Sub

    ''' <summary>
    ''' RoutenOverlay holds routes, trail pins, highlighted info discs and AddRemoveSchlag polygons,
    ''' and all of them go. From NummernOverlay only markers are removed, so edit-mode routes and
    ''' areas there stay.
    ''' </summary>
    Public Sub ClearRouten(Optional ByVal ClearNummern As Boolean = True)
        RoutenOverlay.Clear()
        If ClearNummern Then NummernOverlay.Markers.Clear()
    End Sub

    ''' <summary>
    ''' Adds an outline polygon to KonturOverlay, filled at alpha 120 if gefuellt, and tags it with
    ''' GData.Id for RemoveSkizze. The bounds are reset to this outline alone, so Zentriernen
    ''' centres on it regardless of earlier shapes.
    ''' </summary>
    Public Sub AddSkizze(GData As DM.GrundDaten.GeoDaten.GeoData, Farbe As Windows.Media.Color, Optional gefuellt As Boolean = False, Optional Zentriernen As Boolean = True)

        If GData Is Nothing Then Exit Sub

        minX = 200
        maxX = -200
        minY = 200
        maxY = -200

        Dim gpunkte As New List(Of PointLatLng)
        Dim ist_aussen As Boolean = True
        For Each sp As DM.Punkt In GData.Polygon
            If sp.Y < minX Then minX = sp.Y
            If sp.Y > maxX Then maxX = sp.Y
            If sp.X < minY Then minY = sp.X
            If sp.X > maxY Then maxY = sp.X
            gpunkte.Add(New PointLatLng(sp.Y, sp.X))
        Next

        Dim Polygon As New GMapPolygon(gpunkte, GData.Name)
        Polygon.Tag = GData.Id
        Polygon.Fill = If(gefuellt, New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(120, ColorConvert(Farbe))), System.Drawing.Brushes.Transparent)
        Polygon.Stroke = New System.Drawing.Pen(ColorConvert(Farbe), 4)

        KonturOverlay.Polygons.Add(Polygon)
        If Zentriernen Then CenterMapLocal(False)
    End Sub

    ''' <summary>
    ''' Puts a pin built from Name into NummernOverlay. With UpPfeil the vertical offset is set to
    ''' 0, so the image's top edge sits on the point and the image hangs below it.
    ''' </summary>
    Public Sub AddMarker(P As Datenmodel.Punkt, Name As String, Optional ByVal UpPfeil As Boolean = False)
        Dim M As New GMarkerGoogle(New GMap.NET.PointLatLng(P.Y, P.X), Markers.CreatPin(Name, UpPfeil))
        If UpPfeil Then
            Dim pnt = M.Offset
            pnt.Y = 0
            M.Offset = pnt
        End If
        NummernOverlay.Markers.Add(M)
    End Sub

    ''' <summary>
    ''' Removes only the first outline tagged with GData.Id.
    ''' </summary>
    Public Sub RemoveSkizze(GData As DM.GrundDaten.GeoDaten.GeoData)
        For Each Pol As GMapPolygon In KonturOverlay.Polygons
            If CType(Pol.Tag, Guid?) = GData.Id Then
                KonturOverlay.Polygons.Remove(Pol)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' The Satz currently highlighted by OnAktuellerSatz; the next call sets it back to normal
    ''' intensity.
    ''' </summary>
    Dim LetzterSatz As DM.GrundDaten.Saetze.Satz

    ''' <summary>
    ''' The previous Satz is removed and redrawn at alpha 120. The new one is removed if present and
    ''' redrawn at alpha 250, so it replaces its normal copy and lies above the other Satz polygons.
    ''' Neither redraw is hit-testable. Passing Nothing only demotes the previous Satz. SatzCount
    ''' restarts, so unnamed pins drawn here count from "S 1".
    ''' </summary>
    Public Sub OnAktuellerSatz(value As DM.GrundDaten.Saetze.Satz)
        SatzCount = 0

        If LetzterSatz IsNot Nothing Then
            For Each Pol As GMapPolygon In PolygonOverlay.Polygons
                If CType(Pol.Tag, Guid?) = LetzterSatz.Id Then
                    PolygonOverlay.Polygons.Remove(Pol)
                    Exit For
                End If
            Next
            AddSatzSkizze(LetzterSatz, False, 120)
        End If
        LetzterSatz = value

        If value IsNot Nothing AndAlso value.GeoDaten IsNot Nothing Then
            For Each Pol As GMapPolygon In PolygonOverlay.Polygons
                If CType(Pol.Tag, Guid?) = value.Id Then
                    PolygonOverlay.Polygons.Remove(Pol)
                    Exit For
                End If
            Next

            AddSatzSkizze(value, False, 250)
        End If
    End Sub


    ''' <summary>
    ''' Draws every displayable, active field of the harvest year that belongs to the current farm,
    ''' compared by reference, with number pins and hit testing. The year is stored for later
    ''' multi-farm redraws, and centring prefers the farm position.
    ''' </summary>
    Public Sub AddAlleSchläge(ByVal Jahr As Integer)
        _Jahr = Jahr


        OnBasisClear()

        Dim SL = From S As DM.GrundDaten.Schlaege.Schlag In DModell.Grunddaten.Schlaege.SchlagListe.Values Where S.Erntejahr = Jahr AndAlso S.Anzeigen AndAlso S.Betrieb Is DModell.AktuellerBetrieb AndAlso S.Aktiv = True

        minX = 200
        maxX = -200
        minY = 200
        maxY = -200

        For Each S As DM.GrundDaten.Schlaege.Schlag In SL
            If S.GeoDaten IsNot Nothing Then
                AddSchlag(S, True, True)
            End If
        Next

        CenterMapLocal(True)
    End Sub

    ''' <summary>
    ''' Like AddAlleSchläge(Jahr) but for all farms. It uses the stored _Jahr, so it depends on an
    ''' earlier AddAlleSchläge(Jahr) call; before one, the year is 0.
    ''' </summary>
    Private Sub AddAlleSchlägeMultiBetrieb()
        OnBasisClear()

        Dim SL = From s As DM.GrundDaten.Schlaege.Schlag In DModell.Grunddaten.Schlaege.SchlagListe.Values Where s.Erntejahr = _Jahr AndAlso s.Anzeigen AndAlso s.Aktiv = True

        minX = 200
        maxX = -200
        minY = 200
        maxY = -200

        For Each S As DM.GrundDaten.Schlaege.Schlag In SL
            If S.GeoDaten IsNot Nothing Then
                AddSchlag(S, True, True)
            End If
        Next

        CenterMapLocal(True)

    End Sub

    ''' <summary>
    ''' NurEinSchlag is set here, so a single field is always centred on its own bounds. Zentriert
    ''' decides whether several fields centre on a farm position (True) or on their bounds (False).
    ''' With ClearSchläge False the fields are added to those already drawn, but the bounds cover
    ''' only this list.
    ''' </summary>
    Public Sub AddAlleSchläge(Liste As List(Of DM.GrundDaten.Schlaege.Schlag), Optional Zentriert As Boolean = True, Optional ClearSchläge As Boolean = True)

        If ClearSchläge Then OnBasisClear()
        NurEinSchlag = Liste.Count = 1

        minX = 200
        maxX = -200
        minY = 200
        maxY = -200


        For Each S As DM.GrundDaten.Schlaege.Schlag In Liste
            If S.GeoDaten IsNot Nothing Then
                AddSchlag(S, True, True)
            End If
        Next

        CenterMapLocal(Zentriert)

    End Sub

    ''' <summary>
    ''' Starts from the midpoint of the bounds; latitudes 47.70 to 47.80 give 47.75. Unless
    ''' NurEinSchlag is set, UseBetriebsPosition replaces the midpoint with the current farm's
    ''' GeoPosition. If that is blank, the position of the farm returned by KeyFunktionen is used,
    ''' provided it differs from the current farm and has a position.
    ''' </summary>
    Private Sub CenterMapLocal(UseBetriebsPosition As Boolean)
        Dim mx As Double = (minX + maxX) / 2
        Dim my As Double = (minY + maxY) / 2

        If NurEinSchlag = False Then
            If UseBetriebsPosition AndAlso DModell.AktuellerBetrieb IsNot Nothing Then
                If Not String.IsNullOrWhiteSpace(DModell.AktuellerBetrieb.GeoPosition) Then
                    ' GeoPosition is "latitude,longitude". Dots become commas before CDbl, which
                    ' parses with the current culture, so "12.5,3.25" yields 12.5 and 3.25 under a
                    ' culture with a comma decimal separator.
                    Dim C As String() = DModell.AktuellerBetrieb.GeoPosition.Split(",")
                    mx = CDbl(C(0).Replace(".", ","))
                    my = CDbl(C(1).Replace(".", ","))
                Else
                    Dim _B As DM.GrundDaten.Betriebe.Betrieb = DModell.Grunddaten.Betriebe.GetElement(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Betrieb, 1, Nothing).Value)
                    If _B IsNot DModell.AktuellerBetrieb AndAlso Not String.IsNullOrWhiteSpace(_B.GeoPosition) Then
                        Dim C As String() = _B.GeoPosition.Split(",")
                        mx = CDbl(C(0).Replace(".", ","))
                        my = CDbl(C(1).Replace(".", ","))
                    End If

                End If
            End If
        End If

        ' A midpoint latitude of 0 means nothing set the bounds (200 and -200 cancel out), so the
        ' map is left unchanged.
        If mx = 0 Then Exit Sub
        MapCenterAt(mx, my)
    End Sub

    ''' <summary>
    ''' x is the latitude and y the longitude, matching how the bounds are filled.
    ''' </summary>
    Public Sub MapCenterAt(x As Double, y As Double)
        FMAP.Position = New GMap.NET.PointLatLng(x, y)
    End Sub

    ''' <summary>
    ''' Collapses the bounds onto the parsed "lat,lng" point, so CenterMapLocal(False) centres on
    ''' it. The bounds stay collapsed until the next reset.
    ''' </summary>
    Public Sub CenterMap(Position As String)
        Dim C As String() = Position.Split(",")
        minX = CDbl(C(0).Replace(".", ","))
        maxX = CDbl(C(0).Replace(".", ","))
        minY = CDbl(C(1).Replace(".", ","))
        maxY = CDbl(C(1).Replace(".", ","))
        CenterMapLocal(False)
    End Sub

    Public Sub CenterMap(UseBetriebPosition As Boolean)

        CenterMapLocal(UseBetriebPosition)
    End Sub

    ''' <summary>
    ''' Draws one field into PolygonOverlay, tagged with its Id for click lookup, and widens the
    ''' shared bounds with each outer vertex. Fields with TeilschlagSkizzen and a SatzListe show
    ''' only a 4 px outline plus their Satz areas. Other fields are filled in the main crop colour
    ''' at alpha 120, or opaque white without a crop, and get their non-deleted details in
    ''' MarkerOverlay.
    ''' </summary>
    Private Sub AddSchlag(value As DM.GrundDaten.Schlaege.Schlag, ShowNummer As Boolean, HitTest As Boolean, Optional OhneID As Guid? = Nothing, Optional AddDetailInfo As Boolean = False)
        Dim gpunkte As New List(Of PointLatLng)

        Dim ist_aussen As Boolean = True
        ' Any exception in here ends drawing of this field without a message; pins, Satz areas and
        ' bound updates made before it remain.
        Try
            For Each sp As DM.Punkt In value.GeoDaten.Polygon
                ' ist_aussen changes only when ShowNummer is set, so at most the first vertex gets
                ' the field-number pin.
                If ist_aussen = True Then
                    If ShowNummer Then
                        ist_aussen = False
                        Dim _Maker = New GMarkerGoogle(New GMap.NET.PointLatLng(sp.Y, sp.X), Markers.CreatPin(value.SchlagNr, False))
                        MarkerOverlay.Markers.Add(_Maker)
                    End If
                End If
                ' Latitude (Y) goes into minX/maxX and longitude (X) into minY/maxY, as
                ' CenterMapLocal expects.
                If sp.Y < minX Then minX = sp.Y
                If sp.Y > maxX Then maxX = sp.Y
                If sp.X < minY Then minY = sp.X
                If sp.X > maxY Then maxY = sp.X

                gpunkte.Add(New PointLatLng(sp.Y, sp.X))
            Next

            Dim Polygon As New GMapPolygon(gpunkte, value.Name)
            If value.TeilschlagSkizzen AndAlso Not value.SatzListe Is Nothing Then
                Polygon.Fill = System.Drawing.Brushes.Transparent
                Polygon.Stroke = New System.Drawing.Pen(If(value.Hauptkultur IsNot Nothing, ColorConvert(value.Hauptkultur.Farbe), System.Drawing.Color.White), 4)
                For Each Satz In value.SatzListe
                    Dim IsOHD As Boolean = False
                    If OhneID.HasValue Then
                        If Satz.GeoDaten IsNot Nothing Then
                            ' Skips the Satz whose geometry Id equals OhneID. A Satz without
                            ' geometry is never skipped, and AddSatzSkizze draws nothing for it.
                            IsOHD = (Satz.GeoDaten.Id = OhneID).GetValueOrDefault
                        End If
                    End If
                    If Not IsOHD Then
                        AddSatzSkizze(Satz, HitTest, 120)
                    End If
                Next
            Else
                If value.Hauptkultur IsNot Nothing Then
                    Polygon.Fill = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(120, ColorConvert(value.Hauptkultur.Farbe)))
                    Polygon.Stroke = New System.Drawing.Pen(ColorConvert(value.Hauptkultur.Farbe), 2)
                Else
                    Polygon.Fill = New System.Drawing.SolidBrush(System.Drawing.Color.White)
                    Polygon.Stroke = New System.Drawing.Pen(System.Drawing.Color.White, 2)
                End If

                For Each g As DM.GrundDaten.GeoDaten.GeoData In value.GeoDaten.GeoChilds.Values
                    If g.geloescht = False Then
                        DrawDetailInfo(g, False, MarkerOverlay)
                    End If
                Next

            End If

            ' HitTest False makes the field ignore clicks and hover, as OnAktuellerSchlag uses it.
            Polygon.IsHitTestVisible = HitTest
            Polygon.Tag = value.Id
            PolygonOverlay.Polygons.Add(Polygon)

            ' With ShowInnerPolygon, the inner polygon is added as an untagged white 3 px outline
            ' above the field.
            If DModell.AktuelleSettings.ShowInnerPolygon = True Then
                Dim gps As New List(Of PointLatLng)
                For Each sp As DM.Punkt In value.GeoDaten.InnerPolygon
                    gps.Add(New PointLatLng(sp.Y, sp.X))
                Next
                Dim p = New GMapPolygon(gps, value.Name)
                p.Fill = System.Drawing.Brushes.Transparent
                p.Stroke = New System.Drawing.Pen(System.Drawing.Brushes.White, 3)
                PolygonOverlay.Polygons.Add(p)

            End If
        Catch ex As Exception

        End Try
    End Sub

#Region "Schlaege (BodenUntersuchungen...)"
    ''' <summary>
    ''' Replaces the field layers with soil-test colouring for each field in SL. The bounds are
    ''' widened but neither reset nor used for centring here.
    ''' </summary>
    Public Sub SchlaegeBoden(SL As List(Of DM.GrundDaten.Schlaege.Schlag), Modus As BUModi)
        PolygonOverlay.Clear()
        MarkerOverlay.Clear()

        For Each S As DM.GrundDaten.Schlaege.Schlag In SL
            AddSchlagBU(S, True, True, Modus)
        Next

    End Sub

    ''' <summary>
    ''' In Nmin mode the label is the current Nmin value in light green; without one there is no
    ''' pin, and the field is yellow when the main crop's category key is "F", white otherwise.
    ''' Other modes label with the P, K and optional Mg class names and colour by the class Modus
    ''' picks, using its Hintergrund colour name. Without soil values there is no pin and the fill
    ''' stays white.
    ''' </summary>
    Private Sub AddSchlagBU(value As DM.GrundDaten.Schlaege.Schlag, ShowPin As Boolean, HitTest As Boolean, Modus As BUModi)
        Dim gpunkte As New List(Of PointLatLng)
        Dim Color As System.Drawing.Color = System.Drawing.Color.White
        Dim StrokeColor As System.Drawing.Color = System.Drawing.Color.White
        Dim BodenText As String = ""
        Select Case Modus
            Case BUModi.Nmin
                If value.AktuellerNmin IsNot Nothing Then
                    BodenText = value.AktuellerNmin.NminWert.Value
                    Color = System.Drawing.Color.LightGreen
                Else
                    If value.Hauptkultur?.Kulturgruppe.KulturKategorie.Key = "F" Then
                        Color = System.Drawing.Color.Yellow
                    End If
                    ShowPin = False
                End If
            Case Else
                Dim _BU = value.BUwerte
                If _BU IsNot Nothing Then
                    ' If reading a class fails, the label and colour built so far are kept.
                    Try
                        BodenText = _BU.PKlasse.Name & _BU.KKlasse.Name
                        If _BU.MgKlasse IsNot Nothing Then BodenText &= _BU.MgKlasse.Name
                        If Modus = BUModi.Pwerte Then
                            Color = System.Drawing.Color.FromName(_BU.PKlasse.Hintergrund)
                        ElseIf Modus = BUModi.Kwerte Then
                            Color = System.Drawing.Color.FromName(_BU.KKlasse.Hintergrund)
                        ElseIf Modus = BUModi.MGwerte Then
                            If _BU.MgKlasse IsNot Nothing Then
                                Color = System.Drawing.Color.FromName(_BU.MgKlasse.Hintergrund)
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                Else
                    ShowPin = False
                End If
        End Select
        ' Fields with a non-zero WSGZone get a blue outline instead of white.
        If value.WSGZone <> 0 Then StrokeColor = System.Drawing.Color.Blue


        ' Only GeoDaten with LinienTyp Polygon are drawn; others add nothing.
        If value.GeoDaten.LinienTyp = DM.GrundDaten.GeoDaten.GeoDetailTyp.Polygon Then
            Dim ist_aussen As Boolean = True
            For Each sp As DM.Punkt In value.GeoDaten.Polygon
                If ist_aussen = True Then
                    If ShowPin Then
                        ist_aussen = False
                        Dim _Maker = New GMarkerGoogle(New GMap.NET.PointLatLng(sp.Y, sp.X), Markers.CreatPin(BodenText, False))
                        MarkerOverlay.Markers.Add(_Maker)
                    End If
                End If
                If sp.Y < minX Then minX = sp.Y
                If sp.Y > maxX Then maxX = sp.Y
                If sp.X < minY Then minY = sp.X
                If sp.X > maxY Then maxY = sp.X

                gpunkte.Add(New PointLatLng(sp.Y, sp.X))
            Next

            Dim Polygon As New GMapPolygon(gpunkte, value.Name)
            Polygon.Fill = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(120, Color))
            Polygon.Stroke = New System.Drawing.Pen(StrokeColor, 2)

            Polygon.IsHitTestVisible = HitTest
            Polygon.Tag = value.Id
            PolygonOverlay.Polygons.Add(Polygon)
        End If


    End Sub

#End Region


    ''' <summary>
    ''' Copies all four channels including alpha, e.g. Colors.Red gives ARGB 255,255,0,0.
    ''' </summary>
    Private Function ColorConvert(value As Windows.Media.Color) As System.Drawing.Color
        Return System.Drawing.Color.FromArgb(value.A, value.R, value.G, value.B)
    End Function

    Public Sub NummernClear()
        NummernOverlay.Clear()
    End Sub

    ''' <summary>
    ''' Pins Nummer on the field's first polygon vertex in NummernOverlay; fields without geometry
    ''' are skipped.
    ''' </summary>
    Public Sub ReihungsNummer(value As DM.GrundDaten.Schlaege.Schlag, Nummer As Integer)
        If value.GeoDaten Is Nothing Then Exit Sub
        Dim Point As DM.Punkt = value.GeoDaten.Polygon(0)

        Dim _Maker = New GMarkerGoogle(New GMap.NET.PointLatLng(Point.Y, Point.X), Markers.CreatPin(Nummer, False))
        NummernOverlay.Markers.Add(_Maker)

    End Sub

    Public Sub ReihungsNummer(value As DM.GrundDaten.GeoDaten.GeoData, Nummer As String)

        Dim _Maker = New GMarkerGoogle(New GMap.NET.PointLatLng(value.Punkt.Y, value.Punkt.X), Markers.CreatPin(Nummer, False))
        NummernOverlay.Markers.Add(_Maker)

    End Sub

    ''' <summary>
    ''' A point-type Satz becomes a label pin among PolygonOverlay's markers. Any other type becomes
    ''' a polygon filled with the Satz crop colour at alpha FarbIntensität, outlined yellow and
    ''' tagged with the Satz Id for click lookup. Nothing is drawn without geometry.
    ''' </summary>
    Private Sub AddSatzSkizze(ByVal value As DM.GrundDaten.Saetze.Satz, HitTest As Boolean, FarbIntensität As Integer)

        If value.GeoDaten IsNot Nothing Then
            If value.GeoDaten.LinienTyp = DM.GrundDaten.GeoDaten.GeoDetailTyp.PointOther Then
                ' Label priority is KW, then QSNummer when positive, then the trimmed name cut to
                ' six characters ("Abcdefgh" gives "Abcdef"), otherwise "S " plus the next
                ' SatzCount.
                Dim Nr As String = ""
                If Not String.IsNullOrWhiteSpace(value.KW) Then
                    Nr = value.KW
                ElseIf value.QSNummer > 0 Then
                    Nr = value.QSNummer
                ElseIf Not String.IsNullOrWhiteSpace(value.Name) Then
                    If value.Name.Trim.Length < 7 Then
                        Nr = value.Name.Trim
                    Else
                        Nr = value.Name.Trim.Substring(0, 6)
                    End If
                Else
                    SatzCount += 1
                    Nr = "S " & SatzCount
                End If

                Dim _Maker = New GMarkerGoogle(New GMap.NET.PointLatLng(value.GeoDaten.Punkt.Y, value.GeoDaten.Punkt.X), Markers.CreatPin(Nr, False))
                PolygonOverlay.Markers.Add(_Maker)

            Else

                Dim gpunkte As New List(Of PointLatLng)
                Dim ist_aussen As Boolean = True
                For Each sp As DM.Punkt In value.GeoDaten.Polygon
                    gpunkte.Add(New PointLatLng(sp.Y, sp.X))
                Next

                Dim Polygon As New GMapPolygon(gpunkte, value.Name)
                Polygon.Fill = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(FarbIntensität, ColorConvert(value.Kultur.Farbe)))
                Polygon.Stroke = New System.Drawing.Pen(System.Drawing.Brushes.Yellow, 2)
                Polygon.IsHitTestVisible = HitTest
                Polygon.Tag = value.Id
                PolygonOverlay.Polygons.Add(Polygon)

                If DModell.AktuelleSettings.ShowInnerPolygon = True Then
                    Dim gps As New List(Of PointLatLng)
                    For Each sp As DM.Punkt In value.GeoDaten.InnerPolygon
                        gps.Add(New PointLatLng(sp.Y, sp.X))
                    Next
                    Dim p = New GMapPolygon(gps, value.Name)
                    p.Fill = System.Drawing.Brushes.Transparent
                    p.Stroke = New System.Drawing.Pen(System.Drawing.Brushes.White, 3)
                    PolygonOverlay.Polygons.Add(p)

                End If
            End If
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Converts the pressed pixel to latitude and longitude. While the pointer is over an info
    ''' disc, GeoPunkt is set and the press raises PunktAngeclick for that point; otherwise it
    ''' raises PoistionClick with the coordinates.
    ''' </summary>
    Private Sub FMAP_MouseDown(sender As Object, e As Windows.Forms.MouseEventArgs) Handles FMAP.MouseDown
        Dim PT As PointLatLng = FMAP.FromLocalToLatLng(e.X, e.Y)

        If GeoPunkt Is Nothing Then
            RaiseEvent PoistionClick(PT.Lat, PT.Lng)
        Else
            RaiseEvent PunktAngeclick(GeoPunkt)
        End If

        If ReagiereAufClick Then
            Dim _Maker = New GMarkerGoogle(New GMap.NET.PointLatLng(PT.Lat, PT.Lng), GMarkerGoogleType.gray_small)
            MarkerOverlay.Markers.Add(_Maker)
        End If
    End Sub

    ''' <summary>
    ''' Selecting the saved provider here fires cmbMapProvider_SelectionChanged, which applies it to
    ''' FMAP; its Id already matches the setting, so nothing is saved again. If no provider matches,
    ''' the constructor's Google satellite provider stays.
    ''' </summary>
    Private Sub ProvierListeErstllen()
        cmbMapProvider.Items.Add(GoogleMapProvider.Instance)
        cmbMapProvider.Items.Add(GoogleTerrainMapProvider.Instance)
        cmbMapProvider.Items.Add(GoogleSatelliteMapProvider.Instance)
        cmbMapProvider.Items.Add(GoogleHybridMapProvider.Instance)
        cmbMapProvider.Items.Add(BingMapProvider.Instance)
        cmbMapProvider.Items.Add(BingSatelliteMapProvider.Instance)
        cmbMapProvider.Items.Add(BingHybridMapProvider.Instance)
        cmbMapProvider.Items.Add(OpenCycleLandscapeMapProvider.Instance)
        cmbMapProvider.Items.Add(OpenCycleTransportMapProvider.Instance)
        cmbMapProvider.Items.Add(WikiMapiaMapProvider.Instance)
        cmbMapProvider.Items.Add(ArcGIS_StreetMap_World_2D_MapProvider.Instance)
        cmbMapProvider.Items.Add(ArcGIS_World_Street_MapProvider.Instance)
        cmbMapProvider.Items.Add(ArcGIS_World_Topo_MapProvider.Instance)

        For Each mp As GMapProvider In cmbMapProvider.Items
            If mp.Id = DModell.AktuelleSettings.MapProvider Then
                cmbMapProvider.SelectedItem = mp
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Applies the choice and persists its Id only when it differs from the stored setting.
    ''' </summary>
    Private Sub cmbMapProvider_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs) Handles cmbMapProvider.SelectionChanged
        FMAP.MapProvider = cmbMapProvider.SelectedItem
        Dim _MapProvider As GMapProvider = cmbMapProvider.SelectedItem
        If _MapProvider.Id <> DModell.AktuelleSettings.MapProvider Then
            DModell.AktuelleSettings.MapProvider = _MapProvider.Id
            DModell.AktuelleSettings.Speichern(True, True, Nothing)
        End If
    End Sub


    ''' <summary>
    ''' Add toggles a near-opaque (alpha 254) highlight of the field in RoutenOverlay: if the only
    ''' polygon there already belongs to this field, it is cleared instead. With ClearOld False
    ''' several highlights can coexist, and the toggle then no longer applies. Remove deletes the
    ''' first highlight with the field's Id. FMAP_OnPolygonClick ignores clicks on these highlights.
    ''' </summary>
    Public Sub AddRemoveSchlag(value As DM.GrundDaten.Schlaege.Schlag, Add As Boolean, Optional ClearOld As Boolean = True)
        If Add Then
            If RoutenOverlay.Polygons.Count = 1 AndAlso value IsNot Nothing AndAlso CType(RoutenOverlay.Polygons(0).Tag, Guid?) = value.Id Then
                RoutenOverlay.Clear()
            Else
                If value Is Nothing Then Exit Sub
                If ClearOld = True Then RoutenOverlay.Clear()
                Dim gpunkte As New List(Of PointLatLng)
                Dim ist_aussen As Boolean = True
                For Each sp As DM.Punkt In value.GeoDaten.Polygon
                    If ist_aussen = True Then

                    End If

                    gpunkte.Add(New PointLatLng(sp.Y, sp.X))
                Next

                Dim Polygon As New GMapPolygon(gpunkte, value.Name)
                Polygon.Fill = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(254, If(value.Hauptkultur IsNot Nothing, ColorConvert(value.Hauptkultur.Farbe), System.Drawing.Color.White)))
                Polygon.Stroke = New System.Drawing.Pen(If(value.Hauptkultur IsNot Nothing, ColorConvert(value.Hauptkultur.Farbe), System.Drawing.Color.White), 2)
                Polygon.IsHitTestVisible = True
                Polygon.Tag = value.Id
                RoutenOverlay.Polygons.Add(Polygon)
            End If
        Else
            For Each Pol As GMapPolygon In RoutenOverlay.Polygons
                If CType(Pol.Tag, Guid?) = value.Id Then
                    RoutenOverlay.Polygons.Remove(Pol)
                    Exit For
                End If
            Next
        End If

    End Sub

    Public Property MaxZoom As Integer

    Private Sub FMAP_OnMapTypeChanged(type As MapProviders.GMapProvider) Handles FMAP.OnMapTypeChanged

    End Sub


    ''' <summary>
    ''' Info point under the pointer, set on polygon enter and cleared on leave; it decides which
    ''' event FMAP_MouseDown raises.
    ''' </summary>
    Dim GeoPunkt As DM.GrundDaten.GeoDaten.GeoData
    ''' <summary>
    ''' Polygon Tags hold a field or Satz Id. A field raises SchlagClick directly, a Satz raises it
    ''' with its parent field, and any other Tag raises it with Nothing. Polygons in RoutenOverlay
    ''' are skipped entirely.
    ''' </summary>
    Private Sub FMAP_OnPolygonClick(item As GMapPolygon, e As Windows.Forms.MouseEventArgs) Handles FMAP.OnPolygonClick
        If item.Overlay Is RoutenOverlay Then Exit Sub
        Dim S As DM.GrundDaten.Schlaege.Schlag = TryCast(DModell.Grunddaten.Schlaege.GetElement(item.Tag), DM.GrundDaten.Schlaege.Schlag)

        If S IsNot Nothing Then
            RaiseEvent SchlagClick(S)
        Else
            Dim sat As DM.GrundDaten.Saetze.Satz = TryCast(DModell.Grunddaten.SatzDaten.GetElement(item.Tag), DM.GrundDaten.Saetze.Satz)
            If sat IsNot Nothing Then
                RaiseEvent SchlagClick(sat.Schlag)
            Else
                RaiseEvent SchlagClick(Nothing)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Polygons whose Tag is no field Id are looked up in Punktliste to set GeoPunkt; field
    ''' polygons raise EnterSchlag.
    ''' </summary>
    Private Sub FMAP_OnPolygonEnter(item As GMapPolygon) Handles FMAP.OnPolygonEnter
        Dim S As DM.GrundDaten.Schlaege.Schlag = TryCast(DModell.Grunddaten.Schlaege.GetElement(item.Tag), DM.GrundDaten.Schlaege.Schlag)

        If S Is Nothing AndAlso Punktliste IsNot Nothing Then
            GeoPunkt = Nothing
            For Each P As DM.GrundDaten.GeoDaten.GeoData In Punktliste
                If P.Id = CType(item.Tag, Guid?) Then
                    GeoPunkt = P
                    Exit For
                End If
            Next
        Else
            RaiseEvent EnterSchlag(S)
        End If

    End Sub

    ''' <summary>
    ''' Leaving any polygon clears the hovered info point and reports that no field is under the
    ''' pointer.
    ''' </summary>
    Private Sub FMAP_OnPolygonLeave(item As GMapPolygon) Handles FMAP.OnPolygonLeave
        GeoPunkt = Nothing
        RaiseEvent EnterSchlag(Nothing)
    End Sub

    Private Sub FMAP_OnMapZoomChanged() Handles FMAP.OnMapZoomChanged
    End Sub

    ''' <summary>
    ''' Steps one zoom level, stopping at the map's MinZoom (7) and MaxZoom (22) from the
    ''' constructor.
    ''' </summary>
    Private Sub btMinus_Click(sender As Object, e As RoutedEventArgs) Handles btMinus.Click
        If FMAP.Zoom > FMAP.MinZoom Then FMAP.Zoom -= 1
    End Sub

    Private Sub btPlus_Click(sender As Object, e As RoutedEventArgs) Handles btPlus.Click
        If FMAP.Zoom < FMAP.MaxZoom Then FMAP.Zoom += 1
    End Sub

    ''' <summary>
    ''' Entering multi-select mode hides the field markers, shows and empties the numbers layer and
    ''' clears highlights before raising MultiWahl(True). In the multi-farm configuration, the
    ''' fields of all farms are then drawn for the stored year.
    ''' </summary>
    Private Sub chkWählen_Checked(sender As Object, e As RoutedEventArgs) Handles chkWählen.Checked
        NummernOverlay.IsVisibile = True
        MarkerOverlay.IsVisibile = False

        NummernOverlay.Clear()
        RoutenOverlay.Clear()
        RaiseEvent MultiWahl(True)
        If DModell.ProgrammConfig.Mutibetrieb = True Then
            AddAlleSchlägeMultiBetrieb()
        End If

    End Sub

    ''' <summary>
    ''' Leaving multi-select mode clears both layers, shows the field markers again and raises
    ''' MultiWahl(False). In the multi-farm configuration, the current farm's fields are redrawn for
    ''' the stored year.
    ''' </summary>
    Private Sub chkWählen_Unchecked(sender As Object, e As RoutedEventArgs) Handles chkWählen.Unchecked
        NummernOverlay.Clear()
        RoutenOverlay.Clear()

        NummernOverlay.IsVisibile = False
        MarkerOverlay.IsVisibile = True
        RaiseEvent MultiWahl(False)

        If DModell.ProgrammConfig.Mutibetrieb = True Then
            AddAlleSchläge(_Jahr)
        End If


    End Sub

    ''' <summary>
    ''' Setting IsChecked fires the Checked or Unchecked handler above when the value changes.
    ''' </summary>
    Public Sub CheckWählen(value As Boolean)
        chkWählen.IsChecked = value
    End Sub

    Public Sub SetZoom(value As Integer)
        FMAP.Zoom = value
    End Sub

    Private Sub chkPunkte_Checked(sender As Object, e As RoutedEventArgs) Handles chkPunkte.Checked
        RaiseEvent ZeigeAlleMarker(True)
    End Sub

    Private Sub chkPunkte_Unchecked(sender As Object, e As RoutedEventArgs) Handles chkPunkte.Unchecked
        RaiseEvent ZeigeAlleMarker(False)
    End Sub

End Class
