' Code-behind for the plot list: the two buttons forward clicks to the FlurstueckeVW in
' DataContext, for bulk owner data and bulk lease data.
Imports System.Windows

Public Class ucFlurstueckeVW

    Private Sub btVerpächter_Click(sender As Object, e As RoutedEventArgs)
        Dim VM As FlurstueckeVW = TryCast(DataContext, FlurstueckeVW)
        VM.OnSammelEigentum()
    End Sub

    Private Sub btPachtangaben_Click(sender As Object, e As RoutedEventArgs)
        Dim VM As FlurstueckeVW = TryCast(DataContext, FlurstueckeVW)
        VM.OnSammelPachtData()
    End Sub
End Class
