' Code-behind that forwards the import and skip buttons to the bound vmNeuerBetrieb.
Imports System.Windows

Public Class fwpNeuerBetrieb

	Private Sub btImport_Click(sender As Object, e As RoutedEventArgs) Handles btImport.Click
		' DataContext must be a vmNeuerBetrieb, since TryCast otherwise yields Nothing.
		Dim vm = TryCast(DataContext, Invekos.vmNeuerBetrieb)
		vm.OnImport()
	End Sub

	Private Sub btSkip_Click(sender As Object, e As RoutedEventArgs) Handles btSkip.Click
		Dim vm = TryCast(DataContext, Invekos.vmNeuerBetrieb)
		vm.OnWeiter()
	End Sub

End Class
