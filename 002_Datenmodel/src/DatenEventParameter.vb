''' <summary>
''' Plain data holder for an event. It does not check Aktuell against Gesamt.
''' </summary>
Public Class DatenEventParameter
    Public Property EventTyp As DatenEventTyp
    Public Property Aktuell As Integer
    Public Property Gesamt As Integer
    Public Property Text As String
    Public Property ArgumentObjekt As Object
End Class
