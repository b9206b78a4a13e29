' Closes the dialog by setting DialogResult to True on OK and False on Cancel.
Imports System.Windows
Public Class fwpERdetail
    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        Me.DialogResult = True
    End Sub

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        Me.DialogResult = False
    End Sub
End Class
