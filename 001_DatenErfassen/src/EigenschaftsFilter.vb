''' <summary>
''' Nur noch in Seite 1 aktiv
''' </summary>
Public Enum ArtenGruppe
    ''' <summary>
    ''' Alle is the default value 0 and applies no colour group filter.
    ''' </summary>
    Alle
    Gelb
    Grau
    Rosa
    Rot
    Blau
    Gruen

End Enum

Public Enum VergleichsModi
    Kleiner
    Gleich
    Größer
End Enum
