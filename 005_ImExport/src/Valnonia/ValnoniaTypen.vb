Namespace Valnonia
    ''' <summary>Nmin sample variant (growth speed, season) or sampling stage of a planting.</summary>
    Public Enum ProbenInfoArt
        Früh
        Standart
        Herbst
        ÜberWinter
        Schnell
        Mittelschnell
        Langsam
        VorPflanzung
        VorSaat
        NachPflanzung
        NachSaat
        ErnteIn25Tage
        Abschlussmessung
    End Enum

    ''' <summary>The kind of a sample ordered at the lab; Keine when none is chosen.</summary>
    Public Enum ValnoniaProbenArt
        Keine
        Bodenprobe
        Rueckstandsprobe
    End Enum

    ''' <summary>An organic fertilising of the previous year sent with an Nmin order.</summary>
    Public Class VmOrgDung
        Public Property Datum As Date
        Public Property Art As String
        Public Property Einheit As String
        Public Property Menge As Double
        Public Property NWert As Double
    End Class

    ''' <summary>A mineral fertilising sent with an Nmin order.</summary>
    Public Class VmMinDung
        Public Property Datum As Date
        Public Property Name As String
        Public Property NGehalt As Double
        Public Property NWert As Double
    End Class
End Namespace
