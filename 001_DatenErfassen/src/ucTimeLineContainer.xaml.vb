''' <summary>
''' Code-behind for a timeline container control. It adds no behaviour of its own.
''' </summary>
Public Class ucTimeLineContainer

End Class
