' Defines a second set of XML enumerations in the namespace Duengebedarf.EnniDBE2022. dunggruppe,
' duengejahrbeginn and artderwerte repeat the member names and XML texts of the EndoSH enums.
' Because they live in another namespace, they are separate types and can't be assigned to the
' EndoSH ones without a conversion, for example by name. aussaattermin here maps a wider set of
' texts than in EndoSH. bodenklimaraum has no counterpart there.
Imports System.CodeDom.Compiler
Imports System.Xml.Serialization

Namespace Duengebedarf.EnniDBE2022


    <Serializable()>
    <GeneratedCode("xsd", "4.0.30319.17929")>
    Public Enum dunggruppe
        Entengülle
        Entenmist
        Färsengülle
        Färsenmist
        Ferkelgülle
        Gänsemist
        Gärrest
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
    <GeneratedCode("xsd", "4.0.30319.17929")>
    Public Enum duengejahrbeginn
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

    <Serializable()>
    <GeneratedCode("xsd", "4.0.30319.17929")>
    Public Enum aussaattermin
        ''' <summary>
        ''' An identifier can't start with a digit, so this member is named Item1508bis1509, while
        ''' XmlEnum keeps the original text for the XML.
        ''' </summary>
        <XmlEnum(Name:="15.08. bis 15.09.")>
        Item1508bis1509
        <XmlEnum(Name:="bis 01.10.")>
        bis0110
        <XmlEnum(Name:="bis 15.08., Ernte im Ansaatjahr")>
        bis1508ErnteimAnsaatjahr
        <XmlEnum(Name:="bis 15.08., keine Ernte im Ansaatjahr")>
        bis1508keineErnteimAnsaatjahr
        <XmlEnum(Name:="bis 15.09.")>
        bis1509
        ''' <summary>
        ''' Several members share a prefix and differ only in a suffix. The serializer matches the
        ''' full text, so each variant must be spelled exactly as mapped.
        ''' </summary>
        <XmlEnum(Name:="bis 15.09., keine Ernte i. Herbst")>
        bis1509keineErnteiHerbst
        <XmlEnum(Name:="bis 15.09. Mulch-/Direktsaat")>
        bis1509MulchDirektsaat
        <XmlEnum(Name:="bis 15.09. Normalsaat")>
        bis1509Normalsaat
        <XmlEnum(Name:="bis 31.08., Ernte i. Herbst")>
        bis3108ErnteiHerbst
        <XmlEnum(Name:="bis 31.08., keine Ernte i. Herbst")>
        bis3108keineErnteiHerbst
        <XmlEnum(Name:="nach 01.10.")>
        nach0110
        <XmlEnum(Name:="nach 15.08.")>
        nach1508
        <XmlEnum(Name:="nach 15.09.")>
        nach1509
    End Enum

    <Serializable()>
    <GeneratedCode("xsd", "4.0.30319.17929")>
    Public Enum bodenklimaraum
        ''' <summary>
        ''' These members have no XmlEnum, so they are written under names like BKR_9. Their
        ''' positional values run 0 to 9 and don't equal the numbers in the names; for example
        ''' BKR_34 has the value 2.
        ''' </summary>
        BKR_9
        BKR_11
        BKR_34
        BKR_45
        BKR_46
        BKR_47
        BKR_48
        BKR_50
        BKR_51
        BKR_52
    End Enum


    <Serializable()>
    <GeneratedCode("xsd", "4.0.30319.17929")>
    <XmlTypeAttribute(TypeName:="art-der-werte")>
    Public Enum artderwerte

        STANDARD

        ANALYSE
    End Enum
End Namespace
