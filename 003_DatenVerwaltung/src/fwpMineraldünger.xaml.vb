' Ends the dialog with DialogResult True on OK and False on Cancel, and ShowDialog returns that
' value to the caller.
Imports System.Windows

''' <summary>
''' Interaktionslogik für fwpMineraldünger.xaml
''' </summary>
Public Class fwpMineraldünger

    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        DialogResult = True
    End Sub

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        DialogResult = False
    End Sub

End Class
