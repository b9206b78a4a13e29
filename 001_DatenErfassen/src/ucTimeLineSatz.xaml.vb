''' <summary>
''' Double-clicking the control opens the booking editor of its VmVirtualSatz data context.
''' </summary>
Public Class ucTimeLineSatz

    Public Sub DoppelClick() Handles Me.MouseDoubleClick
        Dim VS As VmVirtualSatz = TryCast(DataContext, VmVirtualSatz)
        VS.OnBuchungEdit()
    End Sub

End Class
