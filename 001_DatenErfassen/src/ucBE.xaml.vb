' Passes user actions from the view to its view model. Command handlers copy the command parameter
' into the view model's current item and then call its edit or delete method. Most button clicks
' call vmBE methods directly. The two "new" buttons instead treat DataContext as DetailMaster and
' pass a BuchungsBereich to pick the data area.
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Datenmodel.Buchen
Imports Datenmodel.Produktion
Public Class ucBE

    Public Sub OnItemEdit(sender As Object, args As ExecutedRoutedEventArgs)
        Dim vm = TryCast(DataContext, vmBE)
        ' Set the current item first, because OnBeizeEdit works on AktuelleBeize. A parameter that
        ' is not a PsDetail makes CType throw.
        vm.AktuelleBeize = CType(args.Parameter, PsDetail)
        vm.OnBeizeEdit(False)
    End Sub
    Public Sub OnItemDelete(sender As Object, args As ExecutedRoutedEventArgs)
        Dim vm = TryCast(DataContext, vmBE)
        vm.AktuelleBeize = CType(args.Parameter, PsDetail)
        vm.OnBeizeDelete()
    End Sub
    ''' <summary>
    ''' AktuelleBeize is not changed here, so the edit applies to whatever item is already current.
    ''' </summary>
    Public Sub DoppelClick()

        Dim vm = TryCast(DataContext, vmBE)
        vm.OnBeizeEdit(False)
    End Sub

    Private Sub btNewSorte_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btNewSorte.Click
        Dim vm = TryCast(DataContext, DetailMaster)
        vm.OnDatenVerwalten(BuchungsBereich.Bestellung)
    End Sub

    Private Sub btAddBeize_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btAddBeize.Click
        Dim vm = TryCast(DataContext, vmBE)
        ' Passes True, where the edit paths pass False.
        vm.OnBeizeEdit(True)
    End Sub

    Private Sub btAddSorte_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btAddSorte.Click
        Dim vm = TryCast(DataContext, vmBE)
        vm.OnAddSorte()
    End Sub

    Public Sub OnItem2Delete(sender As Object, args As ExecutedRoutedEventArgs)
        Dim vm = TryCast(DataContext, vmBE)
        ' The order matters here too: OnDelteSorte acts on AktuelleSortenDaten, so it must be set
        ' first.
        vm.AktuelleSortenDaten = CType(args.Parameter, VmSorteBestellung)
        vm.OnDelteSorte()
    End Sub

    Private Sub btNewZF_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btNewZF.Click
        Dim vm = TryCast(DataContext, DetailMaster)
        vm.OnDatenVerwalten(BuchungsBereich.Zwischenfrucht)
    End Sub
End Class
