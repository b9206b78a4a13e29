' Code-behind that passes the control's list commands and button clicks on to the view model in
' DataContext. Command handlers first store the command parameter as the current entry on the view
' model, then call its edit or delete method. The add buttons call edit methods with True and do
' not set an entry.
Imports System.Windows
Imports System.Windows.Input
Imports Datenmodel
Imports Datenmodel.Buchen
Imports DatenVewaltung
Imports IXRIRIO.Extensions.VB
Imports IXRIRIO.Interfaces
Imports MapViewer

Partial Public Class ucBEv2

    ''' <summary>
    ''' The parameter must be stored before OnListItemEdit, so the view model edits the clicked row
    ''' and not one set earlier.
    ''' </summary>
    Public Sub OnItemEdit(sender As Object, args As ExecutedRoutedEventArgs)
        Dim vm = TryCast(Me.DataContext, vmBE)
        vm.AkutellesListenMittel = args.Parameter
        vm.OnListItemEdit(False)
    End Sub

    Public Sub OnItemDelete(sender As Object, args As ExecutedRoutedEventArgs)
        Dim vm = TryCast(Me.DataContext, vmBE)
        vm.AkutellesListenMittel = args.Parameter
        vm.OnListItemDelete()
    End Sub

    ''' <summary>
    ''' Unlike OnItemEdit, this sets no entry, so it edits whatever AkutellesListenMittel already
    ''' holds.
    ''' </summary>
    Public Sub DoppelClick()
        Dim vm = TryCast(Me.DataContext, vmBE)
        vm.OnListItemEdit(False)
    End Sub

    Private Sub btNewSorte_Click(sender As Object, e As RoutedEventArgs) Handles btNewSorte.Click
        Dim DtMaster As DetailMaster
        ' Here DataContext is read as DetailMaster rather than vmBE, so it must be both for every
        ' handler to reach its target.
        DtMaster = TryCast(Me.DataContext, DetailMaster)
        DtMaster.OnDatenVerwalten(BuchungsBereich.Bestellung)
    End Sub

    Private Sub btAddBeize_Click(sender As Object, e As RoutedEventArgs) Handles btAddBeize.Click
        Dim vm = TryCast(Me.DataContext, vmBE)
        vm.OnBeizeEdit(True)
    End Sub

    Private Sub btAddSorte_Click(sender As Object, e As RoutedEventArgs) Handles btAddSorte.Click
        Dim vm = TryCast(Me.DataContext, vmBE)
        vm.OnAddSorte()
    End Sub

    Public Sub OnItem2Delete(sender As Object, args As ExecutedRoutedEventArgs)
        Dim vm = TryCast(Me.DataContext, vmBE)
        ' The row goes into AktuelleSortenDaten, a different property from the one OnItemEdit and
        ' OnItemDelete set.
        vm.AktuelleSortenDaten = args.Parameter
        vm.OnDelteSorte()
    End Sub

    Private Sub btAddGran_Click(sender As Object, e As RoutedEventArgs) Handles btAddGran.Click
        'Hier die Änderung des Mittels aufrufen!
        Dim vm = TryCast(Me.DataContext, vmBE)
        vm.OnGranulatEdit(True)
    End Sub

    Private Sub btAddMD_Click(sender As Object, e As RoutedEventArgs) Handles btAddMD.Click
        Dim vm = TryCast(Me.DataContext, vmBE)
        vm.OnMDEdit(True)
    End Sub

    Private Sub btNewZF_Click(sender As Object, e As RoutedEventArgs) Handles btNewZF.Click
        Dim DtMaster As DetailMaster
        DtMaster = TryCast(Me.DataContext, DetailMaster)
        DtMaster.OnDatenVerwalten(BuchungsBereich.Zwischenfrucht)
    End Sub

End Class
