''' <summary>
''' A plain carrier for a login request: key, user name and password.
''' </summary>
Public Class LoginData
    Public Property FKey As String
    Public Property UserName As String
    Public Property Password As String
End Class
