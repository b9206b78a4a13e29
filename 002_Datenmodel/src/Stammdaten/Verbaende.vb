Namespace Stammdaten
Public Class Verbaende
	Inherits StammdatenMaster
	''' <summary>
	''' Anbauverband des Betriebs; 0 ist keiner.
	''' </summary>
	Public Sub New()
		Add(0, "kein Verband")
		Add(1, "Bioland")
		Add(2, "Demeter")
		Add(3, "Naturland")
		Add(4, "Biokreis")
		Add(5, "Gäa")
		Add(6, "Ecovin")
	End Sub
End Class
End Namespace
