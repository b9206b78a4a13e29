' OK and Cancel set DialogResult, which ends ShowDialog with that value. The partner button
' forwards to OnPartner of the VMZuAbgang held in DataContext.
Imports System.Windows

''' <summary>
''' Interaktionslogik für fwpZuAbgang.xaml
''' </summary>
Partial Public Class fwpZuAbgang
    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        DialogResult = False
    End Sub

    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        DialogResult = True
    End Sub

    Private Sub btPartner_Click(sender As Object, e As RoutedEventArgs) Handles btPartner.Click
        Dim vm As Betriebsmittel.VMZuAbgang = TryCast(DataContext, Betriebsmittel.VMZuAbgang)
        vm.OnPartner()
    End Sub

End Class
