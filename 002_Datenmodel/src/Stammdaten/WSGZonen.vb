Namespace Stammdaten
Public Class WSGZonen
	Inherits StammdatenMaster
	''' <summary>
	''' Zone des Wasserschutzgebiets (Schlag.WSGZone); 0 ist keine.
	''' </summary>
	Public Sub New()
		Add(0, "keine")
		Add(1, "Zone I")
		Add(2, "Zone II")
		Add(3, "Zone III A")
		Add(4, "Zone III B")
	End Sub
End Class
End Namespace
