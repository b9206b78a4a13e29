' Answers a modal ShowDialog call: OK yields True, Cancel yields False, and either button closes
' the window.
Imports System.Windows

Public Class fwpDialogContainer

    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        Me.DialogResult = True
    End Sub

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        Me.DialogResult = False
    End Sub
End Class
