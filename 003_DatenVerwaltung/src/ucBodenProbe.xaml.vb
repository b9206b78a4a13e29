''' <summary>
''' Declares the class with no members or event handlers.
''' </summary>
Public Class ucBodenProbe

End Class
