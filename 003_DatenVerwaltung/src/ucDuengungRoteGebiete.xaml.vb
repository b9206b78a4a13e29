' Passes the OK and Cancel clicks to the RoteGebieteVerwalten bound as DataContext, which saves or
' closes, so the control itself keeps no state.
Imports System.Windows
Imports DatenVerwaltung.Duengebedarf

Public Class ucDuengungRoteGebiete

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        Dim vm = TryCast(DataContext, RoteGebieteVerwalten)
        vm.Close()
    End Sub

    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        Dim vm = TryCast(DataContext, RoteGebieteVerwalten)
        vm.Speichern()
    End Sub


End Class
