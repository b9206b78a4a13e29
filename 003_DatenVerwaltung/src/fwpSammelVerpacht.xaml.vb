' Returns True for OK and False for Cancel from ShowDialog, because assigning DialogResult also
' closes the window.
Imports System.Windows

Public Class fwpSammelVerpacht

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        Me.DialogResult = False
    End Sub

    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        Me.DialogResult = True
    End Sub
End Class
