' Builds a lookup of numeric region codes and German region names when constructed, using the
' inherited Add.
Namespace Stammdaten
Public Class Regionen
    Inherits StammdatenMaster

    Public Sub New()
        ' Code 0 has an empty name, and codes 2 to 4 get no entry.
        Add(0, "")
        Add(1, "Niederelbe")
        Add(5, "NRW")
        Add(6, "Rheinland Pfalz/NRW")
        Add(7, "Südbaden")
        Add(8, "Neckarraum")
        Add(9, "Bodensee")
        Add(10, "Sachsen")
        Add(11, "Franken")
    End Sub

End Class
End Namespace
