' Data record tying a name, numeric ids, an element type and a DORlist of integers to a parent
' Lesen.DVCinfo.
Namespace ISOXML.Element
    Public Class DET
        Public Property Parent As Lesen.DVCinfo
        Public Property Name As String
        Public Property ElementObjectId As Integer
        Public Property ElementNumber As Integer
        Public Property Id As String
        Public Property ElementTyp As Integer
        Public Property ParentObjectId As Short
        Public Property DORlist As List(Of Integer) = New List(Of Integer)

        ''' <summary>
        ''' Joins Id and Name with a dash, so Id "A" and Name "B" give "A - B".
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Id & " - " & Name
        End Function
    End Class
End Namespace
