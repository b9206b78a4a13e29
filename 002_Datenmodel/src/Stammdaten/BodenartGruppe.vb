' Soil type groups: light, medium and heavy under ids 1–3, and moor under 10.
Namespace Stammdaten
	Public Class BodenartGruppe
		Inherits StammdatenMaster

		Public Sub New()
			Add(1, "leicht")
			Add(2, "mittel")
			Add(3, "schwer")
			Add(10, "Moor")
		End Sub
	End Class
End Namespace
