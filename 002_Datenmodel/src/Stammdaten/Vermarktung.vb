Namespace Stammdaten
Public Class Vermarktung
	Inherits StammdatenMaster
	''' <summary>
	''' Vermarktungsweg des Betriebs; 0 ist keine Angabe.
	''' </summary>
	Public Sub New()
		Add(0, "keine Angabe")
		Add(1, "Direktvermarktung")
		Add(2, "Erzeugergemeinschaft")
		Add(3, "Genossenschaft")
		Add(4, "Großhandel")
		Add(5, "Lebensmitteleinzelhandel")
	End Sub
End Class
End Namespace
