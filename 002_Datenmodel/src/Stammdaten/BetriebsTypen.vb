' Operation types by id; the ids are not contiguous (0, 1, 2, 6, 8, 10), so they cannot serve as
' list indexes.
Namespace Stammdaten
	Public Class BetriebsTypen
		Inherits StammdatenMaster

		Public Sub New()
			Add(0, "Konventionell")
			Add(1, "Integriert")
			Add(2, "Biologisch")
			Add(6, "Bewirtschaftete Flächen")
			Add(8, "Parkflächen")
			Add(10, "Biogasanlage")
		End Sub
	End Class
End Namespace
