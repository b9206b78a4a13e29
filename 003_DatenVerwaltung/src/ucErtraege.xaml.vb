''' <summary>
''' Code-behind whose OK button calls Speichern and whose Cancel button calls Close on the
''' ErtragsModell in DataContext.
''' </summary>
Class ucErtraege
    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        Dim Modell As ErtragsModell = TryCast(Me.DataContext, ErtragsModell)
        Modell.Close()
        Exit Sub
    End Sub

    Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click

        Dim Modell As ErtragsModell = Me.DataContext
        Modell.Speichern()
    End Sub
End Class
