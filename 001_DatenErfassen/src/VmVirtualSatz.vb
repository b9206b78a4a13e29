Imports System.Windows.Data
Imports Datenmodel.Buchen
Imports Datenmodel.GrundDaten.Saetze
Imports Datenmodel.GrundDaten.Schlaege

''' <summary>
''' One row of the timeline: a set of a field with the bookings on it. A field without sets gets
''' one virtual set built from its main crop; its row shows every booking of the field.
''' </summary>
Public Class VmVirtualSatz
    Inherits ViewModelMaster

    Private ReadOnly SBuchung As SchlagBuchungen
    Private ReadOnly Zeitstrahl As VmZeitStrahl
    Private ReadOnly BFilter As New SchlagHeader.BuchungsFilter

    Public Sub New(Slg As Schlag, St As Satz, SBuchungen As SchlagBuchungen, Parent As VmZeitStrahl, Virtuell As Boolean)
        Schlag = Slg
        Satz = St
        SBuchung = SBuchungen
        Zeitstrahl = Parent
        IstVirtuell = Virtuell
        BFilter.Schlag = Slg
        If Not Virtuell Then BFilter.Satz = St
        Dim Liste As New List(Of BuchungsZuordnung)
        If Slg.BuchungsZuordnungen IsNot Nothing Then Liste.AddRange(Slg.BuchungsZuordnungen.Values)
        BuchungsView = New ListCollectionView(Liste)
        OnBuchungenFiltern()
    End Sub

    Public Property Schlag As Schlag
    Public Property Satz As Satz
    Public Property IstVirtuell As Boolean

    ''' <summary>
    ''' The bookings of the row, positioned by BuchungsZuordnung.TagesPos.
    ''' </summary>
    Public Property BuchungsView As ListCollectionView

    Public Property AktuelleBuchung As BuchungsZuordnung

    Private _ControlWidth As Double
    Public Property ControlWidth As Double
        Get
            Return _ControlWidth
        End Get
        Set(value As Double)
            _ControlWidth = value
            OnPropertyChanged("ControlWidth")
        End Set
    End Property

    ''' <summary>
    ''' Horizontal offset of the row's content: the timeline's scroll position, zoomed.
    ''' </summary>
    Public ReadOnly Property Versatz As Double
        Get
            If Zeitstrahl Is Nothing Then Return 0
            Return -Zeitstrahl.ScrolPos * Zeitstrahl.ZoomLevel
        End Get
    End Property

    Public ReadOnly Property ZoomLevel As Double
        Get
            Return If(Zeitstrahl Is Nothing, 1, Zeitstrahl.ZoomLevel)
        End Get
    End Property

    Public Sub OnScrollPosChanging()
        OnPropertyChanged("Versatz")
    End Sub

    Public Sub OnZoomLevelChanging()
        OnPropertyChanged("ZoomLevel")
        OnPropertyChanged("Versatz")
    End Sub

    ''' <summary>
    ''' Applies the status shown in the field header, as the booking list does.
    ''' </summary>
    Public Sub OnBuchungenFiltern()
        If SBuchung IsNot Nothing Then BFilter.Status = SBuchung.SchlagKopf.BuchungsTypenAnzeige
        BuchungsView.Filter = AddressOf BFilter.Filter
    End Sub

    ''' <summary>
    ''' Opens the chosen booking of the row through the field page, as the booking list does.
    ''' </summary>
    Public Sub OnBuchungEdit()
        If AktuelleBuchung Is Nothing Then Exit Sub
        SBuchung.AktuelleBuchung = AktuelleBuchung
        SBuchung.OnEdit()
    End Sub
End Class
