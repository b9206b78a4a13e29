Imports System.Windows

Public Class ucRechner
    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        ' The DataContext must be a VMMaschine. Otherwise tmp is Nothing.
        Dim tmp As MaschinenVerwaltung.VMMaschine = TryCast(DataContext, MaschinenVerwaltung.VMMaschine)
        tmp.Kosteneintragen()
    End Sub
End Class
