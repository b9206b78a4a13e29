' Closes the sketch-name dialog with a DialogResult of True on OK and False on Cancel.
Imports System.Windows

Public Class fwpSkizzenname
    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        Me.DialogResult = False
    End Sub

    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        Me.DialogResult = True
    End Sub
End Class
