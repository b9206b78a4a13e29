''' <summary>
''' Pairs a Betrieb with a selection flag for a pick list. Every assignment to Gewaehlt raises
''' WahlGeaendert with this instance, even when the value does not change, so a listener can react
''' to each click. Betrieb is plain storage.
''' </summary>
Public Class VmBetriebsWahl

    Public Event WahlGeaendert(value As VmBetriebsWahl)

    Public Property Gewaehlt As Boolean
        Get
            Return _Gewaehlt
        End Get
        Set(value As Boolean)
            _Gewaehlt = value
            RaiseEvent WahlGeaendert(Me)
        End Set
    End Property
    Private _Gewaehlt As Boolean

    Public Property Betrieb As Datenmodel.GrundDaten.Betriebe.Betrieb
#Disable Warning IDE1006 ' Benennungsstile: Fehler
        Get
            Return _Betrieb
        End Get
        Set(value As Datenmodel.GrundDaten.Betriebe.Betrieb)
            _Betrieb = value
        End Set
#Enable Warning IDE1006 ' Benennungsstile: Fehler
    End Property
    Private _Betrieb As Datenmodel.GrundDaten.Betriebe.Betrieb
End Class
