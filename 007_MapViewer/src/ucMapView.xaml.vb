' Shows a GMap.NET map inside a WPF user control, with Google satellite tiles at zoom 17 within a
' 10 to 21 range. On the map it places one position marker, a fixed yellow test rectangle, and one
' filled polygon for each matching Schlag of the current Betrieb in a given year. The polygon data
' comes from the shared DModell singleton. A left click on the map moves the position marker to
' that spot and adds another ucMarker there. The combo box switches the tile provider.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsPresentation

Public Class ucMapView
    ''' <summary>
    ''' Shared singleton instance; AddAlleSchläge reads Grunddaten and AktuellerBetrieb from it.
    ''' </summary>
    Dim DModell As Datenmodel.Daten = Datenmodel.Daten.Instance
    ''' <summary>
    ''' WithEvents makes MyPolygon_PropertyChanged fire, but only for the polygon stored here, which
    ''' is the last one AddAlleSchläge added.
    ''' </summary>
    WithEvents MyPolygon As GMapPolygon
    ''' <summary>
    ''' The single marker that map clicks move; its ucMarkerPosition shape also lets the user drag
    ''' it.
    ''' </summary>
    Dim AktuellerMarker As GMapMarker

    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Runs after InitializeComponent because the combo box exists only from then on; setting
        ' SelectedIndex inside it already raises SelectionChanged and sets a provider.
        ProvierListeErstllen()

        mapControl.MapProvider = GoogleSatelliteMapProvider.Instance
        mapControl.MinZoom = 10
        mapControl.MaxZoom = 21
        mapControl.Zoom = 17
        mapControl.ShowCenter = False
        mapControl.DragButton = Input.MouseButton.Left

        ' PointLatLng takes latitude first, then longitude.
        mapControl.Position = New PointLatLng(47.754, 9.575)

        AktuellerMarker = New GMapMarker(mapControl.Position)
        AktuellerMarker.Shape = New ucMarkerPosition(Me, AktuellerMarker, "Nur ein Test")
        ' Centres a 30x30 shape on the position; ucMarkerPosition overwrites this offset whenever
        ' its size changes.
        AktuellerMarker.Offset = New Point(-15, -15)
        ' Keeps the position marker drawn above all polygons and click markers.
        AktuellerMarker.ZIndex = Integer.MaxValue
        mapControl.Markers.Add(AktuellerMarker)

        AddPoly()
        AddAlleSchläge(2021)
    End Sub

    Public Sub AddPoly()
        Dim lst As New List(Of PointLatLng)
        lst.Add(New PointLatLng(47.754, 9.575))
        lst.Add(New PointLatLng(47.754, 9.578))
        lst.Add(New PointLatLng(47.758, 9.578))
        lst.Add(New PointLatLng(47.758, 9.575))
        Dim poly = New GMapPolygon(lst)

        ' The polygon's shape is cast to a Path to reach its stroke settings; clearing Effect
        ' draws the outline without any effect.
        TryCast(poly.Shape, Shapes.Path).Stroke = System.Windows.Media.Brushes.Yellow
        TryCast(poly.Shape, Shapes.Path).StrokeThickness = 5
        TryCast(poly.Shape, Shapes.Path).Effect = Nothing

        AddHandler poly.Shape.MouseEnter, AddressOf ShapMousEnter
        AddHandler poly.Shape.MouseLeave, AddressOf ShapeMouseLeave
        AddHandler poly.Shape.MouseLeftButtonDown, AddressOf ShapMouseDown

        mapControl.Markers.Add(poly)
    End Sub

    Sub ShapMouseDown(sender As Object, e As MouseButtonEventArgs)
        ' Shows the element that was actually hit inside the polygon shape.
        MsgBox(e.OriginalSource.ToString)
    End Sub

    Sub ShapMousEnter(sender As Object, e As MouseEventArgs)
        ' Shows the pointer position relative to the map control, in pixels.
        MsgBox(e.GetPosition(mapControl).ToString)
    End Sub

    Sub ShapeMouseLeave(sender As Object, e As MouseEventArgs)
    End Sub

    Private Sub MyPolygon_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles MyPolygon.PropertyChanged
        ' The newest property name is inserted at the top of the list.
        lstEvenst.Items.Insert(0, e.PropertyName)
    End Sub

    Sub AddAlleSchläge(Jahr As Integer)
        ' Matches on Erntejahr, the Anzeigen flag, and reference identity with AktuellerBetrieb; a
        ' Schlag without GeoDaten is skipped.
        For Each Schlag In DModell.Grunddaten.Schlaege.SchlagListe.Values.Where(Function(s) s.Erntejahr = Jahr AndAlso s.Anzeigen AndAlso s.Betrieb Is DModell.AktuellerBetrieb)
            If Not Schlag.GeoDaten Is Nothing Then
                Dim lst As New List(Of PointLatLng)
                For Each P In Schlag.GeoDaten.Polygon
                    ' GeoDaten stores X as longitude and Y as latitude, so P(X=9.575, Y=47.754)
                    ' becomes PointLatLng(47.754, 9.575).
                    lst.Add(New PointLatLng(P.Y, P.X))
                Next

                Dim GPoly = New GMapPolygon(lst)


                ' The Farbe string is parsed into a brush, which is used for both the outline and
                ' the fill.
                TryCast(GPoly.Shape, Shapes.Path).Stroke = New BrushConverter().ConvertFromString(Schlag.Hauptkultur.Farbe)
                TryCast(GPoly.Shape, Shapes.Path).StrokeThickness = 3
                TryCast(GPoly.Shape, Shapes.Path).Fill = New BrushConverter().ConvertFromString(Schlag.Hauptkultur.Farbe)
                TryCast(GPoly.Shape, Shapes.Path).Effect = Nothing

                mapControl.Markers.Add(GPoly)
                MyPolygon = GPoly

                ' After the loop this shows the name of the last drawn Schlag.
                txPro.Text = Schlag.Name

            End If

        Next
    End Sub

    Private Sub mapControl_MouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs) Handles mapControl.MouseLeftButtonDown
        Dim pos As Point = e.GetPosition(mapControl)
        ' Converts the click's pixel position on the control to latitude and longitude.
        Dim p = mapControl.FromLocalToLatLng(pos.X, pos.Y)
        AktuellerMarker.Position = p
        txPos.Text = p.ToString

        ' Each click adds a new marker, so click markers accumulate on the map.
        Dim Marker = New GMapMarker(AktuellerMarker.Position)
        Marker.Shape = New ucMarker(Me, Marker, AktuellerMarker.Position.ToString)

        mapControl.Markers.Add(Marker)
    End Sub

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

        ' Index 2 is GoogleSatelliteMapProvider, the third item added.
        cmbMapProvider.SelectedIndex = 2
    End Sub

    Private Sub cmbMapProvider_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs) Handles cmbMapProvider.SelectionChanged
        ' SelectedItem is an Object and is assigned to MapProvider through an implicit conversion.
        mapControl.MapProvider = cmbMapProvider.SelectedItem
    End Sub

    Private Sub mapControl_MouseEnter(sender As Object, e As MouseEventArgs) Handles mapControl.MouseEnter
        ' Gives the map keyboard focus as soon as the pointer enters it.
        mapControl.Focus()
    End Sub


End Class
