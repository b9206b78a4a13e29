' WPF user control used as the visual of a GMap marker. The constructor keeps the parent ucMapView
' and the marker, and builds a popup with a styled label that shows Name at the mouse position.
' Hovering raises the marker's ZIndex by 10000 and opens the popup, and leaving undoes both, so
' the two handlers must stay paired. Pressing the left button captures the mouse. Moving while
' captured converts the pointer position on the parent's mapControl into latitude and longitude
' and moves the marker there. Releasing the button frees the capture.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input

Partial Public Class ucMarker
	Inherits UserControl

	Public Sub New(ByVal PWindow As ucMapView, ByVal Marker As GMap.NET.WindowsPresentation.GMapMarker, ByVal Name As String)
		InitializeComponent()
		ParentWindow = PWindow
		Me.Marker = Marker
		PopUp = New Primitives.Popup()
		Label = New Label()
		PopUp.Placement = PlacementMode.Mouse
		Label.Background = Media.Brushes.Blue
		Label.Foreground = Media.Brushes.White
		Label.BorderBrush = Media.Brushes.Yellow
		Label.BorderThickness = New Thickness(1)
		Label.Padding = New Thickness(4)
		Label.FontSize = 20

		Label.Content = Name
		PopUp.Child = Label
	End Sub

	Public Property PopUp As Primitives.Popup
	Public Property Label As Label
	Public Property Marker As GMap.NET.WindowsPresentation.GMapMarker

	Public Property ParentWindow As ucMapView
	Private Sub ucParkerPosition_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
		' Freezing makes the icon image unmodifiable, so WPF can share it and skip change
		' tracking.
		If Me.MarkerIcon.Source.CanFreeze Then Me.MarkerIcon.Source.Freeze()
	End Sub

	Private Sub ucParkerPosition_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles Me.SizeChanged
		' Shifts the control left by half its width and up by its full height, so its bottom
		' centre, the pin tip, sits on the marker position.
		Marker.Offset = New Point(-e.NewSize.Width / 2, -e.NewSize.Height)
	End Sub

	Private Sub ucParkerPosition_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
		If (e.LeftButton = MouseButtonState.Pressed And Me.IsMouseCaptured) Then
			' The position is taken relative to the map control because FromLocalToLatLng expects
			' map-local pixels; CInt rounds it to whole pixels.
			Dim p = e.GetPosition(ParentWindow.mapControl)
			Marker.Position = ParentWindow.mapControl.FromLocalToLatLng(CInt(p.X), CInt(p.Y))
		End If
	End Sub

	Private Sub ucParkerPosition_MouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs) Handles Me.MouseLeftButtonDown
		If Not Me.IsMouseCaptured Then Mouse.Capture(Me)
	End Sub

	Private Sub ucParkerPosition_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles Me.MouseLeftButtonUp
		If Me.IsMouseCaptured Then Mouse.Capture(Nothing)
	End Sub

	Private Sub ucParkerPosition_MouseLeave(sender As Object, e As Input.MouseEventArgs) Handles Me.MouseLeave
		Marker.ZIndex -= 10000
		PopUp.IsOpen = False
	End Sub

	Private Sub ucParkerPosition_MouseEnter(sender As Object, e As Input.MouseEventArgs) Handles Me.MouseEnter
		Marker.ZIndex += 10000
		PopUp.IsOpen = True
	End Sub
End Class
