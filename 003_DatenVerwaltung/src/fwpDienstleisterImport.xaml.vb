''' <summary>
''' Code-behind for a provider import dialog: Close sets DialogResult False. The command handler and
''' the New button forward to the ImportDienstleister DataContext, and the command parameter is
''' passed as an Integer.
''' </summary>
Public Class fwpDiensstleisterImport
    Private Sub btClose_Click(sender As Object, e As RoutedEventArgs) Handles btClose.Click
        Me.DialogResult = False
    End Sub
    Public Sub OnBeraterAnlegen(sender As Object, args As ExecutedRoutedEventArgs)
        Dim VM = TryCast(DataContext, MitarbeiterVerwaltung.ImportDienstleister)
        VM.OnBeraterÜbernehmen(CInt(args.Parameter))
    End Sub

    Private Sub btNeu_Click(sender As Object, e As RoutedEventArgs) Handles btNeu.Click
        Dim VM = TryCast(DataContext, MitarbeiterVerwaltung.ImportDienstleister)
        VM.OnNeuvorschlag()
    End Sub
End Class
