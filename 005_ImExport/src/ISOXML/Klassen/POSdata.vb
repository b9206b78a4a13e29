' Holds lat and lng as strings plus an integer Typ.
Namespace ISOXML.Klassen

Public Class POSdata
    Public Property lat As String
    Public Property lng As String
    Public Property Typ As Integer
End Class
End Namespace
