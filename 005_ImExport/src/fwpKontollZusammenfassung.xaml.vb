' Dialog code-behind: cancel closes with DialogResult False, and DoppelClick calls OnDoppelKlick
' on the VmKontrollZusammenfassung data context.
Imports System.Windows
Public Class fwpKontollZusammenfassung


    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click


        DialogResult = False
    End Sub


    Private Sub DoppelClick()

        Dim ZItem As VmKontrollZusammenfassung = TryCast(DataContext, VmKontrollZusammenfassung)
        ZItem.OnDoppelKlick()

    End Sub

End Class
