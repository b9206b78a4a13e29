''' <summary>
''' License states. Negative values mark invalid login data or a deferral, and positive ones advance
''' through 3, 10 and 20.
''' </summary>
Public Enum LizenzStati
    logindaten_ungueltig = -2
    Zurueckgestellt = -1
    Unbekannt = 0
    Angeleget = 3
    Berechnet = 10
    Freigeschaltet = 20
End Enum
