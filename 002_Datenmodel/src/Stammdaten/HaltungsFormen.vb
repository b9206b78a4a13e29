' Maps ids 1 to 5 to manure types: slurry, dry droppings and solid manure with three levels of
' bedding.
Namespace Stammdaten
Public Class HaltungsFormen
    Inherits StammdatenMaster
    Public Sub New()
        Add(1, "Gülle")
        Add(2, "Trockenkot")
        Add(3, "Festmist - wenig Einstreu")
        Add(4, "Festmist - mittel Einstreu")
        Add(5, "Festmist - viel Einstreu")
    End Sub
End Class
End Namespace
