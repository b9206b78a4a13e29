' Describes a span from Beginn to an optional Ende with a status code; the length is given as a
' number and as a display value, and the status as text.
Namespace ISOXML.Klassen

Public Class TimeValue
    Public Property Beginn As Date
    Public Property Ende As Date?
    ''' <summary>
    ''' Minutes from Beginn to Ende, e.g. 08:00 to 09:30 gives 90; 0 while Ende is missing.
    ''' </summary>
    Public ReadOnly Property DauerVal As Long
        Get
            If Ende.HasValue Then
                Return DateDiff(DateInterval.Minute, Beginn, Ende.Value)
            End If
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Same minutes as DauerVal, but a missing Ende yields "?" instead of 0; the setter does
    ''' nothing.
    ''' </summary>
    Public Property Dauer
        Get
            If Ende.HasValue Then
                Return DateDiff(DateInterval.Minute, Beginn, Ende.Value)
            End If
            Return "?"
        End Get
        Set(value)

        End Set
    End Property

    Private _Status
    Public Property Status As Integer
        Get
            Return _Status
        End Get
        Set(value As Integer)
            _Status = value
        End Set
    End Property
    ''' <summary>
    ''' Codes 1, 2 and 4 to 8 map to labels; any other code, 3 included, is returned as the number
    ''' itself.
    ''' </summary>
    Public ReadOnly Property StatusTextTIM
        Get
            Select Case _Status
                Case 1
                    Return "geplant"
                Case 2
                    Return "Vorbereitung"
                Case 4
                    Return "effektiv"
                Case 5
                    Return "ineffektiv"
                Case 6
                    Return "Reperatur"
                Case 7
                    Return "Reinigung"
                Case 8
                    Return "Ausfall"
                Case Else
                    Return _Status
            End Select
        End Get
    End Property
End Class
End Namespace
