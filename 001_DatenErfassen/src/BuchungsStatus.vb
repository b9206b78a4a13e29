Public Enum BuchungsStatus

    ''' <summary>
    ''' -99 lies outside the real statuses, so "all" never clashes with a stored status. The
    ''' values are those of Datenmodel.Buchen.BuchungsStatus, which Sammelbuchung.Status holds.
    ''' </summary>
    Alles = -99
    Gebucht = 0
    Auftrag = 1
    Planung = 2
    VorschlagAutodoku = 3
    VorschlagTaskdata = 5
    VorschlagAgriRouter = 6
End Enum
