Namespace Duengebedarf
    ''' <summary>
    ''' Ids of the fertiliser-need models as stored in BerechnungErgebnis.Modell and looked up in
    ''' Stammdaten.DuengeModell. The state models carry the number of their state (LaenderEnum).
    ''' </summary>
    Public Enum DuengungsModelle As Integer
        Hand = 0
        Endo_SH = 1
        ENNI = 3
        HE = 6
        RLP = 7
        BW = 8
        BY = 9
        Valnonia = 107
        BWonline = 108
    End Enum
End Namespace
