' Maps one JSON crop entry to typed properties, keeping dates and labels as strings while yield,
' demand value and N demand arrive as integers.
Imports Newtonsoft.Json

Namespace Valnonia.Ergebnis
Public Class Kulturen
    <JsonProperty("Unterkultur")>
    Public Property Unterkultur As String

    <JsonProperty("Kultur")>
    Public Property Kultur As String

    <JsonProperty("Variante")>
    Public Property Variante As String

    ''' <summary>
    ''' Integer fields read 0 when their key is missing, and a JSON null for them fails
    ''' deserialization.
    ''' </summary>
    <JsonProperty("Ertrag")>
    Public Property Ertrag As Integer

    <JsonProperty("Bedarfswert")>
    Public Property Bedarfswert As Integer

    ''' <summary>
    ''' Dates stay as unparsed strings in whatever format the JSON supplies.
    ''' </summary>
    <JsonProperty("PflanzSaatDatum")>
    Public Property PflanzSaatDatum As String

    <JsonProperty("Erntebeginn")>
    Public Property Erntebeginn As String

    <JsonProperty("Status")>
    Public Property Status As String

    <JsonProperty("Sorte")>
    Public Property Sorte As String

    <JsonProperty("Empfehlung")>
    Public Property Empfehlung As String

    <JsonProperty("NDuengebedarf")>
    Public Property NDuengebedarf As Integer

End Class
End Namespace
