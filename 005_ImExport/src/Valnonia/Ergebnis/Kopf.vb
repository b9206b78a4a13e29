' Maps a header JSON object onto typed properties through Newtonsoft attributes, pairing each
' property with a key of the same spelling. Most fields stay strings, so no format checks happen
' here. The three coordinate properties are nested objects that Newtonsoft builds alongside this
' one.
Imports Newtonsoft.Json

Namespace Valnonia.Ergebnis
Public Class Kopf
    <JsonProperty("Probenart")>
    Public Property Probenart As String

    <JsonProperty("KundenNr")>
    Public Property KundenNr As String

    <JsonProperty("Name")>
    Public Property Name As String

    <JsonProperty("Ort")>
    Public Property Ort As String

    <JsonProperty("NameProbenehmer")>
    Public Property NameProbenehmer As String

    <JsonProperty("AuftragsNr")>
    Public Property AuftragsNr As String

    <JsonProperty("PlanNr")>
    Public Property PlanNr As String

    <JsonProperty("Schlagbezeichnung")>
    Public Property Schlagbezeichnung As String

    <JsonProperty("Gemarkung")>
    Public Property Gemarkung As String

    ''' <summary>
    ''' A non-nullable Double, so a missing key leaves 0, and a JSON null makes Newtonsoft throw
    ''' during deserialization.
    ''' </summary>
    <JsonProperty("Schlaggroesse")>
    Public Property Schlaggroesse As Double

    ''' <summary>
    ''' Typed Object, so it holds whatever the JSON delivers (a number, a string or a token), and
    ''' readers must test its runtime type first.
    ''' </summary>
    <JsonProperty("Satzgroesse")>
    Public Property Satzgroesse As Object

    <JsonProperty("LeitungenProbebereich")>
    Public Property LeitungenProbebereich As String

    <JsonProperty("SatzNr")>
    Public Property SatzNr As String

    <JsonProperty("Freiland")>
    Public Property Freiland As String

    <JsonProperty("QSNr")>
    Public Property QSNr As String

    ''' <summary>
    ''' Each nested object stays Nothing when its key is absent, so callers must check before
    ''' dereferencing.
    ''' </summary>
    <JsonProperty("KoordinatenEinzelpunkt")>
    Public Property KoordinatenEinzelpunkt As KoordinatenEinzelpunkt

    <JsonProperty("KoordinatenFlaeche")>
    Public Property KoordinatenFlaeche As KoordinatenFlaeche

    <JsonProperty("KoordinatenProbenahme")>
    Public Property KoordinatenProbenahme As KoordinatenProbenahme

End Class
End Namespace
