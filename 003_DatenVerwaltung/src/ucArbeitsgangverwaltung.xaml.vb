' Code-behind that passes edit, delete and new commands from the view to the ArbeitsgangVerwaltung
' set as DataContext. Edit and new go through its OnEdit, while delete looks the item up by the
' command parameter, calls Delete on it directly and does nothing when no element matches.
Partial Public Class ucArbeitsgangverwaltung


    Public Sub OnItemEdit(sender As Object, args As System.Windows.Input.ExecutedRoutedEventArgs)
        Dim VM As DatenVerwaltung.ArbeitsgangVerwaltung = TryCast(Me.DataContext, DatenVerwaltung.ArbeitsgangVerwaltung)
        VM.OnEdit(args.Parameter, False)
    End Sub

    Public Sub OnItemDelete(sender As Object, args As System.Windows.Input.ExecutedRoutedEventArgs)
        Dim VM As DatenVerwaltung.ArbeitsgangVerwaltung = TryCast(Me.DataContext, DatenVerwaltung.ArbeitsgangVerwaltung)
        Dim A = VM.DModell.Grunddaten.Arbeitsgaenge.GetElement(args.Parameter)
        If A Is Nothing Then Return
        A.Delete()
    End Sub

    Private Sub btNew_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btNew.Click
        Dim VM As DatenVerwaltung.ArbeitsgangVerwaltung = TryCast(Me.DataContext, DatenVerwaltung.ArbeitsgangVerwaltung)
        VM.OnEdit(Nothing, True)
    End Sub
End Class
