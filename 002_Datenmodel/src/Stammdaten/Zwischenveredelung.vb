' Interstock choices under ids 0–3, where 0 means none and 3 covers any other.
Namespace Stammdaten
	Public Class Zwischenveredelung
		Inherits StammdatenMaster


		Public Sub New()

			Add(0, "keine Zwischenveredelung")
			Add(1, "Gellerts Butterbirne")
			Add(2, "Vereinsdechantsbirne")
			Add(3, "Sonstige")

		End Sub
	End Class
End Namespace
