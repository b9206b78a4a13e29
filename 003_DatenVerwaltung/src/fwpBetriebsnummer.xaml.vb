' OK and Cancel set DialogResult, which closes the modally shown dialog and reports the user's
' choice.
Imports System.Windows
Imports System.Windows.Controls

Public Class fwpBetriebsnummer
    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        Me.DialogResult = True
    End Sub

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        Me.DialogResult = False
    End Sub

End Class
