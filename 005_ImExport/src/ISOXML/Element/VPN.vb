' Holds a key, offset, scale, digit count and unit name.
Namespace ISOXML.Element
Public Class VPN
    Public Property Key As String
    Public Property Offset As Double
    Public Property Scale As Double
    Public Property Digits As Byte
    Public Property UnitName As String
End Class
End Namespace
