' Each new instance registers eight fixed ID-to-label entries, with IDs 0 to 7, through the
' inherited Add. ID 0 stands for no irrigation.
Namespace Stammdaten
    Public Class Bewaesserungstechnik
        Inherits StammdatenMaster

        Sub New()
            Add(0, "keine Bewässerung")
            Add(1, "Überkopf")
            Add(2, "Mikrosprinkler")
            Add(3, "Fass / Schlauch")
            Add(4, "Tropfschlauch einzeln")
            Add(5, "Tropfschlauch doppelt")
            Add(6, "Unterflur einzeln")
            Add(7, "Unterflur doppelt")
        End Sub
    End Class

End Namespace
