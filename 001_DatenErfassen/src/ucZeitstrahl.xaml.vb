' Forwards user input from a timeline control to the ZeitStrahl object of a SchlagBuchungen data
' context. Buttons change its ZoomLevel or move ScrolPos by one DayWidth, and a mouse drag over
' lstMonate moves ScrolPos by whole days. Size events keep ScrollWidth and ListWidth in step with
' the layout. A new data context hands this control to the ZeitStrahl through SetUControl. Every
' scroll clears ZielDatum.
Imports System.Windows.Controls.Primitives

Public Class ucZeitstrahl

    ''' <summary>
    ''' Press position on lstMonate; MouseUp acts only while it is set, then resets it, so a release
    ''' without a press here is ignored.
    ''' </summary>
    Private DownPos As Point?

    Private Sub btGroesser_Click(sender As Object, e As RoutedEventArgs) Handles btGroesser.Click
        Dim Ftgb As SchlagBuchungen = TryCast(DataContext, SchlagBuchungen)

        ' Steps down by 0.1 only while above 0.3, so repeated clicks stop near 0.3.
        If Ftgb.ZeitStrahl.ZoomLevel > 0.3 Then
            Ftgb.ZeitStrahl.ZoomLevel -= 0.1
        End If

    End Sub
    Private Sub btKleiner_Click(sender As Object, e As RoutedEventArgs) Handles btKleiner.Click
        Dim Ftgb As SchlagBuchungen = TryCast(DataContext, SchlagBuchungen)

        ' Counterpart of the lower bound: steps up only while below 1.5.
        If Ftgb.ZeitStrahl.ZoomLevel < 1.5 Then
            Ftgb.ZeitStrahl.ZoomLevel += 0.1
        End If

    End Sub

    Private Sub ucZeitstrahl_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        Dim Ftgb As SchlagBuchungen = TryCast(DataContext, SchlagBuchungen)

        If Not Ftgb Is Nothing Then
            Ftgb.ZeitStrahl.SetUControl(Me)
        End If

    End Sub

    Private Sub scroVDatum_Loaded(sender As Object, e As RoutedEventArgs) Handles scroVDatum.Loaded, scroVDatum.SizeChanged
        Dim Ftgb As SchlagBuchungen = TryCast(DataContext, SchlagBuchungen)
        Dim scr As ScrollViewer = CType(sender, ScrollViewer)

        If Not Ftgb Is Nothing Then
            ' Runs on load and after every resize, so the timeline always knows the visible
            ' viewport width.
            Ftgb.ZeitStrahl.ScrollWidth = scr.ViewportWidth
        End If
    End Sub
    Private Sub btVor_Click(sender As Object, e As RoutedEventArgs) Handles btVor.Click
        Dim Ftgb As SchlagBuchungen = TryCast(DataContext, SchlagBuchungen)

        Ftgb.ZeitStrahl.ScrolPos += Ftgb.ZeitStrahl.DayWidth
        Ftgb.ZeitStrahl.ZielDatum = Nothing
    End Sub
    Private Sub btZurueck_Click(sender As Object, e As RoutedEventArgs) Handles btZurueck.Click
        Dim Ftgb As SchlagBuchungen = TryCast(DataContext, SchlagBuchungen)

        Ftgb.ZeitStrahl.ScrolPos -= Ftgb.ZeitStrahl.DayWidth
        Ftgb.ZeitStrahl.ZielDatum = Nothing


    End Sub

    Private Sub lstSchlag_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles lstSchlag.SizeChanged
        Dim Ftgb As SchlagBuchungen = TryCast(DataContext, SchlagBuchungen)
        Dim lVie As ListBox = CType(sender, ListBox)

        If Not Ftgb Is Nothing Then
            Ftgb.ZeitStrahl.ListWidth = lVie.ActualWidth - 20
        End If
    End Sub

    Private Sub lstMonate_MouseDown(sender As Object, e As Input.MouseButtonEventArgs) Handles lstMonate.MouseDown
        DownPos = e.GetPosition(lstMonate)

    End Sub
    Private Sub lstMonate_MouseUp(sender As Object, e As Input.MouseButtonEventArgs) Handles lstMonate.MouseUp
        If DownPos.HasValue Then
            Dim Ftgb As SchlagBuchungen = TryCast(DataContext, SchlagBuchungen)
            Dim UpPos = e.GetPosition(lstMonate)
            ' Dragging left gives a positive day count. CInt rounds half to even, e.g. 250 px with
            ' DayWidth 100 gives 2.5, rounded to 2, so ScrolPos grows by 200.
            Dim Offs = (DownPos.Value.X - UpPos.X) / Ftgb.ZeitStrahl.DayWidth
            Ftgb.ZeitStrahl.ScrolPos += CInt(Offs) * (Ftgb.ZeitStrahl.DayWidth)
            Ftgb.ZeitStrahl.ZielDatum = Nothing
            lstMonate.Cursor = Cursors.ScrollWE
            DownPos = Nothing
        End If
    End Sub

End Class
