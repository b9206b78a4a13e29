''' <summary>
''' Empty code-behind class that adds no members to the control.
''' </summary>
Public Class ucSortenDetail

End Class
