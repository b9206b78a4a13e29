' Maps ids to field-check categories; ids 7 and 9 are unused, so an id cannot serve as a list
' position.
Namespace Stammdaten
Public Class KontrollKategorie
	Inherits StammdatenMaster
	Public Sub New()
		Add(1, "Schädlinge")
		Add(2, "Krankheiten")
		Add(3, "Nützlinge")
		Add(4, "Sonstiges")
		Add(5, "Witterung")
		Add(6, "Unkräuter/-gräser")
		Add(8, "Reife")
		Add(10, "Rahmeninfos")
		Add(11, "kc-Stadien")
		Add(12, "Beweidung")
	End Sub
End Class
End Namespace
