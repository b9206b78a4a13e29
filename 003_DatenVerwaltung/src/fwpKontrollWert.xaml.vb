' OK and Cancel set DialogResult, which in WPF closes a window opened with ShowDialog and returns
' true or false.
Imports System.Windows

Public Class fwpKontrollWert
    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        DialogResult = True
    End Sub

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        DialogResult = False
    End Sub
End Class
