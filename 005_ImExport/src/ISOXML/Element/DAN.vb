' Data record with two client name strings, a DVCid string and a list of ASP time spans exposed
' through IASPcontainer.
Namespace ISOXML.Element
    Public Class DAN
        Implements IASPcontainer

        Public Property ClientNameValeu As String
        Public Property ClientNameMask As String
        Public Property DVCid As String
        Public Property ASPs As New List(Of ASP) Implements IASPcontainer.ASPs
    End Class
End Namespace
