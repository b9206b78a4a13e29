''' <summary>
''' Declares the control class without adding any members or event handlers.
''' </summary>
Public Class ucZoneSchlag

End Class
