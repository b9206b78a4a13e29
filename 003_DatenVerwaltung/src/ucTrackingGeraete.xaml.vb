Imports DatenVerwaltung.AutoDoku
Imports System.Windows.Controls.Primitives


''' <summary>
''' Interaktionslogik für ucTrackingGeraete.xaml
''' </summary>
Partial Public Class ucTrackingGeraete
	Inherits UserControl

	Public Sub New()

		' Dieser Aufruf ist für den Designer erforderlich.
		InitializeComponent()

		' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

	End Sub

	''' <summary>
	''' DataContext must be a VmTrackingGeraete; TryCast otherwise yields Nothing and the call
	''' fails.
	''' </summary>
	Private Sub btNew_Click(sender As Object, e As RoutedEventArgs) Handles btNew.Click
		Dim vm As VmTrackingGeraete = TryCast(DataContext, VmTrackingGeraete)
		vm.OnEdit(Nothing, True)	' nicht editieren, nur neu
	End Sub


	''' <summary>
	''' Executed handler for ApplicationCommands.Open from the XAML; the command parameter is passed
	''' on.
	''' </summary>
	Public Sub OnEdit(sender As Object, args As System.Windows.Input.ExecutedRoutedEventArgs)
		Dim vm As VmTrackingGeraete = TryCast(DataContext, VmTrackingGeraete)
		vm.OnEdit(args.Parameter, False)	' editieren oder neu (je nach Status)
	End Sub

	Private Sub btContext_Click(sender As Object, e As RoutedEventArgs) Handles btContext.Click
		Dim vm As VmTrackingGeraete = TryCast(DataContext, VmTrackingGeraete)
		vm.OnNachladen()
	End Sub
End Class
