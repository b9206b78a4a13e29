' Serializable container whose list of DateiItem entries starts empty, not Nothing, after
' construction.
Namespace FADE
<Serializable>
Public Class DateiInfo
  Sub New()
    DateiListe = New List(Of DateiItem)
  End Sub

  Public Property DateiListe As List(Of DateiItem)
End Class
End Namespace
