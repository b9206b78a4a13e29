' Registers the order status codes with their labels through the inherited Add; the codes have
' gaps, with none for 4 or 6.
Namespace Stammdaten

    Public Class AuftragStati
        Inherits StammdatenMaster

        Public Sub New()
            Add(0, "unbekannt")
            ' Several labels end in spaces that pad them to nine characters, the length of
            ' "unbekannt", so any comparison by label must include those spaces.
            Add(1, "erteilt  ")
            Add(2, "bekannt  ")
            Add(3, "bestätigt")

            Add(5, "in Bearbeitung")
            Add(7, "zurückgestellt")
            Add(10, "erledigt ")

            Add(12, "STORNO   ")
            Add(15, "fixiert  ")
            Add(20, "abgeschlossen")
        End Sub

    End Class

End Namespace
