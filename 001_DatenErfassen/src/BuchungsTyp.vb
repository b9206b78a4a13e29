''' <summary>
''' Buchungsanzeige, zeigt in seite 2 bestimmte buchungen an
''' </summary>
Public Enum BuchungsTyp

    ''' <summary>
    ''' Alle is 0 here, whereas "all" in BuchungsStatus is -99.
    ''' </summary>
    Alle
    Gebucht
    Auftrag
    Planung
    AusAutoDoku

End Enum
