' Closes the dialog by setting DialogResult, True for OK and False for Cancel, which ShowDialog
' returns to its caller.
Imports System.Windows

Public Class fwpDungWaehlen
    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        DialogResult = False
    End Sub

    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        DialogResult = True
    End Sub
End Class
