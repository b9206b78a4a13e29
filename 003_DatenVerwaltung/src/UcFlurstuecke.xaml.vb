' Code-behind for the ucFlurstuecke list that passes parcel edit, delete and new actions on to
' FlurstueckeVW. It also reports multi-selection to the view model and allows the context menu
' only while several rows are selected. The two menu actions depend on that menu, so they are only
' reached with a multi-selection.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class ucFlurstuecke
    Public Sub DoppelClick()
        ' Untyped, so item is Object and item.ID below is late-bound.
        Dim item

        Try
            ' Uses the list's selected item rather than keyboard focus.
            item = lstFS.SelectedItem

            If item Is Nothing Then
            Else
                Dim vm = TryCast(DataContext, FlurstueckeVW)
                vm.OnFlurstückEdit(item.ID)
            End If
        Catch ex As Exception

        End Try

    End Sub

    Public Sub OnItemEdit(sender As Object, args As ExecutedRoutedEventArgs)
        Dim vm = TryCast(DataContext, FlurstueckeVW)
        vm.OnFlurstückEdit(args.Parameter)
    End Sub

    Public Sub OnItemDelete(sender As Object, args As ExecutedRoutedEventArgs)
        Dim vm = TryCast(DataContext, FlurstueckeVW)
        vm.OnFlurstückDelete(args.Parameter)
    End Sub

    Private Sub btnNeu_Click(sender As Object, e As RoutedEventArgs) Handles btnNeu.Click
        Dim vm = TryCast(DataContext, FlurstueckeVW)
        vm.OnFlurstückEdit()
    End Sub

    Private Sub lstFS_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles lstFS.SelectionChanged
        Dim vm = TryCast(DataContext, FlurstueckeVW)
        ' With three rows selected, the view model gets a list of those three, and with one or
        ' none it gets Nothing. Each selected item has to convert to Flurstueck, or Add throws.
        If lstFS.SelectedItems.Count > 1 Then
            Dim mylst As New List(Of Datenmodel.GrundDaten.Flurstuecke.Flurstueck)
            For Each fs In lstFS.SelectedItems
                mylst.Add(fs)
            Next
            vm.OnMultiSelection(mylst)
        Else
            vm.OnMultiSelection(Nothing)
        End If
    End Sub

    Private Sub mnuSammel_Click(sender As Object, e As RoutedEventArgs) Handles mnuSammel.Click

        Dim vm = TryCast(DataContext, FlurstueckeVW)
        vm.OnSammelPachtData()

    End Sub

    ''' <summary>
    ''' Setting Handled suppresses the menu, so it opens only when more than one row is selected.
    ''' </summary>
    Private Sub lstFS_ContextMenuOpening(sender As Object, e As ContextMenuEventArgs) Handles lstFS.ContextMenuOpening
        If lstFS.SelectedItems.Count > 1 Then
        Else
            e.Handled = True
        End If

    End Sub

    Private Sub mnuSammelEigen_Click(sender As Object, e As RoutedEventArgs) Handles mnuSammelEigen.Click
        Dim vm = TryCast(DataContext, FlurstueckeVW)
        ' Takes no arguments, and the menu that reaches it opens only with a multi-selection.
        vm.OnSammelEigentum()
    End Sub
End Class
