' OK closes the dialog with DialogResult True and Cancel with False, which the caller reads from
' ShowDialog.
Imports System.Windows
Imports System.Windows.Controls

Public Class fwpWeiterNutzungSammel

    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        Me.DialogResult = True
    End Sub

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        Me.DialogResult = False
    End Sub
End Class
