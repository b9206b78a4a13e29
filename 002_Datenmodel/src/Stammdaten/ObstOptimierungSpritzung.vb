' Lists spray optimisation choices: 0 shows a dash, and the named options use the 400s.
Namespace Stammdaten
Public Class ObstOptimierungSpritzung
	Inherits StammdatenMaster
	Public Sub New()
		Me.Add(0, "-")
		Me.Add(400, "Triloff")
		Me.Add(410, "Sonstige")
	End Sub
End Class
End Namespace
