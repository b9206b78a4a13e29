''' <summary>
''' Enum fur Entweder Filterliste oder filter auf karte
''' </summary>
Public Enum SchlagAnzeige
    ''' <summary>
    ''' Liste is the default value 0, so an unset mode means the list.
    ''' </summary>
    Liste
    Karte
End Enum
