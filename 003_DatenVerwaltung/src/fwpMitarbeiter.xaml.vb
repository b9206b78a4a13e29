' Dialog code-behind: OK and Cancel close the window via DialogResult (True or False), and the
' password button hands off to the view model.
Imports System.Windows
Imports DatenVerwaltung.MitarbeiterVerwaltung

Public Class fwpMitarbeiter

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        Me.DialogResult = False
    End Sub

    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        Me.DialogResult = True
    End Sub

    Private Sub btPWD_Click(sender As Object, e As RoutedEventArgs) Handles btPWD.Click
        ' The DataContext must be a vmMitarbeiter; the password change runs there.
        Dim pVM As vmMitarbeiter = TryCast(DataContext, vmMitarbeiter)
        pVM.OnPasswortÄndern()


    End Sub
End Class
