''' <summary>
''' Code-behind class for the matching XAML file, with no members of its own.
''' </summary>
Public Class ucTooltipNMenge

End Class
