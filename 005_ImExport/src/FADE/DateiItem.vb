' Serializable record pairing a name string with a DateiStatus value.
Namespace FADE
<Serializable>
Public Class DateiItem
  Public Property Name As String
  Public Property Status As DateiStatus
End Class
End Namespace
