' Holds one time span with a start, an optional stop, a duration text, an IsEffektiv flag and a
' list of points.
Namespace ISOXML.Element
    Public Class ASP
        Public Property StartAt As DateTime
        Public Property StopAt As DateTime?
        Public Property Duration As String
        Public Property IsEffektiv As Boolean
        Public Property Points As List(Of Windows.Point) = New List(Of Windows.Point)
    End Class

End Namespace
