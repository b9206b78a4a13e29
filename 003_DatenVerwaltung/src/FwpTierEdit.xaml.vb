' Closes the dialog through DialogResult: OK reports True to the caller, Cancel reports False.
Imports System.Windows
Public Class fwpTierEdit
    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        DialogResult = False
    End Sub

    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        DialogResult = True
    End Sub
End Class
