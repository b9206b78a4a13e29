Imports DatenVerwaltung.MitarbeiterVerwaltung

''' <summary>
''' The proposal form of a Vorschlag: Senden (enabled by DatenOK) hands it to OnVorschlagSenden,
''' Schließen closes the form.
''' </summary>
Public Class fwpBeraterVorschlag

    Private Sub btSenden_Click(sender As Object, e As RoutedEventArgs) Handles btSenden.Click
        Dim VS = TryCast(DataContext, Vorschlag)
        VS.OnVorschlagSenden()
    End Sub

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        Me.DialogResult = False
    End Sub
End Class
