' Defines the enumerations used to read and write fertiliser-planning XML with XmlSerializer, in
' the namespace Duengebedarf.EndoSH. The serializer writes and reads each member by its text, not
' its number, so that text must match the data exactly. Members whose XML text contains spaces,
' hyphens, dots or commas carry an XmlEnum attribute naming that text. All other members are
' written under their identifier. Two of the types also rename the XML type itself with
' XmlTypeAttribute. Serializable marks every type for runtime serialization.
Imports System.CodeDom.Compiler
Imports System.Xml.Serialization

Namespace Duengebedarf.EndoSH
    <Serializable()>
    <GeneratedCode("xsd", "4.8.3928.0")>
    Public Enum mineralduengergruppe
        Stickstoffdünger
        Phosphatdünger
        Kalidünger
        ''' <summary>
        ''' An identifier can't contain a hyphen, so XmlEnum maps MgDünger to the text Mg-Dünger. On
        ''' reading, XmlSerializer rejects any other spelling with an error.
        ''' </summary>
        <XmlEnum("Mg-Dünger")>
        MgDünger
        Kalkdünger
        <XmlEnum("PK-Dünger")>
        PKDünger
        <XmlEnum("NP-Dünger")>
        NPDünger
        <XmlEnum("NPK-Dünger")>
        NPKDünger
        <XmlEnum("NK-Dünger")>
        NKDünger
        <XmlEnum("NMG-Dünger")>
        NMGDünger
    End Enum

    <Serializable()>
    <GeneratedCode("xsd", "4.8.3928.0")>
    Public Enum gehaltsklasse
        A
        B
        C
        D
        E
        F
    End Enum

    <Serializable()>
    <GeneratedCode("xsd", "4.8.3928.0")>
    <XmlTypeAttribute(TypeName:="einheit-naehrstofftraeger")>
    Public Enum einheitnaehrstofftraeger
        <XmlEnum("kg / cbm")>
        kgcbm
        <XmlEnum("kg / t")>
        kgt
        <XmlEnum("kg / dt")>
        kgdt
        <XmlEnum("kg / hl")>
        kghl
    End Enum

    <Serializable()>
    <GeneratedCode("xsd", "4.8.3928.0")>
    Public Enum dunggruppe
        Entengülle
        Entenmist
        Färsengülle
        Färsenmist
        Ferkelgülle
        Gänsemist
        Gärrest
        ''' <summary>
        ''' The comma and space in this text can't appear in an identifier, so the mapped text must
        ''' be kept exactly as given for existing XML to read back.
        ''' </summary>
        <XmlEnum("Hähnchen, Mastelterntiere")>
        HähnchenMastelterntiere
        Hähnchenmist
        Kälbergülle
        Kälbermist
        Kaninchenmist
        Kompost
        <XmlEnum("Legehennen - HTK")>
        LegehennenHTK
        Legehennengülle
        Mastbullengülle
        Mastbullenmist
        <XmlEnum("Mastschw.-Gülle")>
        MastschwGülle
        <XmlEnum("Mastschw.-Mist")>
        MastschwMist
        Milchkuhgülle
        Milchkuhmist
        Mischgülle
        Mischmist
        Pferdemist
        Pilzkultursubstrat
        Pilzsubstrat
        Putenmist
        Reinigungswasser
        Rindergülle
        Rindermist
        Rinderjauche
        Sauengülle
        Schafmist
        Schweinegülle
        Schweinejauche
        Schweinemist
        Ziegenmist
        Klärschlamm
        <XmlEnum("Sonstiger organischer Dünger")>
        SonstigerorganischerDünger
    End Enum

    <Serializable()>
    <GeneratedCode("xsd", "4.8.3928.0")>
    Public Enum humusklasse
        HUMUSARM
        STARK_HUMOS
        SEHR_STARK_HUMOS
        ANMOORIG
        HOCHMOOR
        NIEDERMOOR
    End Enum

    <Serializable()>
    <GeneratedCode("xsd", "4.8.3928.0")>
    Public Enum naturraum
        Marsch
        Geest
        Hügelland
    End Enum


    <Serializable()>
    <GeneratedCode("xsd", "4.8.3928.0")>
    Public Enum aussaattermin
        ''' <summary>
        ''' This uses the named-argument form of XmlEnum. The texts contain spaces and dots that the
        ''' member names leave out.
        ''' </summary>
        <XmlEnum(Name:="bis 15.09.")>
        bis1509
        <XmlEnum(Name:="bis 01.10.")>
        bis0110
        <XmlEnum(Name:="nach 15.09.")>
        nach1509
        <XmlEnum(Name:="nach 01.10.")>
        nach0110
    End Enum

    <Serializable()> _
    <GeneratedCode("xsd", "4.8.3928.0")> _
    Public Enum naehrstofftraegerart

        WIRTSCHAFTSDUENGER

        MINERALDUENGER

        SONSTIGE
    End Enum

    <Serializable()>
    <GeneratedCode("xsd", "4.8.3928.0")>
    Public Enum weidetierart
        Geflügel
        Kälber
        Jungrinder
        Milchkühe
        Mutterkühe
        Ochsen
        Pferde
        Schafe
        Ziegen
        Sonstige
    End Enum

    <Serializable()>
    <GeneratedCode("xsd", "4.8.3928.0")>
    Public Enum ernterueckstand
        VERBLEIBT
        ABGEFAHREN
        ABGEFROREN
        NICHT_ABGEFROREN_EINARBEITUNG_FRUEHJAHR
        NICHT_ABGEFROREN_EINARBEITUNG_HERBST
    End Enum

    <Serializable()>
    <GeneratedCode("xsd", "4.8.3928.0")>
    Public Enum nutzungsart

        ACKER

        GRUENLAND

        GARTENBAU

        ''' <summary>
        ''' This is the only member of nutzungsart with a mapped text. The other three, such as
        ''' ACKER, are written under their own names.
        ''' </summary>
        <XmlEnum("KEINE-AUFZEICHNUNGSPFLICHT")>
        KEINEAUFZEICHNUNGSPFLICHT
    End Enum

    <Serializable()>
    <GeneratedCode("xsd", "4.8.3928.0")>
    <XmlTypeAttribute(TypeName:="art-der-werte")>
    Public Enum artderwerte

        STANDARD

        ANALYSE
    End Enum


    <Serializable()>
    <GeneratedCode("xsd", "4.8.3928.0")>
    Public Enum fruchtklasse
        ''' <summary>
        ''' Hyphenated texts map to joined identifiers. Members without the attribute, such as
        ''' HERBSTANSAAT, are written exactly as named.
        ''' </summary>
        <XmlEnum("VORFRUCHT-ACKERBAU")>
        VORFRUCHTACKERBAU
        <XmlEnum("VORFRUCHT-GARTENBAU")>
        VORFRUCHTGARTENBAU
        <XmlEnum("VORFRUCHT-GRUENLAND")>
        VORFRUCHTGRUENLAND
        HERBSTANSAAT
        ERSTEFRUCHT
        ZWEITEFRUCHT
        GRUENLAND
        GARTENBAU
        <XmlEnum("GARTENBAU-VORFRUCHT-ACKERBAU")>
        GARTENBAUVORFRUCHTACKERBAU
        <XmlEnum("GARTENBAU-VORFRUCHT-GRUENLAND")>
        GARTENBAUVORFRUCHTGRUENLAND
        <XmlEnum("GARTENBAU-VORFRUCHT-GARTENBAU")>
        GARTENBAUVORFRUCHTGARTENBAU
    End Enum

    <Serializable()>
    <GeneratedCode("xsd", "4.8.3928.0")>
    Public Enum duengejahrbeginn
        ''' <summary>
        ''' Members are numbered 0 to 11 by position, so converting from a month number needs an
        ''' offset of one: JANUAR is 0 and DEZEMBER is 11.
        ''' </summary>
        JANUAR
        FEBRUAR
        MAERZ
        APRIL
        MAI
        JUNI
        JULI
        AUGUST
        SEPTEMBER
        OKTOBER
        NOVEMBER
        DEZEMBER
    End Enum


End Namespace
