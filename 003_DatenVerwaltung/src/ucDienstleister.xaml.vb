Public Class ucDienstleister

    Private Sub btNeu_Click(sender As Object, e As RoutedEventArgs) Handles btNeu.Click
        Dim DC = TryCast(DataContext, MitarbeiterVerwaltung.MitarbeiterVW)
        DC.OnNeuDienstleister()
    End Sub

    ''' <summary>
    ''' Runs for ApplicationCommands.Delete with the provider's Id; DataContext must be a MitarbeiterVW.
    ''' </summary>
    Private Sub OnDienstleisterDelete(sender As Object, args As ExecutedRoutedEventArgs)
        Dim DC = TryCast(DataContext, MitarbeiterVerwaltung.MitarbeiterVW)
        DC.OnDienstleisterDelete(args.Parameter)
    End Sub
End Class
