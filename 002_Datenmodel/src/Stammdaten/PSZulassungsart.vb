' Builds a fixed table of approval-kind codes and texts, registered through the inherited Add in
' the constructor.
Namespace Stammdaten
    Public Class PSZulassungsart
        Inherits StammdatenMaster

        Public Sub New()
            Add(0, "")
            Add(1, "Zulassung")
            Add(2, "Genehmigung § 18")
            Add(4, "§ 22")
            ' Codes are not consecutive: 51 comes between 4 and 6, and 3 and 5 are unused.
            Add(51, "§ 51")
            Add(6, "Art. 53")
            Add(7, "§ 74")
            Add(8, "Grundstoff")
            Add(9, "Versuchsgenehmigung")
            Add(12, "Nützling")
        End Sub

    End Class
End Namespace
