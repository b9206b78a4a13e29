' Code-behind that forwards command and button events to the StoffStromVW held in DataContext.
' Every handler requires that DataContext type: otherwise TryCast yields Nothing and the call
' fails.
Imports System.Windows
Imports System.Windows.Controls.Primitives

Public Class ucStoffStrom

    Private Sub OnEdit(sender As Object, args As Input.ExecutedRoutedEventArgs)
        Dim vm As StoffStrom.StoffStromVW = TryCast(DataContext, StoffStrom.StoffStromVW)
        vm.OnStoffEdit(args.Parameter)
    End Sub

    Private Sub OnDelete(sender As Object, args As Input.ExecutedRoutedEventArgs)
        Dim vm As StoffStrom.StoffStromVW = TryCast(DataContext, StoffStrom.StoffStromVW)
        vm.OnSoffDelete(args.Parameter)
    End Sub

    Private Sub OnButtonClick(sender As Object, args As Input.ExecutedRoutedEventArgs)
        Dim vm As StoffStrom.StoffStromVW = TryCast(DataContext, StoffStrom.StoffStromVW)
        ' The command parameter must convert to an AufAbnahmeModi value, or the CType conversion
        ' throws.
        vm.OnNeuStoff(CType(args.Parameter, StoffStrom.AufAbnahmeModi))
    End Sub

    Private Sub btDruck_Click(sender As Object, e As RoutedEventArgs) Handles btDruck.Click
        Dim vm As StoffStrom.StoffStromVW = TryCast(DataContext, StoffStrom.StoffStromVW)
        vm.OnDruck()
    End Sub

    Private Sub btEigenmaterial_Click(sender As Object, e As RoutedEventArgs) Handles btEigenmaterial.Click
        Dim vm As StoffStrom.StoffStromVW = TryCast(DataContext, StoffStrom.StoffStromVW)
        ' Opens a modal container window owned by the view model's Owner and hosts the control
        ' returned by GetMaterialVerwaltung inside it.
        Dim W As New fwpContainerWindow With {.Owner = vm.Owner, .Title = "Eigenmaterial"}
        W.ChildContainer.Children.Add(vm.GetMaterialVerwaltung())
        W.ShowDialog()
    End Sub

End Class
