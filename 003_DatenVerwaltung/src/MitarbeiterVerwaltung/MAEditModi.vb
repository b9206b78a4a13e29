' Three employee editing modes with fixed integer values 0 through 2.
Namespace MitarbeiterVerwaltung
    Public Enum MAEditModi As Integer
        Personendaten = 0
        OnlineSystem = 1
        LokaleRechte = 2
    End Enum
End Namespace
