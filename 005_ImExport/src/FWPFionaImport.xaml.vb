' Code-behind whose buttons either close the dialog or hand the work to methods on its
' DataContext.
Imports System.Windows

Public Class fwpFionaImport
	Private Sub btClose_Click(sender As Object, e As RoutedEventArgs) Handles btClose.Click
		DialogResult = False
	End Sub

	Private Sub btImportStart_Click(sender As Object, e As RoutedEventArgs) Handles btImportStart.Click
		' DataContext is typed Object, so OnImport is looked up at run time on the bound object.
		DataContext.OnImport()
	End Sub

	Private Sub btPfad_Click(sender As Object, e As RoutedEventArgs) Handles btPfad.Click
		DataContext.OnPfadsuchen()
	End Sub
End Class
