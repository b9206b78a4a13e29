' Its single button closes the modal window, so ShowDialog returns False.
Imports System.Windows

Public Class fwpContainerWindow

    Private Sub btClose_Click(sender As Object, e As RoutedEventArgs) Handles btClose.Click
        ' Throws if the window was opened with Show rather than ShowDialog.
        Me.DialogResult = False
    End Sub
End Class
