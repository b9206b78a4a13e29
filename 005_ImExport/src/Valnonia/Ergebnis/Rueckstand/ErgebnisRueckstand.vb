' Holds a residue analysis result as plain classes that Newtonsoft.Json fills from JSON or writes
' back to it. Each JsonProperty attribute fixes the JSON key, so a property can be renamed without
' changing the format. The root class groups the farm, field, sampling and sample-type sections.
Imports ImExport.Valnonia.Auftrag
Namespace Valnonia.Ergebnis.Rueckstand

    Public Class ErgebnisRueckstand
        <Newtonsoft.Json.JsonPropertyAttribute("Betrieb")>
        Public Property Betrieb As Betrieb
        <Newtonsoft.Json.JsonPropertyAttribute("Schlag")>
        Public Property Schlag As Schlag
        <Newtonsoft.Json.JsonPropertyAttribute("Probenahme")>
        Public Property Probenahme As Probenahme
        <Newtonsoft.Json.JsonPropertyAttribute("Probearten")>
        Public Property Probearten As Probearten

    End Class
    Public Class Probearten
        <Newtonsoft.Json.JsonPropertyAttribute("AnalyseDatum")>
        Public Property AnalyseDatum As String
        <Newtonsoft.Json.JsonPropertyAttribute("ProbeTyp")>
        Public Property ProbeTyp As String
        <Newtonsoft.Json.JsonPropertyAttribute("ValnoniaNr")>
        Public Property ValnoniaNr As String
        <Newtonsoft.Json.JsonPropertyAttribute("LufaNr")>
        Public Property LufaNr As String
        <Newtonsoft.Json.JsonPropertyAttribute("Bemerkung")>
        Public Property Bemerkung As String
        <Newtonsoft.Json.JsonPropertyAttribute("Datenbank")>
        Public Property Datenbank As Datenbank
        ''' <summary>
        ''' Typed as Object, so Newtonsoft keeps whatever the JSON holds here as a JToken tree
        ''' (JObject, JArray or a value) and leaves it unparsed.
        ''' </summary>
        <Newtonsoft.Json.JsonPropertyAttribute("QS")>
        Public Property QS As Object
        <Newtonsoft.Json.JsonPropertyAttribute("Untersuchungsspektrum")>
        Public Property Untersuchungsspektrum As Object
    End Class

    Public Class Probenahme
        <Newtonsoft.Json.JsonPropertyAttribute("NameProbenehmer")>
        Public Property NameProbenehmer As String

        <Newtonsoft.Json.JsonPropertyAttribute("Datum")>
        Public Property Datum As String

        <Newtonsoft.Json.JsonPropertyAttribute("Uhrzeit")>
        Public Property Uhrzeit As String
    End Class

    Public Class Schlag
        <Newtonsoft.Json.JsonPropertyAttribute("Schlagbezeichnung")>
        Public Property Schlagbezeichnug As String

        <Newtonsoft.Json.JsonPropertyAttribute("QSNr")>
        Public Property QSNr As String

        <Newtonsoft.Json.JsonPropertyAttribute("Satznummer")>
        Public Property Satznummer As String

        ''' <summary>
        ''' Non-nullable, so a missing key leaves 0.
        ''' </summary>
        <Newtonsoft.Json.JsonPropertyAttribute("Schlaggroesse")>
        Public Property Schlaggroesse As Double

        ''' <summary>
        ''' Nullable, so an absent or null value stays Nothing rather than 0.
        ''' </summary>
        <Newtonsoft.Json.JsonPropertyAttribute("Satzgroesse")>
        Public Property Satzgroesse As Double?

        <Newtonsoft.Json.JsonPropertyAttribute("PlanNr")>
        Public Property PlanNr As String
    End Class
End Namespace
