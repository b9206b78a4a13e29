' Reports the user's choice to the code that opened it with ShowDialog, and closes the window on
' either button.
Imports System.Windows

Public Class fwpSammelPachtDaten

    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        Me.DialogResult = True
    End Sub

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        Me.DialogResult = False
    End Sub
End Class
