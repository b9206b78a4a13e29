' Declares the application's shared enums outside any namespace. Several carry Description
' attributes so that a display text can differ from the identifier, and GetEnumDescription in
' ViewModellMaster reads that attribute. Members without explicit values are numbered from 0 in
' declaration order. Inserting a member therefore shifts every later value wherever values are
' kept or compared as numbers.
Imports System.ComponentModel

Public Enum Anzeigemodi
    Flurstücke
    Gemarkungen
    Eigentümer
    Pachtvertrag
End Enum

Public Enum ArbeitsgangTyp
    Allgemein
    Gruppe
    Kultur
End Enum

Public Enum BodenprobenModus
    Erfassen
    Zuordnen
    ProbenMAP
    Alter
    Gehaltsklassen
End Enum

Public Enum FilterArten
    Alle
    Ungelesen
    Gelesen
End Enum

''' <summary>
''' VmVerpackungen uses this enum: Alle keeps every packaging, Aktiv keeps those with Anzeigen set,
''' and Ausgeblendet keeps those with geloescht set.
''' </summary>
<TypeConverter(GetType(EnumDescriptionTypeConverter))>
Public Enum FilterModi
    <Description("Alle")>
    Alle
    <Description("Nur aktive")>
    Aktiv
    <Description("Nur ausgeblendete")>
    Ausgeblendet
End Enum

''' <summary>
''' Values are fixed explicitly and leave gaps: 17 to 21 are unused, Sonstige is 22, AT_Österreich
''' is 200 and CH_Schweiz is 300. A stored integer maps back to a member only if it equals one of
''' these; casting 17 gives an undefined value that Enum.GetName can't name.
''' </summary>
<TypeConverter(GetType(EnumDescriptionTypeConverter))>
Public Enum LaenderEnum
    <Description("DE Schleswig-Holstein")>
    DE_SchleswigHolstein = 1
    <Description("DE Hamburg")>
    DE_Hamburg = 2
    <Description("DE Niedersachsen")>
    DE_Niedersachsen = 3
    <Description("DE Bremen")>
    DE_Bremen = 4
    <Description("DE Nordrhein-Westfalen")>
    DE_NordrheinWestfalen = 5
    <Description("DE Hessen")>
    DE_Hessen = 6
    <Description("DE Rheinland-Pfalz")>
    DE_RheinlandPfalz = 7
    <Description("DE Baden-Württemberg")>
    DE_BadenWürttemberg = 8
    <Description("DE Bayern")>
    DE_Bayern = 9
    <Description("DE Saarland")>
    DE_Saarland = 10
    <Description("DE Berlin")>
    DE_Berlin = 11
    <Description("DE Brandenburg")>
    DE_Brandenburg = 12
    <Description("DE Mecklenburg-Vorpommern")>
    DE_MecklenburgVorpommern = 13
    <Description("DE Sachsen")>
    DE_Sachsen = 14
    <Description("DE Sachsen-Anhalt")>
    DE_SachsenAnhalt = 15
    <Description("DE Thüringen")>
    DE_Thüringen = 16
    <Description("Sonstige")>
    Sonstige = 22
    <Description("AT Österreich")>
    AT_Österreich = 200
    <Description("CH Schweiz")>
    CH_Schweiz = 300
End Enum

''' <summary>
''' Members are numbered 0 for Alle through 9 for Organische. The Description texts differ from the
''' identifiers; for example NPK is described as NPK-Volldünger.
''' </summary>
<TypeConverter(GetType(EnumDescriptionTypeConverter))>
Public Enum MDInhalte
    <Description("Alle")>
    Alle
    <Description("N-Dünger")>
    N
    <Description("P-Dünger")>
    P
    <Description("K-Dünger")>
    K
    <Description("NP-Dünger")>
    NP
    <Description("NK-Dünger")>
    NK
    <Description("PK-Dünger")>
    PK
    <Description("NPK-Volldünger")>
    NPK
    <Description("Blattdünger")>
    Blattdünger
    <Description("Organische Dünger")>
    Organische
End Enum

Public Enum MaschinenModus
    Maschinen
    Kombinationen
    ISOxmlMaschinen
    SoloMaschinen
End Enum

Public Enum MitarbeiterModus
    Mitarbeiter
    Dienstleister
    Berater
End Enum

Public Enum NachrichtenArten
    Alle
    Empfangen
    Gesendet
End Enum

''' <summary>
''' The member Schafe carries the description Schafe/Ziegen, but code that reads the identifier sees
''' only Schafe.
''' </summary>
<TypeConverter(GetType(EnumDescriptionTypeConverter))>
Public Enum Tiergattungen
    <Description("Alle")>
    Alle
    <Description("Rinder")>
    Rinder
    <Description("Schweine")>
    Schweine
    <Description("Geflügel")>
    Geflügel
    <Description("Pferde")>
    Pferde
    <Description("Schafe/Ziegen")>
    Schafe
    <Description("Andere")>
    Andere
End Enum

<TypeConverter(GetType(EnumDescriptionTypeConverter))>
Public Enum WDTypen
    <Description("Alle")>
    Alle
    <Description("Standard")>
    Standard
    <Description("Errechnet aus Jahrestierbestand")>
    Errechnet
    <Description("Analysewerte")>
    Analyse
End Enum

Public Enum ZonenModus
    Nitratgebiet
    Phosphatgebiet
End Enum
