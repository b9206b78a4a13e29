' Maps one JSON analysis block to typed properties, with the crop entries deserialized into an
' array of Kulturen. Each preceding or intermediate crop is paired with a deduction field that
' accepts any JSON value.
Imports Newtonsoft.Json

Namespace Valnonia.Ergebnis
Public Class Nmin
    <JsonProperty("AnalyseNrNmin")>
    Public Property AnalyseNrNmin As String

    <JsonProperty("ProbeDatum")>
    Public Property ProbeDatum As String

    <JsonProperty("AnalyseDatumNmin")>
    Public Property AnalyseDatumNmin As String

    ''' <summary>
    ''' Stays Nothing when the key is absent and is empty for an empty JSON array, so callers should
    ''' handle both cases.
    ''' </summary>
    <JsonProperty("Kulturen")>
    Public Property Kulturen As Kulturen()

    <JsonProperty("BemerkungNmin")>
    Public Property BemerkungNmin As String

    <JsonProperty("Vorfrucht")>
    Public Property Vorfrucht As String

    ''' <summary>
    ''' The three Abschlag properties are Object, so a number, a string or null all pass through
    ''' unchanged.
    ''' </summary>
    <JsonProperty("VorfruchtAbschlag")>
    Public Property VorfruchtAbschlag As Object

    <JsonProperty("Zwischenfrucht")>
    Public Property Zwischenfrucht As String

    <JsonProperty("ZwischenfruchtAbschlag")>
    Public Property ZwischenfruchtAbschlag As Object

    <JsonProperty("Vorkultur")>
    Public Property Vorkultur As String

    <JsonProperty("VorkulturAbschlag")>
    Public Property VorkulturAbschlag As Object

    <JsonProperty("Eingearbeitet")>
    Public Property Eingearbeitet As String

    <JsonProperty("Erntereste")>
    Public Property Erntereste As String

End Class
End Namespace
