''' <summary>
''' Buttons forward to the AktiverSchlag in DataContext: Cancel closes it without saving, and OK
''' saves the changed entries, then closes.
''' </summary>
Public Class ucAktiveNutzung

	Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
		Dim AS1 As AktiverSchlag = TryCast(DataContext, AktiverSchlag)
		AS1.Close()
	End Sub

	Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
		Dim AS1 As AktiverSchlag = TryCast(DataContext, AktiverSchlag)
		AS1.Speichern()
	End Sub
End Class
