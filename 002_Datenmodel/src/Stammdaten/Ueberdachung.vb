' Covering types under ids 0–5, with id 0 shown as "-" for none.
Namespace Stammdaten
	Public Class Ueberdachung
		Inherits StammdatenMaster

		Public Sub New()

			Add(0, "-")
			Add(1, "Hagelnetz")
			Add(2, "Folie")
			Add(3, "Einzelreiheneinnetzung")
			Add(4, "Volleinnetzung")
			Add(5, "Agri-PV")

		End Sub
	End Class
End Namespace
