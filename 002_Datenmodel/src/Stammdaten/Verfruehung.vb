' Forcing covers under ids 0–4, with id 0 shown as "-" for none.
Namespace Stammdaten
	Public Class Verfruehung
		Inherits StammdatenMaster

		Public Sub New()

			Add(0, "-")
			Add(1, "Vlies")
			Add(2, "Lochfolie")
			Add(3, "Vlies + Lochfolie")
			Add(4, "Mikrotunnel")

		End Sub
	End Class
End Namespace
