' Holds one year's crop yield and compares it with the year before, with years chained through
' VorJahresDaten. A manual yield from HandErtrag overrides the documented one, and VerwendeVorjahr
' lets a year take the previous year's value while flagging that year through AlsVorjahrVerwenden.
' Changes raise Ertragswert, which the following year handles through its WithEvents field by
' re-notifying StarkeErtragsabweichung. KopfFarbe and the Anzeige properties turn these values
' into a brush and unit strings.
Imports System.Windows.Media

Public Class vmJahresWert
    Inherits ViewModellMaster
    Public Verändert As Boolean
    Event Ertragswert()

    Property HandErtrag As Double?
        Get
            ' A stored yield of 0 comes back as Nothing, so the bound field shows empty instead of
            ' 0.
            If KulturErtrag.Ertrag = 0 Then
                Return Nothing
            End If
            Return KulturErtrag.Ertrag
        End Get

        Set(value As Double?)
            ' Nothing and 0 both convert to False here, so either clears the yield by storing 0;
            ' the raised event lets the following year recheck its deviation.
            If value Then
                KulturErtrag.Ertrag = value
            Else
                KulturErtrag.Ertrag = 0
            End If
            Verändert = True
            RaiseEvent Ertragswert()
            OnPropertyChanged("StarkeErtragsabweichung")
            OnPropertyChanged("KopfFarbe")
        End Set
    End Property
    Property DokuErtrag As Double

    Public Property Flaeche As Double? 'Die Fläche die dokumentiert wurde

    Public Property Anzahl As Integer? 'Die Anzahl der Pflanzen die dokumentiert wurden.
    WithEvents _VorJahresDaten As vmJahresWert
    Public Property VorJahresDaten As vmJahresWert
        Get
            Return _VorJahresDaten
        End Get
        Set(value As vmJahresWert)
            _VorJahresDaten = value
        End Set
    End Property

    Public Property KulturErtrag As Datenmodel.GrundDaten.KulturJahesErtraege.KulturJahresErtrag
    Public Property Abweichnung As Double
    Public ReadOnly Property StarkeErtragsabweichung As Boolean
        Get

            If Not VorJahresDaten Is Nothing AndAlso VorJahresDaten.KulturJahresErtrag > 0 AndAlso KulturJahresErtrag > 0 Then
                ' Abweichnung is the percentage drop against the previous year: 40 against 50
                ' gives 80.0, so 20, which counts as strong; a rise gives a negative value.
                Abweichnung = (Math.Round(KulturJahresErtrag / VorJahresDaten.KulturJahresErtrag * 100, 1))
                Abweichnung = 100 - Abweichnung
                OnPropertyChanged("Abweichnung")
                If Abweichnung >= 20 Then
                    Return True
                End If
                ' Reading this getter has side effects: without a strong drop it also clears
                ' VerwendeVorjahr.
                If VerwendeVorjahr Then
                    VerwendeVorjahr = False
                End If

            End If
            Return False

        End Get
    End Property
    Public ReadOnly Property AnzeigeDokuFläche As String
        Get

            If Flaeche.HasValue Then
                Return Math.Round(Flaeche.Value, 2) & " ha"
            End If
            Return "kein Anbau"
        End Get
    End Property

    Public ReadOnly Property AnzeigeDokuErtrag As String
        Get

            If DokuErtrag > 0 Then
                Return Math.Round(DokuErtrag, 1) & " dt/ha"
            End If
            Return "-"
        End Get
    End Property


    Public ReadOnly Property KulturJahresErtrag As Double
        Get
            ' A manual yield above 0 wins over the documented one.
            If HandErtrag > 0 Then
                Return HandErtrag
            End If
            Return DokuErtrag
        End Get
    End Property

    Public ReadOnly Property JahresErtrag As Double
        Get
            ' Follows VerwendeVorjahr back through as many marked years as are chained, whereas
            ' Ertrag goes back only one year.
            If VerwendeVorjahr Then Return VorJahresDaten.JahresErtrag
            Return KulturJahresErtrag
        End Get
    End Property

    Private _VerwendeVorjahr As Boolean

    Public Property VerwendeVorjahr As Boolean
        Get
            Return _VerwendeVorjahr
        End Get
        Set(value As Boolean)
            _VerwendeVorjahr = value
            OnPropertyChanged("VerwendeVorjahr")
            'Änderungen beim Vorjahr mitteilen
            VorJahresDaten.AlsVorjahrVerwenden = value
            OnPropertyChanged("KopfFarbe")
            RaiseEvent Ertragswert()
        End Set
    End Property

    Public ReadOnly Property DoppelteVerwendung As Boolean
        Get
            Return VerwendeVorjahr = False AndAlso AlsVorjahrVerwenden = True
        End Get
    End Property

    Private _AlsVorjahrVerwenden As Boolean
    Public Property AlsVorjahrVerwenden As Boolean
        Get
            Return _AlsVorjahrVerwenden
        End Get
        Set(value As Boolean)
            _AlsVorjahrVerwenden = value
            OnPropertyChanged("AlsVorjahrVerwenden")
            OnPropertyChanged("DoppelteVerwendung")
            OnPropertyChanged("KopfFarbe")

        End Set
    End Property

    Public ReadOnly Property Ertrag As Double
        Get
            If VerwendeVorjahr Then
                Return VorJahresDaten.KulturJahresErtrag
            End If
            Return KulturJahresErtrag
        End Get
    End Property

    Public ReadOnly Property KopfFarbe As SolidColorBrush
        Get
            ' Branch order matters: being lent to the following year, with a previous year
            ' present, wins over a missing yield, which wins over the VerwendeVorjahr checks.
            If AlsVorjahrVerwenden AndAlso Not VorJahresDaten Is Nothing Then
                Return New SolidColorBrush(Colors.Green)
            ElseIf KulturJahresErtrag = 0 Then
                Return Nothing
            ElseIf VerwendeVorjahr And AlsVorjahrVerwenden Then
                Return New SolidColorBrush(Colors.LightGreen)
            ElseIf VerwendeVorjahr Then
                Return Nothing
            Else
                Return New SolidColorBrush(Colors.LightGreen)
            End If
        End Get
    End Property

    Private Sub _VorJahresDaten_Ertragswert() Handles _VorJahresDaten.Ertragswert
        OnPropertyChanged("StarkeErtragsabweichung")
    End Sub
End Class
