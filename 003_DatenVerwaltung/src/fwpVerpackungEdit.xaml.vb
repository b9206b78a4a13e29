' OK and Cancel set DialogResult, which closes the modal dialog and returns True or False to the
' ShowDialog caller.
Imports System.Windows

Public Class fwpVerpackungEdit

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        DialogResult = False
    End Sub

    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        DialogResult = True
    End Sub
End Class
