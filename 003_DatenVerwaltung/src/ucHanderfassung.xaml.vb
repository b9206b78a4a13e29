' Passes OK, Cancel and the context-menu transfer to the vmBedarfHand bound as DataContext, and
' blocks the list's context menu while the current Kultur has an empty name.
Imports System.Windows
Imports System.Windows.Controls
Imports DatenVerwaltung.Duengebedarf
Imports Datenmodel
Imports Datenmodel.Betriebsmittel

Public Class ucHanderfassung

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        Dim vm = TryCast(DataContext, vmBedarfHand)
        vm.Close()
    End Sub

    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        Dim vm = TryCast(DataContext, vmBedarfHand)
        vm.Speichern()
    End Sub

    Private Sub lstSchläge_ContextMenuOpening(sender As Object, e As ContextMenuEventArgs) Handles lstSchläge.ContextMenuOpening
        Dim vm = TryCast(DataContext, vmBedarfHand)
        ' Marking the event handled keeps the menu shut, so it opens only when AktuelleKultur,
        ' cast to BetriebsmittelElementMaster, has a non-empty Name.
        If CType(vm.AktuelleKultur, BetriebsmittelElementMaster).Name = "" Then
            e.Handled = True
        End If
    End Sub

    Private Sub mnuWerteÜbertragen_Click(sender As Object, e As RoutedEventArgs) Handles mnuWerteÜbertragen.Click
        Dim vm = TryCast(DataContext, vmBedarfHand)
        vm.OnUebertragen()
    End Sub
End Class
