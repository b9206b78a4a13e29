' Code-behind for the plot dialog. OK and Cancel set DialogResult. The two "new" buttons call
' through the VMFlurstueck in DataContext to its Parent, so that view model and its Parent must be
' set before the dialog is shown.
Imports System.Windows

Public Class fwpFlurstück

    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        DialogResult = True
    End Sub

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        DialogResult = False
    End Sub

    Private Sub btNeuGemarkung_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btNeuGemarkung.Click
        Dim VM As VMFlurstueck = TryCast(Me.DataContext, VMFlurstueck)
        VM.Parent.OnGemarkungEdit(Nothing)
    End Sub

    Private Sub btNeuEigentümer_Click(sender As Object, e As RoutedEventArgs) Handles btNeuEigentümer.Click
        Dim VM As VMFlurstueck = TryCast(Me.DataContext, VMFlurstueck)
        VM.Parent.OnEigentümerEdit(Nothing)
    End Sub
End Class
