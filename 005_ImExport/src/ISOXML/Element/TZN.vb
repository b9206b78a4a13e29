' Holds an integer Key together with a Name string.
Namespace ISOXML.Element
Public Class TZN
    Public Property Key As Integer
    Public Property Name As String
End Class
End Namespace
