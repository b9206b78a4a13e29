' Lets the user sketch a field polygon or place a single point on a hosted map and keeps the
' result in a GeoData object. The map control is created on the first Loaded event. Its click
' events feed MapView_PoistionClick, which accepts a click only inside the field boundary. It then
' either stores one point or appends a vertex, rebuilds the closed coordinate string, redraws and
' shows the area. The mode tab, toggle buttons and clear button share the point lists and flags,
' and GeoDatenChanged is raised after each click and each clear.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Public Class ucSkizzenErstellen
    Inherits UserControl

    Public Event GeoDatenChanged()
    ''' <summary>
    ''' Holds one clicked vertex; the constructor's first argument becomes Lat, the second Lng.
    ''' </summary>
    Public Class ClickPos

        Public Sub New(x As Double, y As Double)
            Lat = x
            Lng = y
        End Sub
        Public Property Lat As Double
        Public Property Lng As Double

        Public Overrides Function ToString() As String
            Return $"Lat:{Lat}, Lng:{Lng}"
        End Function
    End Class
    ''' <summary>
    ''' Declared WithEvents so the PoistionClick handler attaches once the control is created in
    ''' Loaded.
    ''' </summary>
    Private WithEvents Mapview As ucMapForm
    Public Property SkizzeChanged As Boolean
    Private SkizzenAufzeichnen As Boolean
    Private PunktErfassen As Boolean
    Public Property AktiverModus As ZeichenModus
    Private _AllowPunktSetzen As Boolean = True
    ''' <summary>
    ''' Setting false collapses the point tab, so the tab control must already exist when this is
    ''' assigned.
    ''' </summary>
    Public Property AllowPunktSetzen As Boolean
        Get
            Return _AllowPunktSetzen
        End Get
        Set(value As Boolean)
            _AllowPunktSetzen = value
            If (_AllowPunktSetzen) Then
                tabPunkte.Visibility = Visibility.Visible
            Else
                tabPunkte.Visibility = Visibility.Collapsed
            End If
        End Set
    End Property

    Public Property Schlag As Datenmodel.GrundDaten.Schlaege.Schlag
    Public Property Fläche As Double?
    Private IstInitailsiert As Boolean
    Private _GeoDaten As Datenmodel.GrundDaten.GeoDaten.GeoData
    ''' <summary>
    ''' Reads give Nothing for incomplete data: a point type with blank GData, or any other type
    ''' with fewer than four polygon entries.
    ''' </summary>
    Public Property GeoDaten As Datenmodel.GrundDaten.GeoDaten.GeoData
        Get
            If (_GeoDaten Is Nothing) Then Return Nothing
            If (_GeoDaten.LinienTyp = Datenmodel.GrundDaten.GeoDaten.GeoDetailTyp.PointOther) Then
                If (String.IsNullOrWhiteSpace(_GeoDaten.GData)) Then Return Nothing
            ElseIf (_GeoDaten.Polygon.Count < 4) Then
                Return Nothing
            End If
            Return _GeoDaten
        End Get
        Set(value As Datenmodel.GrundDaten.GeoDaten.GeoData)
            _GeoDaten = value
            ' Only the first assignment seeds the vertex lists, area label and mode; later
            ' assignments just replace the stored object.
            If (IstInitailsiert = False) Then
                IstInitailsiert = True
                If (_GeoDaten IsNot Nothing) Then
                    If (_GeoDaten.LinienTyp = Datenmodel.GrundDaten.GeoDaten.GeoDetailTyp.Polygon) Then
                        For Each item As Datenmodel.Punkt In _GeoDaten.PolyLine
                            ' Stored coordinates go into ClickPos with Y first while Points keeps
                            ' X first, the same pairing the click handler produces.
                            SkizzenPunktListe.Add(New ClickPos(item.Y, item.X))
                            Points.Add(New Point(item.X, item.Y))
                        Next
                        lbFlaeche.Text = $"{_GeoDaten.Flaeche:0.0000} ha"
                        Fläche = Math.Round(_GeoDaten.Flaeche, 4)
                    ElseIf (_GeoDaten.LinienTyp = Datenmodel.GrundDaten.GeoDaten.GeoDetailTyp.PointOther) Then
                        ' AktiverModus is set before the tab index so the SelectionChanged handler
                        ' sees no change and skips OnLeeren, which would otherwise clear the lists
                        ' and call a map that does not exist yet.
                        AktiverModus = ZeichenModus.Punkt
                        tabModus.SelectedIndex = ZeichenModus.Punkt
                    End If
                End If
            End If
        End Set
    End Property
    Public Property SkizzenPunktListe As New ObjectModel.ObservableCollection(Of ClickPos)
    Public Property Points As New PointCollection
    Public Sub New()
        Me.InitializeComponent()
    End Sub
    Private Sub ucSkizzenErstellen_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded
        If (Mapview Is Nothing) Then
            ' The map is built once; later Loaded events reuse it.
            Mapview = New ucMapForm
            panView.Children.Add(Mapview)
            ' With no field or no field geometry the map is only centred; otherwise the field is
            ' shown and any existing sketch or point is drawn over it.
            If (CType(Schlag, Datenmodel.GrundDaten.SchlagSatzMaster)?.GeoDaten IsNot Nothing) Then
                Dim geoDatenId As Guid? = Nothing
                If (_GeoDaten IsNot Nothing) Then
                    geoDatenId = _GeoDaten.Id
                End If
                Mapview.OnAktuellerSchlag(Schlag, False, geoDatenId)
                If (_GeoDaten IsNot Nothing) Then
                    If (_GeoDaten.LinienTyp = Datenmodel.GrundDaten.GeoDaten.GeoDetailTyp.Polygon) Then
                        If (Points.Count > 1) Then
                            Mapview.DrawSkizze(Points)
                        End If
                    Else
                        Mapview.ReihungsNummer(_GeoDaten, "●")
                    End If
                End If
            Else
                Mapview.CenterMap(True)
            End If
            ' The observable list keeps the list box in step as vertices are added or cleared.
            lstPunkte.ItemsSource = SkizzenPunktListe
        End If
    End Sub
    Private Sub MapView_PoistionClick(X As Double, Y As Double) Handles Mapview.PoistionClick
        Dim PunktImSchlag As Boolean = True
        ' A click is rejected only when a field boundary exists and the point lies outside it; the
        ' test point is built as (Y, X).
        If (CType(Schlag, Datenmodel.GrundDaten.SchlagSatzMaster)?.GeoDaten IsNot Nothing AndAlso Not CType(Schlag, Datenmodel.GrundDaten.SchlagSatzMaster).GeoDaten.PointInArea(New Datenmodel.Punkt(Y, X), False)) Then
            PunktImSchlag = False
        End If
        If (PunktImSchlag) Then
            ' The GeoData object is created lazily, only when a recording toggle is on, so clicks
            ' with neither toggle on never reach the code that dereferences it.
            If (_GeoDaten Is Nothing AndAlso (SkizzenAufzeichnen Or PunktErfassen)) Then
                _GeoDaten = New Datenmodel.GrundDaten.GeoDaten.GeoData(Datenmodel.Daten.Instance(0).Grunddaten.GeoDaten)
            End If
            If (AktiverModus = ZeichenModus.Punkt) Then
                If (PunktErfassen) Then
                    _GeoDaten.LinienTyp = Datenmodel.GrundDaten.GeoDaten.GeoDetailTyp.PointOther
                    ' Decimal commas become dots, so under a comma culture a click at X 48,1 and Y
                    ' 11,5 gives GData "11.5,48.1".
                    _GeoDaten.GData = $"{Y.ToString.Replace(",", ".")},{X.ToString.Replace(",", ".")}"
                    Mapview.NummernClear()
                    Mapview.ReihungsNummer(_GeoDaten, "●")
                End If
            ElseIf (AktiverModus = ZeichenModus.Skizzen) Then

                If (SkizzenAufzeichnen) Then
                    SkizzeChanged = True
                    _GeoDaten.LinienTyp = Datenmodel.GrundDaten.GeoDaten.GeoDetailTyp.Polygon
                    SkizzenPunktListe.Add(New ClickPos(X, Y))
                    Points.Add(New Point(Y, X))
                    Dim strData As New System.Text.StringBuilder
                    For Each item As ClickPos In SkizzenPunktListe
                        ' Each vertex is written as "Lng,Lat " and then the first vertex is
                        ' repeated; clicks (48.1,11.5), (48.2,11.6), (48.1,11.7) yield "11.5,48.1
                        ' 11.6,48.2 11.7,48.1 11.5,48.1".
                        strData.AppendFormat("{1},{0} ", item.Lat.ToString.Replace(",", "."), item.Lng.ToString.Replace(",", "."))
                    Next
                    ' Erster Punkt als letzer das Skizze geschlossen ist.
                    strData.AppendFormat("{1},{0}", SkizzenPunktListe.Item(0).Lat.ToString.Replace(",", "."), SkizzenPunktListe.Item(0).Lng.ToString.Replace(",", "."))
                    _GeoDaten.GData = strData.ToString
                    If (Points.Count > 1) Then
                        Mapview.DrawSkizze(Points)
                    End If
                    ' A non-positive area clears both the label and Fläche.
                    If (_GeoDaten.Flaeche > 0) Then
                        lbFlaeche.Text = $"{_GeoDaten.Flaeche:0.0000} ha"
                        Fläche = Math.Round(_GeoDaten.Flaeche, 4)
                    Else
                        lbFlaeche.Text = ""
                        Fläche = Nothing
                    End If
                End If
            End If
        End If
        ' Raised for every click, including rejected or unrecorded ones.
        RaiseEvent GeoDatenChanged()
    End Sub
    Private Sub btClear_Click(sender As Object, e As RoutedEventArgs) Handles btClear.Click
        OnLeeren()
        RaiseEvent GeoDatenChanged()
    End Sub
    ''' <summary>
    ''' Resets vertices, area and drawn shapes; it calls Mapview, so the control must have loaded
    ''' first.
    ''' </summary>
    Public Sub OnLeeren()
        SkizzenPunktListe.Clear()
        Points.Clear()
        SkizzeChanged = True
        lbFlaeche.Text = ""
        Fläche = Nothing
        If (GeoDaten IsNot Nothing) Then
            GeoDaten.GData = Nothing
        End If
        Mapview.DrawSkizze(Points)
        Mapview.NummernClear()
    End Sub

    Private Sub btPunkt_Checked(sender As Object, e As RoutedEventArgs) Handles btPunkt.Checked
        PunktErfassen = True
        ' Unchecking the other toggle runs its Unchecked handler, so at most one recording flag
        ' stays set.
        btSkizzen.IsChecked = False
    End Sub

    Private Sub btPunkt_Unchecked(sender As Object, e As RoutedEventArgs) Handles btPunkt.Unchecked
        PunktErfassen = False
    End Sub

    Private Sub btSkizzen_Checked(sender As Object, e As RoutedEventArgs) Handles btSkizzen.Checked
        SkizzenAufzeichnen = True
        btPunkt.IsChecked = False
    End Sub

    Private Sub btSkizzen_Unchecked(sender As Object, e As RoutedEventArgs) Handles btSkizzen.Unchecked
        SkizzenAufzeichnen = False
    End Sub

    Private Sub tabModus_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles tabModus.SelectionChanged
        ' The tab index is compared with the enum directly, so tab order must match ZeichenModus;
        ' a real mode change discards the current sketch.
        If (AktiverModus <> tabModus.SelectedIndex) Then
            AktiverModus = tabModus.SelectedIndex
            OnLeeren()
        End If

    End Sub
End Class
