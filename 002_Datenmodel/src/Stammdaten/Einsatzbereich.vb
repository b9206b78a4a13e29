' Maps ids to fields of work, with 0 standing for all of them and Kontrolle set apart at 99.
Namespace Stammdaten
Public Class Einsatzbereich
    Inherits StammdatenMaster
    Public Sub New()
        Add(0, "[alle]")
        Add(1, "mechanische Maßnahmen")
        Add(2, "Bestellung")
        Add(3, "Pflanzenschutz")
        Add(4, "Mineraldüngung")
        Add(5, "Wirtschaftsdünger")
        Add(6, "Bewässerung")
        Add(7, "Ernte")
        Add(99, "Kontrolle")
    End Sub
End Class
End Namespace
