''' <summary>
''' Kinds of data event, from Ladefortschritt (0) to Pflanzenschutz (5) in the declared order.
''' </summary>
Public Enum DatenEventTyp
    Ladefortschritt
    LadenKomplett
    StartBackup
    TrackingPunkte
    Fehler
    Pflanzenschutz
End Enum
