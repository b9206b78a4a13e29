' Maps ids 1, 2 and 6 to land-use types.
Namespace Stammdaten
Public Class NutzTypen
    Inherits StammdatenMaster
    Public Sub New()
        Add(1, "Ackerland")
        Add(2, "Grünland")
        Add(6, "Sonstiges")
    End Sub
End Class
End Namespace
