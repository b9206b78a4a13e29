' Maps ids 0 to 2 to slope ranges, with steepness rising with the id.
Namespace Stammdaten
Public Class Hangneigungen
	Inherits StammdatenMaster
	Public Sub New()
		Add(0, "eben bis 2% Neigung")
		Add(1, "2% bis 4% Neigung")
		Add(2, "über 4% Neigung")
	End Sub
End Class
End Namespace
