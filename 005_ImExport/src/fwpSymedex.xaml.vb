' Dialog whose close button returns False and whose report button returns True to ShowDialog.
Imports System.Windows

Public Class fwpSymedex
    Private Sub btClose_Click(sender As Object, e As RoutedEventArgs) Handles btClose.Click
        Me.DialogResult = False
    End Sub

    Private Sub btMelden_Click(sender As Object, e As RoutedEventArgs) Handles btMelden.Click
        Me.DialogResult = True
    End Sub
End Class
