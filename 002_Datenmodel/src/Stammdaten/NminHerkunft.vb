' Maps ids to Nmin sources, which are added in the order 1, 3, 2.
Namespace Stammdaten
Public Class NminHerkunft
	Inherits StammdatenMaster
	Public Sub New()
		Me.Add(1, "Schlagprobe")
		Me.Add(3, "Veröffentlichung")
		Me.Add(2, "Schätzung")
	End Sub
End Class
End Namespace
