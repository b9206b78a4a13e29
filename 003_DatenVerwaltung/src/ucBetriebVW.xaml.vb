''' <summary>
''' Code-behind with no members; the control's behaviour comes from its markup alone.
''' </summary>
Public Class ucBetriebVW

End Class
