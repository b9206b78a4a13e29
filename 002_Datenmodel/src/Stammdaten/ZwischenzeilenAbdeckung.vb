' Cover options between rows under ids 0–4, where 0 means the gap is left uncovered.
Namespace Stammdaten
	Public Class ZwischenzeilenAbdeckung
		Inherits StammdatenMaster

		Public Sub New()
			Add(0, "Keine Abdeckung")
			Add(1, "gleich wie Zeile")
			Add(2, "Begrünung")
			Add(3, "Stroh zur Ernte")
			Add(4, "Stroh/Mulch ganzjährig")

		End Sub

	End Class
End Namespace
