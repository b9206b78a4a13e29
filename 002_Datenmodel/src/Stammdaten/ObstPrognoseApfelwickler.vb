' Lists codling-moth forecast choices: 0 shows a dash, and the named options use the 300s.
Namespace Stammdaten
Public Class ObstPrognoseApfelwickler
	Inherits StammdatenMaster
	Public Sub New()
		Me.Add(0, "-")
		Me.Add(300, "RIMpro")
		Me.Add(310, "Sonstige")
	End Sub
End Class
End Namespace
