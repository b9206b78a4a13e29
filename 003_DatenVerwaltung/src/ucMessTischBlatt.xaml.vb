''' <summary>
''' Declares ucKontrollWerte with an empty body and no code-behind members.
''' </summary>
Public Class ucKontrollWerte

End Class
