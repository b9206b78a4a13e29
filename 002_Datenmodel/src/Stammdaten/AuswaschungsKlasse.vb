' The constructor registers two code/label pairs, A and B, through the inherited Add.
Namespace Stammdaten
Public Class AuswaschungsKlasse
    Inherits StammdatenMasterString
    Public Sub New()
        Add("A", "A-Boden")
        Add("B", "B-Boden")
    End Sub
End Class


End Namespace
