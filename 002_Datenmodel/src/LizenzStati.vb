''' <summary>
''' Non-contiguous values. Zurueckgestellt is negative, so it sorts below Unbekannt.
''' </summary>
Public Enum LizenzStati
    Zurueckgestellt = -1
    Unbekannt = 0
    Angeleget = 3
    Berechnet = 10
    Freigeschaltet = 20
End Enum
