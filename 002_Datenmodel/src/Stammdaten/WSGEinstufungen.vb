Namespace Stammdaten
Public Class WSGEinstufungen
	Inherits StammdatenMaster
	''' <summary>
	''' Einstufung des Wasserschutzgebiets (Schlag.WSGArt); 0 ist keine.
	''' </summary>
	Public Sub New()
		Add(0, "keine")
		Add(1, "Normalgebiet")
		Add(2, "Problemgebiet")
		Add(3, "Sanierungsgebiet")
	End Sub
End Class
End Namespace
