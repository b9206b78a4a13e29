' Maps one JSON analysis block to typed properties, holding soil-layer labels and an array of
' Boden entries.
Imports Newtonsoft.Json

Namespace Valnonia.Ergebnis
Public Class PK
    <JsonProperty("AnalyseNrPK")>
    Public Property AnalyseNrPK As String

    <JsonProperty("ProbeDatum")>
    Public Property ProbeDatum As String

    <JsonProperty("AnalyseDatumPK")>
    Public Property AnalyseDatumPK As String

    ''' <summary>
    ''' The JSON keys contain hyphens that VB identifiers cannot hold, so the attributes carry the
    ''' exact key text.
    ''' </summary>
    <JsonProperty("Bodenart0-30cm")>
    Public Property Bodenart030cm As String

    <JsonProperty("Bodenart30-60cm")>
    Public Property Bodenart3060cm As String

    <JsonProperty("Bodenart60-90cm")>
    Public Property Bodenart6090cm As String

    <JsonProperty("Boden")>
    Public Property Boden As Boden()

End Class
End Namespace
