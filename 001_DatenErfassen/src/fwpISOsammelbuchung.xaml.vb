' Dialog code-behind in which OK sets DialogResult to True and Cancel to False, which closes a
' window opened with ShowDialog.
Imports System.Windows

Public Class fwpISOsammelbuchung
    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        Me.DialogResult = False
    End Sub


    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        Me.DialogResult = True
    End Sub
End Class
