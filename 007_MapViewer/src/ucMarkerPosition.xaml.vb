' Draws the shape for a GMapMarker: an icon, plus a popup with a name label that appears while the
' pointer is over it. Holding the left button captures the mouse, and moving the pointer converts
' its position on the parent's mapControl into a new Marker.Position. It needs both the owning
' marker and the map view, because its handlers write Position, Offset and ZIndex back to that
' marker.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports GMap.NET.WindowsPresentation

Public Class ucMarkerPosition
    Public Sub New(PWindow As ucMapView, Marker As GMap.NET.WindowsPresentation.GMapMarker, Name As String)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ParentWindow = PWindow
        Me.Marker = Marker

        PopUp = New Popup
        Label = New Label

        ' The popup opens at the mouse pointer rather than next to the control.
        PopUp.Placement = PlacementMode.Mouse
        Label.Background = System.Windows.Media.Brushes.Blue
        Label.Foreground = System.Windows.Media.Brushes.White
        Label.BorderBrush = System.Windows.Media.Brushes.Yellow
        Label.BorderThickness = New System.Windows.Thickness(1)
        Label.Padding = New System.Windows.Thickness(4)
        Label.FontSize = 20
        Label.Content = Name

        PopUp.Child = Label

    End Sub

    Property PopUp As Popup
    Property Label As Label

    Property Marker As GMapMarker
    Property ParentWindow As ucMapView

    Private Sub ucParkerPosition_Loaded(sender As Object, e As Windows.RoutedEventArgs) Handles Me.Loaded
        ' Freezes the image source when possible, making it read-only and cheaper to render.
        If MarkerIcon.Source.CanFreeze Then
            MarkerIcon.Source.Freeze()
        End If
    End Sub

    Private Sub ucParkerPosition_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles Me.SizeChanged
        ' Anchors the bottom centre of the shape on the position; for example, a 30x40 size gives
        ' offset (-15, -40).
        Marker.Offset = New System.Windows.Point(-e.NewSize.Width / 2, -e.NewSize.Height)
    End Sub

    Private Sub ucParkerPosition_MouseMove(sender As Object, e As Input.MouseEventArgs) Handles Me.MouseMove
        ' The marker moves only while the left button is held and this control holds the mouse
        ' capture.
        If e.LeftButton = Input.MouseButtonState.Pressed And Me.IsMouseCaptured Then
            Dim pos = e.GetPosition(ParentWindow.mapControl)
            Marker.Position = ParentWindow.mapControl.FromLocalToLatLng(pos.X, pos.Y)
        End If
    End Sub

    Private Sub ucParkerPosition_MouseLeftButtonDown(sender As Object, e As Input.MouseButtonEventArgs) Handles Me.MouseLeftButtonDown
        If Not Me.IsMouseCaptured Then
            ' Capture keeps MouseMove events arriving even if the pointer moves off the control
            ' during a drag; the button-up handler releases it.
            Input.Mouse.Capture(Me)
        End If
    End Sub

    Private Sub ucParkerPosition_MouseLeftButtonUp(sender As Object, e As Input.MouseButtonEventArgs) Handles Me.MouseLeftButtonUp
        If Me.IsMouseCaptured Then
            Input.Mouse.Capture(Nothing)
        End If
    End Sub

    Private Sub ucParkerPosition_MouseLeave(sender As Object, e As Input.MouseEventArgs) Handles Me.MouseLeave
        ' Undoes the +10000 applied on enter, so a hovered marker is drawn above the others only
        ' while hovered.
        Marker.ZIndex -= 10000
        PopUp.IsOpen = False
    End Sub

    Private Sub ucParkerPosition_MouseEnter(sender As Object, e As Input.MouseEventArgs) Handles Me.MouseEnter
        Marker.ZIndex += 10000
        PopUp.IsOpen = True
    End Sub
End Class
