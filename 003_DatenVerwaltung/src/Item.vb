''' <summary>
''' Holds a name together with an integer Id, with no behaviour of its own.
''' </summary>
Public Class Item
    Public Property Name As String
    Public Property Id As Integer
End Class
