Public Class ucDungPlanung

    ''' <summary>
    ''' A fertiliser line's button opens the planning dialog of its booking.
    ''' </summary>
    Private Sub OnItemEdit(sender As Object, args As System.Windows.Input.ExecutedRoutedEventArgs)
        Dim VM = TryCast(DataContext, Planung.PlanungMaster)
        VM.OnShowPlanungEdit(args.Parameter)
    End Sub
End Class
