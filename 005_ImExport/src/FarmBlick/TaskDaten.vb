' Holds one task's data as plain properties: an XML document, two integers, a string-to-string
' link map, and two target quantities that each have a Boolean flag. It has no logic.
Imports ASCommunication
Imports Datenmodel
Imports Datenmodel.Stuff.KeyFunktionen
Imports MapViewer
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Namespace FarmBlick

    Public Class TaskDaten
        Public Property XML As Xml.XmlDocument
        Public Property Bereich1 As Integer
        Public Property Bereich2 As Integer
        ''' <summary>
        ''' The dictionary is created with each instance, so callers can add entries without first
        ''' assigning one.
        ''' </summary>
        Public Property SchlagVerlinkung As New Dictionary(Of String, String)
        Public Property ZielMenge1 As Double
        Public Property ZielMenge2 As Double
        Public Property Ziel1KöM2 As Boolean
        Public Property Ziel2KöM2 As Boolean

    End Class

End Namespace
