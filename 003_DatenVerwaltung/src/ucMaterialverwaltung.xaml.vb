' Passes the edit, delete and new actions of the material list to the vmMaterialVerwaltung held in
' DataContext.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class ucMaterialverwaltung
    Inherits UserControl

    Public Sub OnEdit(sender As Object, args As ExecutedRoutedEventArgs)

        Dim vm = TryCast(DataContext, Biogas.vmMaterialVerwaltung)
        ' The row's command parameter becomes AktuellerWD before the call; editing passes False,
        ' while the new button passes True.
        vm.AktuellerWD = args.Parameter
        vm.OnItemEdit(False, vm.IstGaerrest)
    End Sub

    Public Sub OnDelete(sender As Object, args As ExecutedRoutedEventArgs)

        Dim vm = TryCast(DataContext, Biogas.vmMaterialVerwaltung)
        vm.AktuellerWD = args.Parameter
        vm.OnItemDelete()
    End Sub

    Private Sub btNew_Click(sender As Object, e As RoutedEventArgs) Handles btNew.Click
        Dim vm = TryCast(DataContext, Biogas.vmMaterialVerwaltung)

        vm.OnItemEdit(True, vm.IstGaerrest)
    End Sub
End Class
