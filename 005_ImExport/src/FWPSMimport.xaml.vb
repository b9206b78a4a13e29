' Code-behind that sends each button or command of the plant-protection import window to the
' PSMimport bound as DataContext. Each handler casts DataContext again, so the view model can be
' replaced while the window is open.
Imports System.Windows

Public Class fwpPSMimport

	Private Sub btClose_Click(sender As Object, e As RoutedEventArgs) Handles btClose.Click
		' Setting DialogResult to True closes a window shown with ShowDialog and reports success.
		DialogResult = True
	End Sub

	Private Sub btEinpflegen_Click(sender As Object, e As RoutedEventArgs) Handles btEinpflegen.Click
		Dim vm = TryCast(DataContext, Pflanzenschutz.PSMimport)
		vm.OnImport()
	End Sub

	Private Sub OnPsInfo(sender As Object, args As Input.ExecutedRoutedEventArgs)
		Dim vm = TryCast(DataContext, Pflanzenschutz.PSMimport)
		' The command parameter is converted with CStr and passed to OnPSInfo.
		vm.OnPSInfo(CStr(args.Parameter))
	End Sub

	Private Sub btWebClose_Click(sender As Object, e As RoutedEventArgs) Handles btWebClose.Click
		Dim vm = TryCast(DataContext, Pflanzenschutz.PSMimport)
		' The same OnPSInfo method is called with Nothing when the web close button is pressed.
		vm.OnPSInfo(Nothing)
	End Sub

	Private Sub btNachpflegen_Click(sender As Object, e As RoutedEventArgs) Handles btNachpflegen.Click
		Dim vm = TryCast(DataContext, Pflanzenschutz.PSMimport)
		vm.OnNachpflegen()
	End Sub

	Private Sub btHand_Click(sender As Object, e As RoutedEventArgs) Handles btHand.Click
		Dim vm = TryCast(DataContext, Pflanzenschutz.PSMimport)
		vm.OnHandeingabe()
	End Sub
End Class
