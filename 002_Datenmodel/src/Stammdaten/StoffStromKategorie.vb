' Material-flow categories keyed by short text codes, each paired with a display name in the
' constructor.
Namespace Stammdaten
Public Class StoffStromKategorie
	Inherits StammdatenMasterString
	Public Sub New()
		Add("Dung", "Düngemittel")
		Add("FuMi", "Futtermittel")
		Add("Kult", "Kultur")
		Add("Saat", "Saatgut")
		Add("Tier", "Tierisches Produkt")
	End Sub
End Class
End Namespace
