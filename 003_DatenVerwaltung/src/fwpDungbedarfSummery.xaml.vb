' Closes the window directly with Close when btClose is clicked, without setting DialogResult.
Imports System.Windows

Public Class fwpDungbedarfSummery

    Private Sub btClose_Click(sender As Object, e As RoutedEventArgs) Handles btClose.Click
        Close()
    End Sub
End Class
