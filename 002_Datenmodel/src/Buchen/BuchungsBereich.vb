Namespace Buchen
''' <summary>
''' Mechanisch = 1 runs to Ernte = 7. Zwischenfrucht follows PSRahmen and is therefore 11, the three
''' detail areas of a work order follow as 12 to 14. The other values are explicit.
''' </summary>
Public Enum BuchungsBereich
    Unbekannt = 0
    Mechanisch
    Bestellung
    Pflanzenschutz
    Mineraldüngung
    Wirtschaftsdünger
    Wassergabe
    Ernte
    PSRahmen = 10
    Zwischenfrucht
    PSRahmendetail
    Pflanznahrung
    Behälterspülung
    Weide = 20
    SonstigeKosten = 21
    NminWert = 22
    Beratung = 25
    Kommentar = 30
    UndefiniertAD = 40
    ArtenReichtum = 90
    Kontrolle = 99
    VorlagePflanzenschutz = 103
    VorlageFertigation = 106
End Enum
End Namespace
