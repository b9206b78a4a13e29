' Holds boolean flags, a user name, password and online ID; Clone returns a shallow member-wise
' copy.
Namespace MitarbeiterVerwaltung
Public Class MAWebDaten
  Public Function Clone() As MAWebDaten
    Return DirectCast(Me.MemberwiseClone(), MAWebDaten)
  End Function
  Public Property HatWeb As Boolean
  Public Property HatAutoDok As Boolean
  Public Property HatFlotte As Boolean
  Public Property UserName As String
  Public Property UserPW As String
  Public Property OnlineID As Long
End Class
End Namespace
