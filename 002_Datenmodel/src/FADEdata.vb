''' <summary>
''' Holds the three string properties Key, PemData and URL, without behaviour.
''' </summary>
Public Class FADEdata
    Inherits SharedTypeMaster
    Public Property Key As String
    Public Property PemData As String
    Public Property URL As String
End Class
