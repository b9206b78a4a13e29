Imports System.Windows

Public Class fwpConnectToFADE
    Private Sub btClose_Click(sender As Object, e As RoutedEventArgs) Handles btClose.Click
        Me.DialogResult = False
    End Sub

    Private Sub btOnbording_Click(sender As Object, e As RoutedEventArgs) Handles btOnbording.Click
        ' DataContext must be a FADEeinrichten; the dialog closes with True only once onboarding
        ' made the connection, otherwise it stays open with the portal's message.
        Dim cl As FADE.FADEeinrichten = TryCast(Me.DataContext, FADE.FADEeinrichten)
        cl.OnOnbording()
        If cl.Client.Verbindung IsNot Nothing Then Me.DialogResult = True
    End Sub
End Class
