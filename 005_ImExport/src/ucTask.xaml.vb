' Code-behind for a task control that hands delete actions to the TSKinfo in its DataContext: the
' routed command passes a Guid, the button passes none.
Imports System.Windows
Imports System.Windows.Automation.Peers
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Public Class ucTask
    Public Sub OnSchlagDelete(sender As Object, args As ExecutedRoutedEventArgs)
        Dim vm As ISOXML.Lesen.TSKinfo = TryCast(DataContext, ISOXML.Lesen.TSKinfo)
        ' The command parameter must be a boxed Guid.
        vm.OnSchlagDelete(CType(args.Parameter, Guid))
    End Sub
    Private Sub btDelete_Click(sender As Object, e As RoutedEventArgs) Handles btDelete.Click
        Dim vm As ISOXML.Lesen.TSKinfo = TryCast(DataContext, ISOXML.Lesen.TSKinfo)
        vm.OnTSKpartDelete()

    End Sub


End Class
