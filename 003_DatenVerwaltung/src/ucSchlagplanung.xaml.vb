' Routes the commands and buttons of the view to the AnbauVW held in DataContext. Item commands
' pass the routed command parameter, and the buttons pass fixed arguments or none. A tree
' selection sets the view model's AktuellerSchlag, so later actions in AnbauVW can use it.
Imports System.Windows
Imports System.Windows.Input
Imports DatenVerwaltung.Anbauplan

Public Class ucSchlagplanung


    Public Sub OnItemEdit(sender As Object, args As ExecutedRoutedEventArgs)
        Dim pVM As AnbauVW = TryCast(DataContext, AnbauVW)

        ' False is the same flag value the New Schlag button passes.
        pVM.OnAnbauEdit(args.Parameter, False)
    End Sub
    Public Sub OnItemDelete(sender As Object, args As ExecutedRoutedEventArgs)
        Dim pVM As AnbauVW = TryCast(DataContext, AnbauVW)

        pVM.OnAnbauDelete(args.Parameter)
    End Sub

    Public Sub OnItemInfo(sender As Object, args As ExecutedRoutedEventArgs)
        Dim pVM As AnbauVW = TryCast(DataContext, AnbauVW)

        pVM.OnInfo(args.Parameter)
    End Sub

    Private Sub tvSchläge_SelectedItemChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Object)) Handles tvSchläge.SelectedItemChanged
        Dim pVMClick As VMAnbauSchlag = TryCast(e.NewValue, VMAnbauSchlag)
        ' Nodes of another type, or a cleared selection with NewValue Nothing, leave
        ' AktuellerSchlag as it was.
        If pVMClick Is Nothing Then Exit Sub
        Dim pVM As AnbauVW = TryCast(DataContext, AnbauVW)
        ' The view model receives the node's Daten, not the VMAnbauSchlag wrapper itself.
        pVM.AktuellerSchlag = pVMClick.Daten
    End Sub

    Private Sub DoppelClick()
        MsgBox("Hallo")
    End Sub

    Private Sub btNeuSchlag_Click(sender As Object, e As RoutedEventArgs) Handles btNeuSchlag.Click
        Dim pVM As AnbauVW = TryCast(DataContext, AnbauVW)

        ' Calls the same edit method as OnItemEdit, with Nothing in place of an item.
        pVM.OnAnbauEdit(Nothing, False)
    End Sub

    Private Sub btNeuSammel_Click(sender As Object, e As RoutedEventArgs) Handles btNeuSammel.Click
        Dim pVM As AnbauVW = TryCast(DataContext, AnbauVW)

        pVM.OnSammelErfassung()
    End Sub

    Private Sub btNeuWeitere_Click(sender As Object, e As RoutedEventArgs) Handles btNeuWeitere.Click
        Dim pVM As AnbauVW = TryCast(DataContext, AnbauVW)

        pVM.OnZweiteNutzung()
    End Sub

    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        Dim pVM As AnbauVW = TryCast(DataContext, AnbauVW)

        ' Saving is left to the view model; the control only triggers it.
        pVM.Speichern()
    End Sub

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        Dim pVM As AnbauVW = TryCast(DataContext, AnbauVW)

        ' Cancel calls the view model's Close and sets no DialogResult here.
        pVM.Close()
    End Sub

    Private Sub btZusammen_Click(sender As Object, e As RoutedEventArgs) Handles btZusammen.Click
        Dim pVM As AnbauVW = TryCast(DataContext, AnbauVW)

        pVM.OnSchlägeZusammen()
    End Sub
End Class
