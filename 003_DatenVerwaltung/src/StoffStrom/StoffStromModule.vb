' Enumerations for material-flow bookings: the booking module to open, the category of a material,
' how an entry is recorded and a selection of intakes and outputs. Several members carry a
' DescriptionAttribute from System.ComponentModel with German descriptive text. Every value is set
' explicitly, so integers stored or passed elsewhere stay stable when members are added or
' reordered.
Imports System.ComponentModel
Namespace StoffStrom
    ''' <summary>
    ''' The booking module that ZeigeErfassung asks the host to open; the numbers are the host's
    ''' booking areas (MD = 4, WD = 5).
    ''' </summary>
    Public Enum ModulModus As Integer
        Mineraldünger = 4
        Wirtschaftsdünger = 5
    End Enum
    ''' <summary>
    ''' Wirtschaftsdünger is 9 here but 5 in ModulModus, so the two types are not interchangeable by
    ''' integer.
    ''' </summary>
    Public Enum StoffKategorien As Integer
        Saatgut = 0
        Dung = 1
        Tier = 2
        Futtermittel = 3
        TierischesProdukt = 4
        Pflanzenbau = 5
        Milch = 6
        TierSG = 7
        Substrat = 8
        Wirtschaftsdünger = 9
        PflanzenbauOGS = 10
    End Enum

    ''' <summary>
    ''' The DescriptionAttribute texts are read only through reflection; member names and values are
    ''' unaffected by them.
    ''' </summary>
    Public Enum ErfassungsModus As Integer
        <Description("Zugang")>
        Zugang = 0
        <Description("Abgabe")>
        Abgabe = 1
        <Description("Eigenmaterial")>
        Eigenmaterial = 2

    End Enum

    ''' <summary>
    ''' Values group by hundreds: 0 to 2 are overall choices, 101 to 107 intakes and 201 to 210
    ''' outputs, so integer division by 100 gives 1 for an intake and 2 for an output (206 \ 100 =
    ''' 2).
    ''' </summary>
    Public Enum AufAbnahmeModi As Integer
        <Description("Alle")>
        Alle = 0
        <Description("Zugänge")>
        Zugänge = 1
        <Description("Abgänge")>
        Abgänge = 2
        <Description("Zugang Saatgut")>
        ZuSaatgut = 101
        <Description("Zugang Futtermittel")>
        ZuFuttermittel = 102
        <Description("Zugang Tiere")>
        ZuTiere = 103
        <Description("Zugang org. Dünger")>
        ZuOrgDünger = 104
        <Description("Zugang Mineraldünger")>
        ZuMineralDünger = 105
        <Description("Zugang Wirtschaftsdünger")>
        ZuWirtDünger = 106
        <Description("Zugang Substrat Biogasanlage")>
        ZuSubstratBG = 107

        <Description("Abgabe tierisches Produk")>
        AbTierischesProdukt = 201
        <Description("Abgabe pfl. Prdukte")>
        AbPflanzlichesProdukt = 202
        <Description("Abgage Grobfutter")>
        AbGrobFutter = 203
        <Description("Abgabe Nutztier Schlachtgewicht")>
        AbNutztierSchlacht = 204
        <Description("Abgabe organische Dünger")>
        AbOrgDünger = 205
        <Description("Abgabe Mineraldünger")>
        AbMieralDünger = 206
        <Description("Abgabe Saatgut")>
        AbSaatgut = 207
        <Description("Abgabe Wirtschaftsdünger")>
        AbWirtDünger = 208
        <Description("Abgabe Milch")>
        AbMilch = 209
        <Description("Abgabe pfl. Prdukte OGS")>
        AbPflanzlichesProduktOGS = 210
    End Enum
End Namespace
