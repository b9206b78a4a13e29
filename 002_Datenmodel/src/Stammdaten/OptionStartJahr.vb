' Maps ids 0 to 3 to the ways a starting year is chosen.
Namespace Stammdaten
Public Class OptionStartJahr
    Inherits StammdatenMaster
    Public Sub New()
        Add(0, "Aktuelles Kalenderjahr")
        Add(1, "Neuestes Wirtschaftsjahr")
        Add(2, "Zuletzt verwendetes Jahr")
        Add(3, "Jahr festlegen")
    End Sub

End Class
End Namespace
