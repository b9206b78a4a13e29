Namespace Stammdaten
Public Class WasserErosion
	Inherits StammdatenMaster
	''' <summary>
	''' Erosionsgefährdung durch Wasser; 1 und 2 sind die Stufen CC-Wasser1 und CC-Wasser2.
	''' </summary>
	Public Sub New()
		Add(0, "keine")
		Add(1, "CC-Wasser1")
		Add(2, "CC-Wasser2")
	End Sub
End Class
End Namespace
