' Maps ids 0 to 5 to cleaning methods, with id 0 having an empty name.
Namespace Stammdaten
Public Class Reinigungsverfahren
	Inherits StammdatenMaster
	Public Sub New()
		Me.Add(0, "")
		Me.Add(1, "Besen")
		Me.Add(2, "Staubsauger")
		Me.Add(3, "Schlauch")
		Me.Add(4, "Hochdruckreiniger")
		Me.Add(5, "sonstige")
	End Sub
End Class
End Namespace
