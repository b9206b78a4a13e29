' Code-behind for the Gemarkung dialog: OK sets DialogResult True, and Cancel sets it False.
Imports System.Windows

Public Class fwpGemarkung
    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        DialogResult = True
    End Sub

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        DialogResult = False
    End Sub

End Class
