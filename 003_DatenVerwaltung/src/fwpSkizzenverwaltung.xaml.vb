' Code-behind for a window whose only handled button closes it.
Imports System.Windows

Public Class fwpSkizzenverwaltung
    Private Sub btClose_Click(sender As Object, e As RoutedEventArgs) Handles btClose.Click
        Me.Close()
    End Sub
End Class
