' Lists scab forecast choices: 0 shows a dash, and the named options use ids 100 to 110.
Namespace Stammdaten
Public Class ObstPrognoseSchorf
	Inherits StammdatenMaster
	Public Sub New()
		Me.Add(0, "-")
		Me.Add(100, "RIMpro")
		Me.Add(101, "Welte")
		Me.Add(110, "Sonstige")
	End Sub
End Class
End Namespace
