' Maps a small JSON object of order, customer and sample-type strings.
Imports Newtonsoft.Json

Namespace Valnonia.Ergebnis.Rueckstand
Public Class Betrieb

    <JsonProperty("AuftragsNr")>
    Public Property AuftragsNr As String

    ''' <summary>
    ''' The key is spelled Kundennr here, not KundenNr as in Kopf, and serialization writes this
    ''' exact spelling.
    ''' </summary>
    <JsonProperty("Kundennr")>
    Public Property Kundennr As String

    <JsonProperty("Name")>
    Public Property Name As String

    <JsonProperty("Ort")>
    Public Property Ort As String

    <JsonProperty("Probenart")>
    Public Property Probenart As String
End Class
End Namespace
