Namespace Stammdaten
Public Class WindErosion
	Inherits StammdatenMaster
	''' <summary>
	''' Erosionsgefährdung durch Wind; 1 ist CC-Wind.
	''' </summary>
	Public Sub New()
		Add(0, "keine")
		Add(1, "CC-Wind")
	End Sub
End Class
End Namespace
