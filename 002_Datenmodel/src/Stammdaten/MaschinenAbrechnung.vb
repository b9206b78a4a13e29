' Lists the billing units for machines: the same four as Abrechnungsmodus, plus pauschal at id 10.
Namespace Stammdaten
Public Class MaschinenAbrechnung
	Inherits StammdatenMaster
	Public Sub New()
		Add(0, "h")
		Add(1, "ha")
		Add(2, "m³")
		Add(3, "t")
		Add(10, "pauschal")
	End Sub
End Class
End Namespace
