''' <summary>
''' Adds no code-behind logic of its own to this class.
''' </summary>
Public Class ucSchlagfilter


End Class
