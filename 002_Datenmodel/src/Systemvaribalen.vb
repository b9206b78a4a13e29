''' <summary>
''' FeldBreite is shared and writable, starts at 60, and any caller can change it.
''' </summary>
Public Class Systemvaribalen
    Public Shared FeldBreite As Integer = 60
End Class
