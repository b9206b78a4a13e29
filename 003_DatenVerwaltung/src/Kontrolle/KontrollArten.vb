Namespace Kontrolle
    ''' <summary>
    ''' The values start at 1; 0 (keineAuswahl) is the value of an unset variable.
    ''' </summary>
    Public Enum KontrollArten As Integer
        keineAuswahl = 0
        Kulturgruppe = 1
        Kategorie = 2
        Allgemein = 3
    End Enum

End Namespace
