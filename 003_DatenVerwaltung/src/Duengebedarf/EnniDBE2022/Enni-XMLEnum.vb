' Maps the coded values of an XML exchange format onto VB enumerations for XmlSerializer. The
' values cover nutrient-carrier units, crop and land-use classes, soil and humus classes,
' fertiliser and manure groups, and grazing animals. A member is written to XML as its own name
' unless an XmlEnumAttribute gives the exact text. That attribute is needed wherever the schema
' value holds spaces, hyphens, slashes, commas, dots or a leading digit. EnniDBE2022 and
' EnniDBE2023 declare same-named but separate types, and the later set adds members, which shifts
' some integer values. Code that moves values between the two sets should therefore match by
' member name or XML text, not by integer.
Imports System.Xml.Serialization

Namespace Duengebedarf.EnniDBE2022

    ''' <summary>
    ''' XmlTypeAttribute sets the XML type name to the hyphenated form that a VB identifier cannot
    ''' hold; enums here without it keep their VB name as type name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.17929"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([TypeName]:="einheit-naehrstofftraeger")>  _
    Public Enum einheitnaehrstofftraeger

        ''' <summary>
        ''' The unit texts contain spaces and a slash, so XmlEnumAttribute supplies them; reading
        ''' any other spelling, for example without the spaces, makes XmlSerializer throw an
        ''' InvalidOperationException.
        ''' </summary>
        <System.Xml.Serialization.XmlEnumAttribute("kg / cbm")>  _
        kgcbm

        <System.Xml.Serialization.XmlEnumAttribute("kg / t")>  _
        kgt

        <System.Xml.Serialization.XmlEnumAttribute("kg / dt")>  _
        kgdt

        <System.Xml.Serialization.XmlEnumAttribute("kg / hl")>  _
        kghl
    End Enum

    ''' <summary>
    ''' With no XmlEnumAttribute, the XML text is the member name exactly, underscores included, so
    ''' renaming a member changes what is written and read; values count from 0 in order, VERBLEIBT
    ''' = 0 up to NICHT_ABGEFROREN_EINARBEITUNG_HERBST = 4.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.17929"),  _
     System.SerializableAttribute()>  _
    Public Enum ernterueckstand

        VERBLEIBT

        ABGEFAHREN

        ABGEFROREN

        NICHT_ABGEFROREN_EINARBEITUNG_FRUEHJAHR

        NICHT_ABGEFROREN_EINARBEITUNG_HERBST
    End Enum

    ''' <summary>
    ''' Members count from 0 in declaration order, so HERBSTANSAAT is 3 here, while in EnniDBE2023
    ''' it is 4.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.17929"),  _
     System.SerializableAttribute()>  _
    Public Enum fruchtklasse

        ''' <summary>
        ''' A VB identifier cannot contain a hyphen, so hyphenated schema values need
        ''' XmlEnumAttribute and the member names just drop the hyphen.
        ''' </summary>
        <System.Xml.Serialization.XmlEnumAttribute("VORFRUCHT-ACKERBAU")>
        VORFRUCHTACKERBAU

        <System.Xml.Serialization.XmlEnumAttribute("VORFRUCHT-GARTENBAU")>
        VORFRUCHTGARTENBAU

        <System.Xml.Serialization.XmlEnumAttribute("VORFRUCHT-GRUENLAND")>
        VORFRUCHTGRUENLAND

        HERBSTANSAAT

        HAUPTFRUCHT

        ZWEITFRUCHT

        GRUENLAND

        GARTENBAU

        <System.Xml.Serialization.XmlEnumAttribute("GARTENBAU-VORFRUCHT-ACKERBAU")>
        GARTENBAUVORFRUCHTACKERBAU

        <System.Xml.Serialization.XmlEnumAttribute("GARTENBAU-VORFRUCHT-GRUENLAND")>
        GARTENBAUVORFRUCHTGRUENLAND

        <System.Xml.Serialization.XmlEnumAttribute("GARTENBAU-VORFRUCHT-GARTENBAU")>
        GARTENBAUVORFRUCHTGARTENBAU
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.17929"),  _
     System.SerializableAttribute()>  _
    Public Enum gehaltsklasse

        A

        B

        C

        D

        E

        F
    End Enum

    ''' <summary>
    ''' Underscores are legal both in VB identifiers and in the XML text, so these members serialize
    ''' unchanged without any attribute.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.17929"),  _
     System.SerializableAttribute()>  _
    Public Enum humusklasse

        HUMUSARM

        STARK_HUMOS

        SEHR_STARK_HUMOS

        ANMOORIG

        HOCHMOOR

        NIEDERMOOR
    End Enum

    ''' <summary>
    ''' Names with umlauts are written to XML with those characters as they stand; only the
    ''' hyphenated groups carry XmlEnumAttribute.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.17929"),  _
     System.SerializableAttribute()>  _
    Public Enum mineralduengergruppe

        Stickstoffdünger

        Phosphatdünger

        Kalidünger

        ''' <summary>
        ''' The hyphen in the XML value is why this and the later compound groups need the
        ''' attribute, while Kalkdünger between them does not.
        ''' </summary>
        <System.Xml.Serialization.XmlEnumAttribute("Mg-Dünger")>
        MgDünger

        Kalkdünger

        <System.Xml.Serialization.XmlEnumAttribute("PK-Dünger")>
        PKDünger

        <System.Xml.Serialization.XmlEnumAttribute("NP-Dünger")>
        NPDünger

        <System.Xml.Serialization.XmlEnumAttribute("NPK-Dünger")>
        NPKDünger

        <System.Xml.Serialization.XmlEnumAttribute("NK-Dünger")>
        NKDünger

        <System.Xml.Serialization.XmlEnumAttribute("NMG-Dünger")>
        NMGDünger
    End Enum

    ''' <summary>
    ''' Same members in the same order in both namespaces (WIRTSCHAFTSDUENGER = 0, MINERALDUENGER =
    ''' 1, SONSTIGE = 2), so an integer cast between the two sets lands on the same member here,
    ''' unlike fruchtklasse and nutzungsart.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.17929"),  _
     System.SerializableAttribute()>  _
    Public Enum naehrstofftraegerart

        WIRTSCHAFTSDUENGER

        MINERALDUENGER

        SONSTIGE
    End Enum

    ''' <summary>
    ''' KEINEAUFZEICHNUNGSPFLICHT is 3 here but 6 in EnniDBE2023, so a stored integer read with the
    ''' other set gives a different member.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.17929"),  _
     System.SerializableAttribute()>  _
    Public Enum nutzungsart

        ACKER

        GRUENLAND

        GARTENBAU

        <System.Xml.Serialization.XmlEnumAttribute("KEINE-AUFZEICHNUNGSPFLICHT")>
        KEINEAUFZEICHNUNGSPFLICHT
    End Enum

    ''' <summary>
    ''' The umlaut names are the XML text as well; list and order match the EnniDBE2023 type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.17929"),  _
     System.SerializableAttribute()>  _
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

End Namespace

Namespace Duengebedarf.EnniDBE2023

    ''' <summary>
    ''' XmlTypeAttribute supplies the hyphenated type name; both members serialize as their own
    ''' names.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([TypeName]:="art-der-werte")>  _
    Public Enum artderwerte

        STANDARD

        ANALYSE
    End Enum

    ''' <summary>
    ''' Every member carries XmlEnumAttribute because each XML value contains dots and spaces; the
    ''' VB names are compressed forms of those texts and are never what gets written.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.9037.0"),  _
     System.SerializableAttribute()>  _
    Public Enum aussaattermin

        ''' <summary>
        ''' This XML text begins with a digit, which no VB identifier may, so the member name gets
        ''' an Item prefix.
        ''' </summary>
        <System.Xml.Serialization.XmlEnumAttribute("15.08. bis 15.09.")>
        Item1508bis1509

        <System.Xml.Serialization.XmlEnumAttribute("bis 01.10.")>
        bis0110

        <System.Xml.Serialization.XmlEnumAttribute("bis 15.08., Ernte im Ansaatjahr")>
        bis1508ErnteimAnsaatjahr

        <System.Xml.Serialization.XmlEnumAttribute("bis 15.08., keine Ernte im Ansaatjahr")>
        bis1508keineErnteimAnsaatjahr

        <System.Xml.Serialization.XmlEnumAttribute("bis 15.09.")>
        bis1509

        <System.Xml.Serialization.XmlEnumAttribute("bis 15.09., keine Ernte i. Herbst")>
        bis1509keineErnteiHerbst

        <System.Xml.Serialization.XmlEnumAttribute("bis 15.09. Mulch-/Direktsaat")>
        bis1509MulchDirektsaat

        <System.Xml.Serialization.XmlEnumAttribute("bis 15.09. Normalsaat")>
        bis1509Normalsaat

        <System.Xml.Serialization.XmlEnumAttribute("bis 31.08., Ernte i. Herbst")>
        bis3108ErnteiHerbst

        <System.Xml.Serialization.XmlEnumAttribute("bis 31.08., keine Ernte i. Herbst")>
        bis3108keineErnteiHerbst

        <System.Xml.Serialization.XmlEnumAttribute("nach 01.10.")>
        nach0110

        <System.Xml.Serialization.XmlEnumAttribute("nach 15.08.")>
        nach1508

        <System.Xml.Serialization.XmlEnumAttribute("nach 15.09.")>
        nach1509
    End Enum

    ''' <summary>
    ''' A member's integer is its position, not the number in its name: BKR_9 = 0, BKR_11 = 1,
    ''' BKR_52 = 9; the XML text is the full name with its underscore.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.9037.0"),  _
     System.SerializableAttribute()>  _
    Public Enum bodenklimaraum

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

    ''' <summary>
    ''' JANUAR = 0 through DEZEMBER = 11, so a calendar month number is the integer value plus one.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.9037.0"),  _
     System.SerializableAttribute()>  _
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

    ''' <summary>
    ''' Klärschlamm = 37 and SonstigerorganischerDünger = 38 follow the alphabetical run, so
    ''' inserting a new member alphabetically would change the integers of every member after it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.9037.0"),  _
     System.SerializableAttribute()>  _
    Public Enum dunggruppe

        Entengülle

        Entenmist

        Färsengülle

        Färsenmist

        Ferkelgülle

        Gänsemist

        Gärrest

        ''' <summary>
        ''' The XML value holds a comma and a space, both dropped from the member name.
        ''' </summary>
        <System.Xml.Serialization.XmlEnumAttribute("Hähnchen, Mastelterntiere")>
        HähnchenMastelterntiere

        Hähnchenmist

        Kälbergülle

        Kälbermist

        Kaninchenmist

        Kompost

        <System.Xml.Serialization.XmlEnumAttribute("Legehennen - HTK")>
        LegehennenHTK

        Legehennengülle

        Mastbullengülle

        Mastbullenmist

        <System.Xml.Serialization.XmlEnumAttribute("Mastschw.-Gülle")>
        MastschwGülle

        <System.Xml.Serialization.XmlEnumAttribute("Mastschw.-Mist")>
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

        <System.Xml.Serialization.XmlEnumAttribute("Sonstiger organischer Dünger")>
        SonstigerorganischerDünger
    End Enum

    ''' <summary>
    ''' Same members, XML texts and integer order as the EnniDBE2022 type, yet a distinct type, so
    ''' values pass between them only by conversion.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([TypeName]:="einheit-naehrstofftraeger")>  _
    Public Enum einheitnaehrstofftraeger

        <System.Xml.Serialization.XmlEnumAttribute("kg / cbm")>
        kgcbm

        <System.Xml.Serialization.XmlEnumAttribute("kg / t")>
        kgt

        <System.Xml.Serialization.XmlEnumAttribute("kg / dt")>
        kgdt

        <System.Xml.Serialization.XmlEnumAttribute("kg / hl")>
        kghl
    End Enum

    ''' <summary>
    ''' Matches the EnniDBE2022 type member for member.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.9037.0"),  _
     System.SerializableAttribute()>  _
    Public Enum ernterueckstand

        VERBLEIBT

        ABGEFAHREN

        ABGEFROREN

        NICHT_ABGEFROREN_EINARBEITUNG_FRUEHJAHR

        NICHT_ABGEFROREN_EINARBEITUNG_HERBST
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.9037.0"),  _
     System.SerializableAttribute()>  _
    Public Enum fruchtklasse

        <System.Xml.Serialization.XmlEnumAttribute("VORFRUCHT-ACKERBAU")>
        VORFRUCHTACKERBAU

        <System.Xml.Serialization.XmlEnumAttribute("VORFRUCHT-GARTENBAU")>
        VORFRUCHTGARTENBAU

        <System.Xml.Serialization.XmlEnumAttribute("VORFRUCHT-GRUENLAND")>
        VORFRUCHTGRUENLAND

        ''' <summary>
        ''' Inserted at position 3, this moves HERBSTANSAAT and every later member up by one
        ''' compared with EnniDBE2022.
        ''' </summary>
        <System.Xml.Serialization.XmlEnumAttribute("VORFRUCHT-KA")>
        VORFRUCHTKA

        HERBSTANSAAT

        HAUPTFRUCHT

        ZWEITFRUCHT

        GRUENLAND

        GARTENBAU

        <System.Xml.Serialization.XmlEnumAttribute("GARTENBAU-VORFRUCHT-ACKERBAU")>
        GARTENBAUVORFRUCHTACKERBAU

        <System.Xml.Serialization.XmlEnumAttribute("GARTENBAU-VORFRUCHT-GRUENLAND")>
        GARTENBAUVORFRUCHTGRUENLAND

        <System.Xml.Serialization.XmlEnumAttribute("GARTENBAU-VORFRUCHT-GARTENBAU")>
        GARTENBAUVORFRUCHTGARTENBAU

        <System.Xml.Serialization.XmlEnumAttribute("GARTENBAU-VORFRUCHT-KA")>
        GARTENBAUVORFRUCHTKA
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.9037.0"),  _
     System.SerializableAttribute()>  _
    Public Enum gehaltsklasse

        A

        B

        C

        D

        E

        F
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.9037.0"),  _
     System.SerializableAttribute()>  _
    Public Enum humusklasse

        HUMUSARM

        STARK_HUMOS

        SEHR_STARK_HUMOS

        ANMOORIG

        HOCHMOOR

        NIEDERMOOR
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.9037.0"),  _
     System.SerializableAttribute()>  _
    Public Enum mineralduengergruppe

        Stickstoffdünger

        Phosphatdünger

        Kalidünger

        <System.Xml.Serialization.XmlEnumAttribute("Mg-Dünger")>
        MgDünger

        Kalkdünger

        <System.Xml.Serialization.XmlEnumAttribute("PK-Dünger")>
        PKDünger

        <System.Xml.Serialization.XmlEnumAttribute("NP-Dünger")>
        NPDünger

        <System.Xml.Serialization.XmlEnumAttribute("NPK-Dünger")>
        NPKDünger

        <System.Xml.Serialization.XmlEnumAttribute("NK-Dünger")>
        NKDünger

        <System.Xml.Serialization.XmlEnumAttribute("NMG-Dünger")>
        NMGDünger
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.9037.0"),  _
     System.SerializableAttribute()>  _
    Public Enum naehrstofftraegerart

        WIRTSCHAFTSDUENGER

        MINERALDUENGER

        SONSTIGE
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.9037.0"),  _
     System.SerializableAttribute()>  _
    Public Enum nutzungsart

        ACKER

        GRUENLAND

        GARTENBAU

        ''' <summary>
        ''' These three combined land uses come before KEINEAUFZEICHNUNGSPFLICHT, which pushes it
        ''' from 3 to 6.
        ''' </summary>
        <System.Xml.Serialization.XmlEnumAttribute("ACKER-GARTENBAU")>
        ACKERGARTENBAU

        <System.Xml.Serialization.XmlEnumAttribute("ACKER-GRUENLAND")>
        ACKERGRUENLAND

        <System.Xml.Serialization.XmlEnumAttribute("GRUENLAND-GARTENBAU")>
        GRUENLANDGARTENBAU

        <System.Xml.Serialization.XmlEnumAttribute("KEINE-AUFZEICHNUNGSPFLICHT")>
        KEINEAUFZEICHNUNGSPFLICHT
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.9037.0"),  _
     System.SerializableAttribute()>  _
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
End Namespace
