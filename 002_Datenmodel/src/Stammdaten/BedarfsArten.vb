' Lookup of five numbered demand values under ids 1–5, plus an empty entry under id 0.
Namespace Stammdaten
	Public Class BedarfsArten
		Inherits StammdatenMaster

		Public Sub New()
			Add(0, "")
			Add(1, "1. Bedarfswert")
			Add(2, "2. Bedarfswert")
			Add(3, "3. Bedarfswert")
			Add(4, "4. Bedarfswert")
			Add(5, "5. Bedarfswert")
		End Sub
	End Class
End Namespace
