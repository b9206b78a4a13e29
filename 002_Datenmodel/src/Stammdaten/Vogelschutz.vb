' Bird deterrent measures under ids 0–3, with id 0 shown as "-" for none.
Namespace Stammdaten
	Public Class Vogelschutz
		Inherits StammdatenMaster

		Public Sub New()

			Add(0, "-")
			Add(1, "Greifvogelattrappen")
			Add(2, "Tonbandgerät")
			Add(3, "Vogeltränken")


		End Sub
	End Class
End Namespace
