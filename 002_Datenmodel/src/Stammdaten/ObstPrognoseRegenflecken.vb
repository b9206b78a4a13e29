' Lists Regenflecken forecast choices: 0 shows a dash, and the named options use the 200s.
Namespace Stammdaten
Public Class ObstPrognoseRegenflecken
	Inherits StammdatenMaster
	Public Sub New()
		Me.Add(0, "-")
		Me.Add(200, "RIMpro")
		Me.Add(210, "Sonstige")
	End Sub
End Class
End Namespace
