' Booking states. Gebucht is 0 and the states after it run 1 to 10, while Alles (-99) and
' ZeigerAufAltauftragsdaten (-11) lie below that range.
Namespace Buchen
Public Enum BuchungsStatus
    Alles = -99
    ZeigerAufAltauftragsdaten = -11
    Gebucht = 0
    Auftrag
    Planung
    VorschlagAutodoku
    VorschlagAutodouUnberechnet
    VorschlagTaskdata
    VorschlagAgriRouter
    VorschlagAutodokuUnberechnetAuftrag
    VorschlagAutodokuLaeuft
    VorschlagAutodokuAuftragLaeuft
    MitarbeiterVorlaeufig
End Enum
End Namespace
