' Water dialog code-behind: OK or Cancel sets DialogResult, which closes the window and becomes
' ShowDialog's return value.
Imports System.Windows

Public Class fwpWasser
    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        DialogResult = True
    End Sub

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        DialogResult = False
    End Sub
End Class
