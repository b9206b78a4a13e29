' Code-behind of the inflow/outflow dialog: OK and Cancel end it through DialogResult, and the
' partner button calls the vmZuAbgang held in DataContext.
Imports System.Windows

Public Class fwpMaterialZuAbgang

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        Me.DialogResult = False
    End Sub

    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        Me.DialogResult = True
    End Sub

    Private Sub btPartner_Click(sender As Object, e As RoutedEventArgs) Handles btPartner.Click
        Dim vm = TryCast(DataContext, Biogas.vmZuAbgang)

        vm.OnPartnerVerwaltung()
    End Sub
End Class
