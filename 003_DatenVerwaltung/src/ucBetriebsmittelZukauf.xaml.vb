' Forwards the delete button to OnDelete on the VmBetriebsmittelZugang view model held in
' DataContext.
Imports System.Windows

Public Class ucBetriebsmittelZukauf

    Private Sub btnDelete_Click(sender As Object, e As RoutedEventArgs) Handles btnDelete.Click
        Dim vmDV As Betriebsmittel.VmBetriebsmittelZugang = TryCast(Me.DataContext, Betriebsmittel.VmBetriebsmittelZugang)
        vmDV.OnDelete()
    End Sub
End Class
