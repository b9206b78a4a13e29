' Each new instance registers three fixed ID-to-label entries, with IDs 0 to 2.
Namespace Stammdaten
    Public Class Lueftung
        Inherits StammdatenMaster

        Sub New()
            Add(0, "-")
            Add(1, "manuell")
            Add(2, "klimagesteuert (automatisch)")
        End Sub
    End Class
End Namespace
