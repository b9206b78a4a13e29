' Maps ids to staff roles; id 0 has an empty name, and id 44 is an online form of the role at id
' 4.
Namespace Stammdaten
Public Class MitarbeiterFunktion
	Inherits StammdatenMaster
	Public Sub New()
		Add(0, "")
		Add(1, "Betriebsleiter/-in")
		Add(2, "Mitarbeiter/-in")
		Add(3, "Berater/-in")
		Add(4, "Dienstleister/-in")
		Add(44, "Dienstleister/in-Online")
	End Sub
End Class
End Namespace
