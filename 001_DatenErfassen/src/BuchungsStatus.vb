Public Enum BuchungsStatus

    ''' <summary>
    ''' -99 lies outside the real statuses 0 to 5, so "all" never clashes with a stored status.
    ''' </summary>
    Alles = -99
    Gebucht = 0
    Auftrag = 1
    Planung = 2
    VorschlagAutodoku = 3
    VorschlagTaskdata = 4
    VorschlagAgriRouter = 5
End Enum
