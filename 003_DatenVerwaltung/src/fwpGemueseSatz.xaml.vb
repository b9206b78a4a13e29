''' <summary>
''' Dialog whose OK and Cancel buttons set DialogResult, which closes it; when its DataContext
''' becomes a vmGemueseSatz, that object's ucSkizzen control is added to panControl.
''' </summary>
Public Class fwpGemueseSatz

	Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
		DialogResult = False
	End Sub

	Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
		DialogResult = True
	End Sub

	Private Sub fwpGemueseSatz_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
		Dim V1 As vmGemueseSatz = TryCast(DataContext, vmGemueseSatz)
		panControl.Children.Add(V1.ucSkizzen)
	End Sub
End Class
