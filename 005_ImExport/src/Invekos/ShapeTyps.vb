Namespace Global.Datenmodell
    ''' <summary>
    ''' Layout of an imported field-geometry file, recognised by InvekosReader.DateiErkennen. The
    ''' states carry the codes of OGRreader.Länder; Unbekannt (0) is compared with Bundesland.
    ''' </summary>
    Public Enum ShapeTyps
        Unbekannt = 0
        SchleswigHolstein = 1
        Niedersachsen = 3
        NordrheinWestfalen = 5
        Hessen = 6
        RheinlandPfalz = 7
        BadenWürttemberg = 8
        Bayern = 9
        Saarland = 10
        Brandenburg = 12
        MecklenburgVorpommern = 13
        Sachsen = 14
        Sachsenanhalt = 15
        Thüringen = 16
        RheinlandPfalzLea = 17
        Helm = 88
        Österreich = 200
        JohnDeere = 1001
        GoogleKMZ = 2001
        QGSI = 2002
        Einfach = 2003
        ISO11783 = 2004
        Berufsgeossenschaft = 2005
    End Enum
End Namespace
