' Order data for Json.NET, with two flags under hyphenated JSON keys, a list and two nested
' objects.
Imports Newtonsoft.Json
Namespace Valnonia.Auftrag
Public Class Stickstoff
    ''' <summary>
    ''' Hyphens are not allowed in VB names, so JsonProperty supplies the JSON key.
    ''' </summary>
    <JsonProperty("NO3-N")>
    Property NO3N As Boolean

    <JsonProperty("NH4-N")>
    Property NH4N As Boolean
    ''' <summary>
    ''' Starts as an empty list rather than Nothing, so it stays empty when the JSON omits this key.
    ''' </summary>
    Property KulturNmin As New List(Of KulturNmin)
    Property Duengemittel As Duengemittel
    Property Abschlaege As Abschlaege
End Class
End Namespace
