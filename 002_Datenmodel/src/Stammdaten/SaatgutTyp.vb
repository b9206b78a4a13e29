' Seed-type catalogue, filled once by the constructor with ids 0 to 4.
Namespace Stammdaten
Public Class SaatgutTyp
    Inherits StammdatenMaster
    Public Sub New()

        Add(0, "[entfällt]")
        Add(1, "Z-Saatgut")
        Add(2, "Eigen")
        Add(3, "Basissaatgut")
        Add(4, "sonstige")

    End Sub
End Class
End Namespace
