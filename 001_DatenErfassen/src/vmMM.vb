Imports Datenmodel.Buchen

''' <summary>
''' Detail of a mechanical-work booking. Machine, activity and time sit on the collective booking
''' itself, so there is no detail record; the view only offers hand work.
''' </summary>
Public Class vmMM
    Inherits DetailMaster

    Public Sub New(p As VMBuchen)
        MyBase.New(p)
    End Sub

    Public Overrides ReadOnly Property Detail As BuchungsDetailElementMaster
        Get
            Return Nothing
        End Get
    End Property

    Public Sub OnShowHandarbeit()
        Parent.OnShowHand()
    End Sub
End Class
