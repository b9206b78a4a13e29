''' <summary>
''' Interaktionslogik für fwpWeitereNutzung.xaml
''' </summary>
Partial Public Class fwpWeitereNutzung
	Inherits Window

	Public Sub New()

		' Dieser Aufruf ist für den Designer erforderlich.
		InitializeComponent()

		' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

	End Sub
	Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
		Me.DialogResult = False
	End Sub

	''' <summary>
	''' Setting DialogResult closes the window, and ShowDialog returns True. IsDefault alone never
	''' closes it.
	''' </summary>
	Private Sub btOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
		Me.DialogResult = True
	End Sub

End Class
