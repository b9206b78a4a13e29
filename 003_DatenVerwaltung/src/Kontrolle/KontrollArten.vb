Namespace Kontrolle
    ''' <summary>
    ''' The values start at 1, so the default value 0 of an unset variable matches no member.
    ''' </summary>
    Public Enum KontrollArten As Integer
        Kulturgruppe = 1
        Kategorie = 2
        Allgemein = 3
    End Enum

End Namespace
