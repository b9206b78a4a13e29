' Holds a DDI string, an integer Value, and PDT, DET and VPN key strings.
Namespace ISOXML.Element
Public Class PDV
    Public Property DDI As String
    Public Property Value As Integer
    Public Property PDTkey As String
    Public Property DETkey As String
    Public Property VPNkey As String
End Class
End Namespace
