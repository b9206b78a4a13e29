' Code-behind for a modal dialog: OK returns DialogResult True and Cancel returns False.
Imports System.Windows

Public Class fwpEigentümer
    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        DialogResult = True
    End Sub

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        DialogResult = False
    End Sub
End Class
