' Carries two lists of Double values bound to the JSON keys Nord and Ost.
Imports System.Collections.Generic
Imports Newtonsoft.Json

Namespace Valnonia.Ergebnis
Public Class KoordinatenProbenahme
    <JsonProperty("Nord")>
    Public Property Nord As List(Of Double)

    <JsonProperty("Ost")>
    Public Property Ost As List(Of Double)
End Class
End Namespace
