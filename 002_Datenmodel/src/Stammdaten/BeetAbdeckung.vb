' Each new instance registers seven fixed ID-to-label entries, with IDs 0 to 6, through the
' inherited Add.
Namespace Stammdaten
    Public Class BeetAbdeckung
        Inherits StammdatenMaster

        Sub New()
            Add(0, "Keine Abdeckung")
            Add(1, "Stroh")
            Add(2, "Dauermulch ")
            Add(3, "PE Folie")
            Add(4, "Folie verrotbar")
            Add(5, "Bändchengewebe weiß")
            Add(6, "Bändchengewebe schwarz")
        End Sub
    End Class
End Namespace
