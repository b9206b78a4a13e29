Namespace Stuff
''' <summary>
''' Holds one request outcome; fields are public and mutable, and _parseServerData fills them after
''' construction.
''' </summary>
Public Class HttpResult
    Public data As String
    Public message As String
    Public fehlerId As Integer
    Public status As HttpStatus

    Public Sub New(data As String, message As String, fehlerId As Integer, status As HttpStatus)
        Me.data = data
        Me.message = message
        Me.fehlerId = fehlerId
        Me.status = status

    End Sub

End Class
End Namespace
