' Ends the material edit dialog, with OK and Cancel becoming ShowDialog's True or False result.
Imports System.Windows

Public Class fwpMaterialEdit

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        DialogResult = False
    End Sub

    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        DialogResult = True
    End Sub
End Class
