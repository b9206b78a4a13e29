''' <summary>
''' Carries one progress snapshot: an area label, the current step and the total number of steps,
''' all passed to the constructor.
''' </summary>
Public Class ProgressInfo
    Public Property Bereich As String
    Public Property Aktuell As Integer
    Public Property Gesamt As Integer

    Public Sub New(bereich As String, aktuell As Integer, gesamt As Integer)
        Me.Bereich = bereich
        Me.Aktuell = aktuell
        Me.Gesamt = gesamt
    End Sub

End Class
