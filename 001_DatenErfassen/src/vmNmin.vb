' Backs the Nmin part of a booking. On first access it finds or creates the NminDetail in the
' parent booking's details. The chosen WertHerkunft sets IstProbe, which decides the checks: N0030
' counts when the origin's Id is 1, and Nmin with Tiefe counts otherwise. Area, culture and
' machine changes have no effect on this detail.
Imports System.ComponentModel
Imports Datenmodel.Buchen
Imports Datenmodel

Public Class vmNmin
    Inherits DetailMaster
    Implements IDataErrorInfo
    Public Sub New(p As VMBuchen)
        Me.Parent = p
    End Sub

    Public Overrides ReadOnly Property Detail As BuchungsDetailElementMaster
        Get
            Return _AktuelleBuchung
        End Get
    End Property

    Private _AktuelleBuchung As NminDetail
    ''' <summary>
    ''' Takes the last NminDetail found. Passing its origin through WertHerkunft sets IstProbe and
    ''' refreshes the value bindings; that setter reads AktuelleBuchung, which is already set, so it
    ''' does not recurse. With no NminDetail present, a new one is added and the area becomes
    ''' NminWert.
    ''' </summary>
    Public Property AktuelleBuchung As NminDetail
        Get
            If _AktuelleBuchung Is Nothing Then
                Dim b As BuchungsDetailElementMaster
                For Each b In Parent.Daten.Details
                    If TypeOf b Is NminDetail Then
                        _AktuelleBuchung = CType(b, NminDetail)
                        WertHerkunft = _AktuelleBuchung.NminHerkunft
                    End If
                Next
            End If
            If _AktuelleBuchung Is Nothing Then
                _AktuelleBuchung = New NminDetail(NminDetails.Instance(Nothing))
                Parent.Daten.Details.Add(_AktuelleBuchung)
                Parent.Daten.Bereich = BuchungsBereich.NminWert
            End If
            Return _AktuelleBuchung
        End Get
        Set(value As NminDetail)
            _AktuelleBuchung = value
        End Set
    End Property

    Public Overrides Sub MaschinenKombi(Kombi As Datenmodel.GrundDaten.MaschinenKombinationen.MaschinenKombi)
    End Sub

    Public Overrides Sub GewählteKulturGruppen(KGruppen As List(Of Datenmodel.GrundDaten.KulturGruppen.KulturGruppe), Optional Kultur As Datenmodel.GrundDaten.Kulturen.Kultur = Nothing)
    End Sub

    Public Overrides Sub OnFlaechenänderung()
    End Sub
    Public Overrides Function DatenOK() As Boolean
        ' Herkunft must be valid in both cases; the value flags required depend on IstProbe.
        If IstProbe Then
            Return bN0030 And bHerkunft
        Else
            Return bNwert And bTiefe And bHerkunft
        End If

    End Function

    ''' <summary>
    ''' N0030, Nmin and Tiefe read the backing field directly, so AktuelleBuchung or WertHerkunft
    ''' must be read first to load or create the detail.
    ''' </summary>
    Public Property N0030 As Integer
        Get
            Return _AktuelleBuchung.N0030
        End Get
        Set(value As Integer)
            _AktuelleBuchung.N0030 = value
        End Set
    End Property
    Public Property Nmin As Integer?
        Get
            Return _AktuelleBuchung.Nmin
        End Get
        Set(value As Integer?)
            _AktuelleBuchung.Nmin = value
        End Set
    End Property

    Public Property Tiefe As Integer
        Get
            Return _AktuelleBuchung.Tiefe
        End Get
        Set(value As Integer)
            _AktuelleBuchung.Tiefe = value
        End Set
    End Property

    Public Property WertHerkunft As Datenmodel.Stammdaten.StammdatenMaster.StammdatenElement
        Get
            Return AktuelleBuchung?.NminHerkunft
        End Get
        Set(value As Datenmodel.Stammdaten.StammdatenMaster.StammdatenElement)
            AktuelleBuchung.NminHerkunft = value
            ' Only an origin with Id 1 makes IstProbe True, and Nothing makes it False. The
            ' notifications make the bound value fields re-read and revalidate.
            IstProbe = value IsNot Nothing AndAlso value.Id = 1
            OnPropertyChanged("IstProbe")
            OnPropertyChanged("N0030")
            OnPropertyChanged("Nmin")
            OnPropertyChanged("Tiefe")
        End Set
    End Property
    Public Property IstProbe As Boolean

    ''' <summary>
    ''' Depth choices offered for Tiefe.
    ''' </summary>
    Public Property TiefListe As New List(Of Integer) From {15, 30, 60, 90}

    ''' <summary>
    ''' These flags stay False until Item has validated their column.
    ''' </summary>
    Private bNwert As Boolean
    Private bN0030 As Boolean
    Private bTiefe As Boolean
    Private bHerkunft As Boolean

    Public ReadOnly Property Item(columnName As String) As String Implements IDataErrorInfo.Item
        Get
            Dim MsgText As String = ""
            Select Case columnName
                Case "Nmin"
                    bNwert = Prüfen.WertCheck(AktuelleBuchung.Nmin, MsgText, 0, True, False, Nothing, Nothing)
                Case "Tiefe"
                    bTiefe = Prüfen.WertCheck(AktuelleBuchung.Tiefe, MsgText, 0, True, False, Nothing, Nothing)
                Case "N0030"
                    bN0030 = Prüfen.WertCheck(AktuelleBuchung.N0030, MsgText, 0, True, False, Nothing, Nothing)
                Case "WertHerkunft"
                    ' A missing origin is rejected with the prompt text.
                    If WertHerkunft Is Nothing Then
                        bHerkunft = False
                        MsgText = "Eintrag wählen"
                    Else
                        bHerkunft = True
                    End If
            End Select
            ' Each column query lets the parent re-run its overall check.
            Parent.DatenCheck()
            Return MsgText
        End Get
    End Property

    Public ReadOnly Property [Error] As String Implements IDataErrorInfo.[Error]
        Get
            Return ""
        End Get
    End Property

    Private _HaBezug As Boolean
    ''' <summary>
    ''' The value is only stored and does not affect any Nmin calculation.
    ''' </summary>
    Public Overrides Property HaBezug As Boolean
        Get
            Return _HaBezug
        End Get
        Set(ByVal value As Boolean)
            _HaBezug = value
        End Set
    End Property

End Class
