Public Class ucValnoniaProbe
	''' <summary>
	''' InitializeComponent creates the named controls, so they can only be used after this
	''' call.
	''' </summary>
	Public Sub New()

		' Dieser Aufruf ist für den Designer erforderlich.
		InitializeComponent()

		' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
	End Sub

   End Class
