Imports System.Windows

Public Class fwpConnectToFADE
    Private Sub btClose_Click(sender As Object, e As RoutedEventArgs) Handles btClose.Click
        Me.DialogResult = False
    End Sub

    Private Sub btOnbording_Click(sender As Object, e As RoutedEventArgs) Handles btOnbording.Click
        ' DataContext must be a FADEeinrichten; onboarding runs before the dialog closes with
        ' True.
        Dim cl As FADE.FADEeinrichten = TryCast(Me.DataContext, FADE.FADEeinrichten)
        cl.OnOnbording()
        Me.DialogResult = True
    End Sub
End Class
