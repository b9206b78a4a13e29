''' <summary>
''' Class for the ucJahresErtag control; it adds no code of its own.
''' </summary>
Public Class ucJahresErtag
End Class
