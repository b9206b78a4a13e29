' Maps ids 0 to 2 to the storage units t, m³ and Kisten.
Namespace Stammdaten
Public Class LagerEinheit
	Inherits StammdatenMaster
	Public Sub New()
		Add(0, "t")
		Add(1, "m³")
		Add(2, "Kisten")
	End Sub
End Class
End Namespace
