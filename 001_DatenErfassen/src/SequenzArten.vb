''' <summary>
''' Bezogen auf Seite 3 und Datum
''' </summary>
Public Enum SequenzArten

    ''' <summary>
    ''' Values 0 to 4 follow the declared order; Hofstelle is the default.
    ''' </summary>
    Hofstelle
    Weg
    Schlag
    XSchlag
    Trenner

End Enum
