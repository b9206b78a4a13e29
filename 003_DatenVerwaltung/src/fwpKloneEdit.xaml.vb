' Closes the clone edit dialog, turning OK or Cancel into the ShowDialog result.
Imports System.Windows

Public Class fwpKloneEdit
    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        DialogResult = False
    End Sub

    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        DialogResult = True
    End Sub
End Class
