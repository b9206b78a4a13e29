' Enums for display and filter choices. Several are marked with EnumDescriptionTypeConverter, so
' each value can show its Description text instead of its member name. The file also holds numeric
' area codes and constant work-operation ids.
Imports System.ComponentModel

<TypeConverter(GetType(EnumDescriptionTypeConverter))>
Public Enum KulturDetailModi
    <Description("Alle")>
    Alle
    <Description("Nach Vorfrucht")>
    NachVorfrucht
    <Description("Nach Sorte")>
    NachSorte


End Enum

<TypeConverter(GetType(EnumDescriptionTypeConverter))>
Public Enum WSGAnzeigeModi

    <Description("Alle")>
    Alles
    <Description("Nur Schläge in WSG")>
    Ohne
    <Description("Nur Schläge außerhalb WSG")>
    Mit

End Enum

Public Enum FilterCommandTyp

    AlleAnzeigen
    AlleAusblenden
    NurKulturAnzeigen

End Enum

<TypeConverter(GetType(EnumDescriptionTypeConverter))>
Public Enum ZählModi

    ''' <summary>
    ''' As member 0, KulturBeginn is the value an unset ZählModi field holds.
    ''' </summary>
    <Description("Kulturbeginn")>
    KulturBeginn

    <Description("Ab Datum")>
    AbZeitpunkt

End Enum

    ''' <summary>
    ''' Values 1 to 7 and 99 equal those of the SchlagEventTyp Buchen entries with the same two
    ''' letters, so a code can be converted between the two enums by its number.
    ''' </summary>
    Public Enum Bereich
        MM = 1
        BE = 2
        PS = 3
        MD = 4
        WD = 5
        BW = 6
        ER = 7
        BR = 20
        WE = 61
        AG = 90
        KO = 99
    End Enum

    ''' <summary>
    ''' Enum der Filterung welche Ebebn Seite 1 leer
    ''' </summary>
    Public Enum FilterModusKultur

        Keine
        Gruppe
        Kultur

    End Enum

''' <summary>
''' Enum der Filterung Nimn Feld, Seite 1 leer
''' </summary>
<TypeConverter(GetType(EnumDescriptionTypeConverter))>
Public Enum NminModi

        <Description("Alle")>
        Alle

        <Description("Ohne Wert")>
        OhneWert

        <Description("Mit Wert")>
        MitWert

    End Enum

''' <summary>
''' Ids of the standard work operations (Arbeitsgang) that bookings preset.
''' </summary>
Public Class Arbeitstaetigkeit
    Public Const DüngerStreuen As Integer = 35
    Public Const WasserBerechnung As Integer = 80
End Class
