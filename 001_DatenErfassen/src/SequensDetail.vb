''' <summary>
''' eine Detaillierte Darstellung einer Sequenz
''' </summary>
Public Class SequensDetail
    Inherits ViewModelMaster
    ''' <summary>
    ''' der Bezugsschlag
    ''' </summary>
    Public Property Schlag As Datenmodel.GrundDaten.SchlagSatzMaster
    ''' <summary>
    ''' Beginn der Aufzeichnung
    ''' </summary>
    Public ReadOnly Property Beginn As Date
        Get
            ' Cached on first read; points added to Punkte later do not move Beginn.
            If Not _Beginn.HasValue Then
                _Beginn = Datenmodel.Stuff.Stuff.timestampToDateTime(Punkte.Min(Function(P) P.Zeitpunkt))
            End If
            Return _Beginn.Value
        End Get
    End Property
    Private _Beginn As Date?
    ''' <summary>
    ''' Ende der Aufzeichnung
    ''' </summary>
    Public ReadOnly Property Ende As Date
        Get
            ' Cached on first read like Beginn; later changes to Punkte are not reflected.
            If Not _Ende.HasValue Then
                _Ende = Datenmodel.Stuff.Stuff.timestampToDateTime(Punkte.Max(Function(P) P.Zeitpunkt))
            End If
            Return _Ende.Value
        End Get
    End Property
    Private _Ende As Date?
    ''' <summary>
    ''' Dauer in Minuten
    ''' </summary>
    Public ReadOnly Property Minuten As String
        Get
            ' Shown as minutes:seconds, e.g. 125 seconds gives "2:05".
            Dim Sekunden = DateDiff(DateInterval.Second, Beginn, Ende)
            Return $"{Sekunden \ 60}:{Sekunden Mod 60:00}"
        End Get
    End Property
    ''' <summary>
    ''' Die Art der Bewegung
    ''' </summary>
    Public Property SequenArt As SequenzArten
    ''' <summary>
    ''' die enthaltenen Punkte
    ''' </summary>
    Public Property Punkte As New List(Of Datenmodel.Buchen.TrackingPunkt)
    ''' <summary>
    ''' wird als Parameter weitergegeben - muss von diesem Objekt gesetzt werden
    ''' </summary>
    Public Property Sequenznummer As Integer
    ''' <summary>
    ''' Raises PropertyChanged so bound list entries refresh when the position changes.
    ''' </summary>
    Public Property RPos As Integer
        Set(value As Integer)
            _RPos = value
            Me.OnPropertyChanged("RPos")
        End Set
        Get
            Return _RPos
        End Get
    End Property
    Private _RPos As Integer
    ''' <summary>
    ''' diese Position befindet sich auf einem halbautomatisch gebuchten Spurabschnitt, auf keinem Fall TRennen
    ''' </summary>
    Public Property Fix As Boolean
        Set(value As Boolean)
            _Fix = value
            Me.OnPropertyChanged("Fix")
        End Set
        Get
            Return _Fix
        End Get
    End Property
    Private _Fix As Boolean
End Class
