' Maps ids 0 to 6 to staff qualification levels, with 0 meaning unknown.
Namespace Stammdaten
Public Class MitarbeiterQualifikation
	Inherits StammdatenMaster
	Public Sub New()
		Add(0, "unbekannt")
		Add(1, "Hilfskraft")
		Add(2, "Auszubildender")
		Add(3, "Fachkraft")
		Add(4, "Meister")
		Add(5, "Techniker")
		Add(6, "Agraringenieur")
	End Sub
End Class
End Namespace
