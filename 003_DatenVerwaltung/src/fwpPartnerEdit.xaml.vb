' The buttons set DialogResult to True or False, which closes the dialog and reports the choice.
Imports System.Windows

Public Class fwpPartnerEdit

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        Me.DialogResult = False
    End Sub

    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        Me.DialogResult = True
    End Sub
End Class
