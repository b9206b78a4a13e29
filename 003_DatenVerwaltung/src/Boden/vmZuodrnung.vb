Namespace Boden
    ''' <summary>
    ''' One soil sample assigned to a field. Changing the weighting raises NeueGewichtung, so the
    ''' field recomputes its values.
    ''' </summary>
    Public Class vmZuodrnung
        Inherits ViewModellMaster
        Public Event NeueGewichtung()
        Public Property Zuodrnung As Datenmodel.GrundDaten.BodenuntersuchungsZuordnungen.BUZuodnung

        Public Property Gewichtung As Double
            Get
                Return Zuodrnung.Gewichtung
            End Get
            Set(value As Double)
                Zuodrnung.Gewichtung = value
                OnPropertyChanged("Gewichtung")
                RaiseEvent NeueGewichtung()
            End Set
        End Property

        Private _ZeigeSlider As Boolean
        Public Property ZeigeSlider As Boolean
            Get
                Return _ZeigeSlider
            End Get
            Set(value As Boolean)
                _ZeigeSlider = value
                OnPropertyChanged("ZeigeSlider")
            End Set
        End Property
    End Class
End Namespace
