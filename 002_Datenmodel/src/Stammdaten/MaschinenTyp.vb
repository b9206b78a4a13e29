' Maps ids to machine types, with 0 standing for all types and gaps between the other ids.
Namespace Stammdaten
Public Class MaschinenTyp
	Inherits StammdatenMaster
	Public Sub New()
		Add(0, "[alle]")
		Add(1, "Zugfahrzeug")
		Add(5, "Selbstfahrer")
		Add(6, "Pflanzenschutz")
		Add(7, "Mineraldüngung")
		Add(8, "Wirtschaftsdünger")
		Add(10, "Anbaugerät")
		Add(15, "Transport")
		Add(22, "Kleingerät")
	End Sub
End Class
End Namespace
