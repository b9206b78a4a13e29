Imports System.Windows

Class ucKombinationen

    ''' <summary>
    ''' Passes combination actions to the MaschinenVW in DataContext, which must be of that type for
    ''' the calls to work.
    ''' </summary>
    Public Sub OnKombiEdit(sender As Object, args As Input.ExecutedRoutedEventArgs)
        Dim vm As MaschinenVerwaltung.MaschinenVW = TryCast(DataContext, MaschinenVerwaltung.MaschinenVW)
        ' The command parameter selects the combination, and both flags are False here, while the
        ' new button passes Nothing with True.
        vm.OnKombitEdit(args.Parameter, False, False)
    End Sub

    Public Sub OnKombiDelete(sender As Object, args As Input.ExecutedRoutedEventArgs)
        Dim vm As MaschinenVerwaltung.MaschinenVW = TryCast(DataContext, MaschinenVerwaltung.MaschinenVW)
        vm.OnKombiDelete()
    End Sub

    Private Sub btnNeu_Click(sender As Object, e As RoutedEventArgs) Handles btnNeu.Click
        Dim vm As MaschinenVerwaltung.MaschinenVW = TryCast(DataContext, MaschinenVerwaltung.MaschinenVW)
        vm.OnKombitEdit(Nothing, True, False)
    End Sub
End Class
