Imports System.Xml

Namespace XmlAuftrag
''' <summary>
''' Klasse, zh tauschen von Parmaeter mit externen Programmen Parameter wie Lohnt wer mach was wann wo ect
''' </summary>
    Public Class AuftragSchlag

    ''' <summary>
    ''' Node im Xml Design, gehört zu Schlag und muss nach Fertigstellung wieder eingefügt werden
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Property Element As XmlNode

    ''' <summary>
    ''' Attribut von einem Node
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Property NameAttribute As XmlAttribute

    ''' <summary>
    ''' Ist in Designelement der Farmblickschlag
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Property FarmblickID As String

    ''' <summary>
    ''' Name des Schlages in Farmblick
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Property Name As String


    ''' <summary>
    ''' Ist im Designelement Zugeordnet auf True gesetzte, Schlag greentyre vorhanden
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Property Zugeordnet As Boolean


    ''' <summary>
    ''' Geometrina umrisse vom Schlag
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Property Punkte As New Windows.Media.PointCollection


    ''' <summary>
    ''' Links the exchanged field to the application's own field record. Element, NameAttribute and
    ''' Punkte describe the same field on the XML side. Punkte is created with the object, so
    ''' outline points can be added straight away.
    ''' </summary>
    Public Property Schlag As Datenmodel.GrundDaten.Schlaege.Schlag


End Class
End Namespace
