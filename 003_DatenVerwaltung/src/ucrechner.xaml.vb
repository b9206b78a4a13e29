Imports System.Windows

Public Class ucRechner
    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        ' The DataContext must be a VMMaschine. Otherwise VM is Nothing.
        Dim VM As MaschinenVerwaltung.VMMaschine = TryCast(DataContext, MaschinenVerwaltung.VMMaschine)
        VM.Kosteneintragen()
    End Sub
End Class
