' Setting DialogResult to False closes the dialog and makes ShowDialog return False.
Imports System.Windows

Public Class fwpError401
    Private Sub btClose_Click(sender As Object, e As RoutedEventArgs) Handles btClose.Click
        DialogResult = False
    End Sub
End Class
