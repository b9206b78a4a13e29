' Code-behind that forwards item edits and new-item requests to OnEigenmaerial of the StoffStromVW
' in DataContext. Edits pass the item with False; new entries pass Nothing with True.
Imports System.Windows
Imports System.Windows.Controls.Primitives

Public Class ucStoffstromEigenmaterial

    Private Sub OnItemEdit(sender As Object, args As Input.ExecutedRoutedEventArgs)
        Dim vm As StoffStrom.StoffStromVW = TryCast(DataContext, StoffStrom.StoffStromVW)
        vm.OnEigenmaerial(args.Parameter, False)
    End Sub

    Private Sub btNew_Click(sender As Object, e As RoutedEventArgs) Handles btNew.Click
        Dim vm As StoffStrom.StoffStromVW = TryCast(DataContext, StoffStrom.StoffStromVW)
        vm.OnEigenmaerial(Nothing, True)

    End Sub
End Class
