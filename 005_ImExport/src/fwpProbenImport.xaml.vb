Imports System.Windows

Public Class fwpProbenImport
    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        DialogResult = True
    End Sub

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        DialogResult = False
    End Sub

    ''' <summary>True when the user asks to read the file again with the universal column mapping.</summary>
    Public Property Reload As Boolean

    Private Sub btReload_Click(sender As Object, e As RoutedEventArgs) Handles btReload.Click
        Reload = True
        DialogResult = False
    End Sub
End Class
