' Holds a Key, a Name and a Gruppe number that starts at 1.
Namespace ISOXML.Element
Public Class PGP
    Public Property Key As String
    Public Property Name As String
    Public Property Gruppe As Integer = 1
End Class
End Namespace
