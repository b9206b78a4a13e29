' Passes the btOptimieren click to OnOptimeren on the VmRoterSchlag set as DataContext.
Imports System.Windows

Public Class ucRoterSchlag

    Private Sub btOptimieren_Click(sender As Object, e As RoutedEventArgs) Handles btOptimieren.Click
        Dim vm = TryCast(DataContext, Duengebedarf.VmRoterSchlag)
        vm.OnOptimeren()
    End Sub
End Class
