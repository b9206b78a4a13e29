' Maps ids 0 to 3 to the billing units h, ha, m³ and t.
Namespace Stammdaten
Public Class Abrechnungsmodus
    Inherits StammdatenMaster
    Public Sub New()
        Add(0, "h")
        Add(1, "ha")
        Add(2, "m³")
        Add(3, "t")
    End Sub
End Class
End Namespace
