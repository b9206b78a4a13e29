' Code-behind that routes UI actions to the vmPS data context. The edit and delete commands first
' store their parameter in AktuellesMittel and then call the matching handler. Button clicks call
' the creation and template methods directly.
Imports Datenmodel.Buchen

Public Class ucPS

    Public Sub OnItemEdit(sender As Object, args As Windows.Input.ExecutedRoutedEventArgs)
        ' Only a BuchungsDetailElementMaster parameter is edited, and any other parameter is
        ' ignored.
        If TypeOf args.Parameter Is BuchungsDetailElementMaster Then
            Dim vm As vmPS = TryCast(Me.DataContext, vmPS)
            vm.AktuellesMittel = CType(args.Parameter, BuchungsDetailElementMaster)
            vm.OnMittelEdit()
        End If
    End Sub

    Public Sub OnItemDelete(sender As Object, args As Windows.Input.ExecutedRoutedEventArgs)
        Dim vm As vmPS = TryCast(Me.DataContext, vmPS)
        ' Stores the command's item as AktuellesMittel before calling OnMittelDelete, in the same
        ' order as the edit handler.
        vm.AktuellesMittel = CType(args.Parameter, BuchungsDetailElementMaster)
        vm.OnMittelDelete()
    End Sub

    Private Sub btNewPSM_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btNewPSM.Click
        Dim vm As vmPS = TryCast(Me.DataContext, vmPS)
        ' btNewPSM and btNewBD both pass True to their edit methods.
        vm.OnPSmittelEdit(True)
    End Sub

    Private Sub btNewBD_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btNewBD.Click
        Dim vm As vmPS = TryCast(Me.DataContext, vmPS)
        vm.OnBlattdüngerEdit(True)
    End Sub

    Private Sub btVorlageErstellen_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btVorlageErstellen.Click
        Dim vm As vmPS = TryCast(Me.DataContext, vmPS)
        vm.OnVorlageErstellen()
    End Sub

    Private Sub btVorlageVerwenden_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btVorlageVerwenden.Click
        Dim vm As vmPS = TryCast(Me.DataContext, vmPS)
        vm.OnVorlageWaehlen()
    End Sub
End Class
