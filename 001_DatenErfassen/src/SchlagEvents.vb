''' <summary>
''' Bezogen auf den Add Button
''' </summary>
Public Enum ErfassungsOptionEventTyp

    ''' <summary>
    ''' Nix is the default value 0, so an unset option means no action.
    ''' </summary>
    Nix
    Neu
    Löschen

End Enum

''' <summary>
''' Bezogen auf die Anzeige Seite3
''' </summary>
Public Enum SatzEventTyp
    Neu
    Bearbeiten
    Löschen
    Beratatung
    Valnonia

End Enum

    Public Enum BuchungsEventTyp
        Edit
        Delete
        Tracking
        Verschieben


        CheckOut
    End Enum

    ''' <summary>
    ''' Bezogen auf anzeige Seite 1
    ''' </summary>
    Public Enum SchlagEventTyp

    ''' <summary>
    ''' Booking members carry the Bereich numbers, with 20 for grazing and extra values 21 and 22.
    ''' </summary>
    BuchenMM = 1
    BuchenBE = 2
    BuchenPS = 3
    BuchenMD = 4
    BuchenWD = 5
    BuchenBW = 6
    BuchenER = 7
    BuchenWeide = 20
    BuchenSO = 21
    BuchenNmin = 22
    BuchenArtenreich = 90
    BuchenKO = 99
    BuchenErnte = 100
    ''' <summary>
    ''' Members from here on have no explicit value and continue after BuchenErnte: Edit is 101,
    ''' Teilen 102 and so on. Inserting a member here renumbers every member after it.
    ''' </summary>
    Edit
    Teilen
    WeiterNutzung
    MakeInNextYear
    KarteDrucken
    Greenspin
    Einfahrpunkt
    Düngebedarf
    Erosionsbewertung
    Beratung
    ObstSortenDIV
    ObstNützSchädlinge
    ExakteKosten
    Zusammenlegen
    GeoView
    BioGasPower
    ListeDrucken
    WebGeoView
    DüngebedarfAuswahl
    ListenOptionen
    KulturFarben
    FlurMAP
    ClearList
    Trennen
    ZuordnungenEntfernen
    DetailsEntfernen
    Delete
    ExportBiogasPower
    KulturenEntfernen
    ExportKML
    ExportValnonia
    ExportISOschlag
    ShowMaschinenInfo
    Abschliessen
    ''' <summary>
    ''' Further field menu entries.
    ''' </summary>
    Anbauplan
    Varianten
    RestSchlagTeilen
    VerschiebenSchlagkartei
    SchlagZuKill
    ElementDaten
    EintragEntfernen
    GelieligkeitszeitenSperren
    ''' <summary>
    ''' Auto-documentation: the kinds a track sequence can be given (fwpDokBereich), closing a
    ''' sequence, and the area dialog itself.
    ''' </summary>
    Rasten
    Befüllung
    FeldArbeit
    Wendestelle
    Rangieren
    Neuladen
    trenner
    AbschliessenSequenz
    Bereich

End Enum
