' Builds a fixed table of additional-information codes and texts through the inherited Add, with
' code 0 mapped to an empty text.
Namespace Stammdaten
    Public Class PSZusatzInfo
        Inherits StammdatenMaster

        Public Sub New()
            Add(0, "")
            Add(1, "Nur jede zweite Reihe")
            Add(2, "Stammbehandlung")
        End Sub

    End Class
End Namespace
