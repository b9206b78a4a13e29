' A dialog for entering a name: OK or Cancel set DialogResult to true or false.
Imports System.Windows
Imports System.Windows.Controls

Public Class fwpVorlagenname


    Private Sub txName_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txName.TextChanged
        ' "abc" enables OK; two characters or fewer, including empty text, disable it.
        If txName.Text.Length > 2 Then btOK.IsEnabled = true Else btOK.IsEnabled = false
    End Sub

    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        Me.DialogResult = true
    End Sub

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        Me.DialogResult = false
    End Sub
End Class
