' Registers a rating scale through the inherited Add: codes 1 to 5 carry labels that begin with
' their own number, and code 0 has no label text.
Namespace Stammdaten

    Public Class Bewertungen
        Inherits StammdatenMaster


        Public Sub New()
            Me.Add(0, "")
            Me.Add(1, "1 - Sehr gut")
            Me.Add(2, "2 - Gut")
            Me.Add(3, "3 - Mittel")
            Me.Add(4, "4 - Schwach")
            Me.Add(5, "5 - Ohne Erfrolg")
        End Sub


    End Class

End Namespace
