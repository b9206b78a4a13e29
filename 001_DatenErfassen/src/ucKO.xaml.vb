' Forwards edit, delete and new-item actions from this view to its vmKO data context; edit and
' delete first make the command parameter the current control entry.
Imports System.Windows
Imports Datenmodel.Buchen
Public Class ucKO
    'command Handler
    Public Sub OnItemEdit(sender As Object, args As System.Windows.Input.ExecutedRoutedEventArgs)
        Dim vm = TryCast(DataContext, vmKO)
        vm.AktuelleKontrolle = CType(args.Parameter, KoDetail)
        vm.OnItemEdit(False)
    End Sub

    Public Sub OnItemDelete(sender As Object, args As System.Windows.Input.ExecutedRoutedEventArgs)
        Dim vm = TryCast(DataContext, vmKO)
        vm.AktuelleKontrolle = CType(args.Parameter, KoDetail)
        vm.OnItemDelete()
    End Sub

    'code-behind
    Private Sub btNeu_Click(sender As Object, e As RoutedEventArgs) Handles btNeu.Click
        Dim vm = TryCast(DataContext, vmKO)
        ' Passes True where the edit command handler passes False, which separates creating a new
        ' entry from editing the selected one.
        vm.OnItemEdit(True)
    End Sub


End Class
