' Passes Düse actions from this view to the VMMaschine in DataContext. Edit commands and
' DoppelClick call OnDüseEdit(False), the new button calls OnDüseEdit(True), and delete calls
' OnDüseDelete.
Imports System.Windows

Class ucDuesen

    Private Sub OnDüseEdit(sender As Object, args As Input.ExecutedRoutedEventArgs)
        ' DataContext must be a VMMaschine, because TryCast returns Nothing for any other type.
        Dim vm As MaschinenVerwaltung.VMMaschine = TryCast(DataContext, MaschinenVerwaltung.VMMaschine)
        vm.OnDüseEdit(False)
    End Sub

    Private Sub OnDüseDelete(sender As Object, args As Input.ExecutedRoutedEventArgs)
        Dim vm As MaschinenVerwaltung.VMMaschine = TryCast(DataContext, MaschinenVerwaltung.VMMaschine)
        vm.OnDüseDelete()
    End Sub

    ''' <summary>
    ''' Public entry that runs the same edit path as the edit command.
    ''' </summary>
    Public Sub DoppelClick()
        Dim vm As MaschinenVerwaltung.VMMaschine = TryCast(DataContext, MaschinenVerwaltung.VMMaschine)
        vm.OnDüseEdit(False)
    End Sub

    Private Sub btNeu_Click(sender As Object, e As RoutedEventArgs) Handles btNeu.Click
        Dim vm As MaschinenVerwaltung.VMMaschine = TryCast(DataContext, MaschinenVerwaltung.VMMaschine)
        vm.OnDüseEdit(True)
    End Sub
End Class
