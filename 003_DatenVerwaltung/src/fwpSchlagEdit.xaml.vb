' Relays button clicks and routed-command executions from this window to the VMSchlag in
' DataContext, which does the actual work. Item commands carry the affected Satz or assignment as
' their command parameter, and some buttons pass Nothing to the same edit methods. OK and Cancel
' only set DialogResult.
Imports System.Windows
Imports System.Windows.Input
Imports Datenmodel.GrundDaten.Saetze

Public Class fwpSchlagEdit

  Public Sub New()

    ' This call is required by the designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.

  End Sub

  ''' <summary>
  ''' Executed handler of a routed command: the command parameter is cast to Satz and stored as
  ''' AktuellerSatz before editing, so the view model's current record matches it.
  ''' </summary>
  Sub OnItemEdit(sender As Object, args As ExecutedRoutedEventArgs)
    Dim _vm As VMSchlag = TryCast(Me.DataContext, VMSchlag)
    _vm.AktuellerSatz = CType(args.Parameter, Satz)
    _vm.OnObstSorteEdit(_vm.AktuellerSatz)
  End Sub

  ''' <summary>
  ''' Sets AktuellerSatz first, as OnItemEdit does, before deleting that Satz.
  ''' </summary>
  Sub OnItemDelete(sender As Object, args As ExecutedRoutedEventArgs)
    Dim _vm As VMSchlag = TryCast(Me.DataContext, VMSchlag)
    _vm.AktuellerSatz = CType(args.Parameter, Satz)
    _vm.OnObstSorteDelete(_vm.AktuellerSatz)
  End Sub

  ''' <summary>
  ''' Assignment rows leave AktuellerSatz untouched and pass the cast parameter straight on.
  ''' </summary>
  Sub OnItem2Edit(sender As Object, args As ExecutedRoutedEventArgs)
    Dim _vm As VMSchlag = TryCast(Me.DataContext, VMSchlag)
    _vm.OnFlurstückEdit(CType(args.Parameter, Datenmodel.GrundDaten.SchlagFlurstueckeZuOrdnungen.SchlagFlurstueckZuordnung))
  End Sub

  Sub OnItem2Delete(sender As Object, args As ExecutedRoutedEventArgs)
    Dim _vm As VMSchlag = TryCast(Me.DataContext, VMSchlag)
    _vm.OnFlurstückDelete(CType(args.Parameter, Datenmodel.GrundDaten.SchlagFlurstueckeZuOrdnungen.SchlagFlurstueckZuordnung))
  End Sub

  Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
    Me.DialogResult = False
  End Sub

  Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
    Me.DialogResult = True
  End Sub

  Private Sub btKulturen_Click(sender As Object, e As RoutedEventArgs) Handles btKulturen.Click
    Dim vm As VMSchlag = TryCast(Me.DataContext, VMSchlag)
    vm.OnNewKultur()
  End Sub

  Private Sub btFSNeu_Click(sender As Object, e As RoutedEventArgs) Handles btFSNeu.Click
    Dim vm As VMSchlag = TryCast(Me.DataContext, VMSchlag)
    ' Same method as OnItem2Edit, but given Nothing instead of an existing assignment.
    vm.OnFlurstückEdit(Nothing)
  End Sub

  Private Sub btNeuGemarkung_Click(sender As Object, e As RoutedEventArgs) Handles btNeuGemarkung.Click
    Dim vm As VMSchlag = TryCast(Me.DataContext, VMSchlag)
    vm.OnNewGemarkung()
  End Sub

  Private Sub btNeuSorte_Click(sender As Object, e As RoutedEventArgs) Handles btNeuSorte.Click
    Dim vm As VMSchlag = TryCast(Me.DataContext, VMSchlag)
    vm.OnObstSorteEdit(Nothing)
  End Sub

  Private Sub btRemoveSatz_Click(sender As Object, e As RoutedEventArgs) Handles btRemoveSatz.Click
    Dim vm As VMSchlag = TryCast(Me.DataContext, VMSchlag)
    ' OnRemoveSatz takes no argument, so the Satz it acts on comes from view-model state.
    vm.OnRemoveSatz()
  End Sub
End Class
