' Dialog whose OK and Cancel buttons only return True or False to the ShowDialog caller.
Imports System.Windows

Public Class fwpListedarstellung
    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click

        Me.DialogResult = False
    End Sub

    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        Me.DialogResult = True
    End Sub

End Class
