' Holds the current farm's values for the five previous years so they can be edited and checked
' before the balance continues. JahreswerteEintragen must run first: it fills VJ1 to VJ5 for the
' years Jahr-1 to Jahr-5. The bound properties VJ1N, VJ2N and VJ1P to VJ5P read and write straight
' through those objects and log each object they touch in ChangeLog. The IDataErrorInfo indexer
' checks one column at a time, keeps the outcome in a private flag and asks Parent to recheck.
' DatenOK is the AND of all seven flags, and TabAktivated re-raises the seven property changes so
' the view reads them again.
Imports System.ComponentModel
Imports Datenmodel.GrundDaten

Namespace Bilanzen
Public Class VmVorjahresDaten : Inherits BilanzDetailMaster : Implements IDataErrorInfo

    Public Sub New()
        MyBase.New
    End Sub

    ''' <summary>
    ''' After JahreswerteEintragen, VJ1 holds year Jahr-1 and VJ5 holds year Jahr-5; until then they
    ''' are Nothing and every wrapper property below fails on access.
    ''' </summary>
    Public Property VJ1 As Datenmodel.GrundDaten.JahresWerte.Jahreswert
    Public Property VJ2 As Datenmodel.GrundDaten.JahresWerte.Jahreswert
    Public Property VJ3 As Datenmodel.GrundDaten.JahresWerte.Jahreswert
    Public Property VJ4 As Datenmodel.GrundDaten.JahresWerte.Jahreswert
    Public Property VJ5 As Datenmodel.GrundDaten.JahresWerte.Jahreswert

    Public Property AktuellesJahr As Datenmodel.GrundDaten.JahresWerte.Jahreswert

#Region "Prüfung"
    ''' <summary>
    ''' Only N of the first two years and P of all five years are checked. Any other column name
    ''' falls through with an empty Result, which means no error, but still runs the notification
    ''' and Parent.DatenPrüfen below. The Boolean from Prüfen.WertCheck is stored in the matching
    ''' flag, so a column counts as passed only once it has actually been checked.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal columnName As String) As String Implements IDataErrorInfo.Item
        Get
            Dim Result As String = ""
            Select Case columnName
                Case "VJ1N"
                    bN1 = Prüfen.WertCheck(VJ1.N, Result, 0, False, False)
                Case "VJ2N"
                    bN2 = Prüfen.WertCheck(VJ2.N, Result, 0, False, False)
                Case "VJ1P"
                    bP1 = Prüfen.WertCheck(VJ1.P, Result, 0, False, False)
                Case "VJ2P"
                    bP2 = Prüfen.WertCheck(VJ2.P, Result, 0, False, False)
                Case "VJ3P"
                    bP3 = Prüfen.WertCheck(VJ3.P, Result, 0, False, False)
                Case "VJ4P"
                    bP4 = Prüfen.WertCheck(VJ4.P, Result, 0, False, False)
                Case "VJ5P"
                    bP5 = Prüfen.WertCheck(VJ5.P, Result, 0, False, False)
            End Select
            ' DatenOK is raised after every check so a view bound to it sees the updated flag, and
            ' Parent.DatenPrüfen lets the parent re-evaluate with it.
            OnPropertyChanged("DatenOK")
            Parent.DatenPrüfen()
            Return Result
        End Get
    End Property
#End Region


    ''' <summary>
    ''' Each setter writes into the shared Jahreswert and records that object in ChangeLog; none of
    ''' these properties raises a change notification itself, so the view refreshes through
    ''' TabAktivated.
    ''' </summary>
    Public Property VJ1N As Integer?
        Get
            Return VJ1.N
        End Get
        Set(value As Integer?)
            VJ1.N = value
            AddChange(VJ1)
        End Set
    End Property
    Public Property VJ2N As Integer?
        Get
            Return VJ2.N
        End Get
        Set(value As Integer?)
            VJ2.N = value
            AddChange(VJ2)
        End Set
    End Property

    Public Property VJ1P As Integer?
        Get
            Return VJ1.P
        End Get
        Set(value As Integer?)
            VJ1.P = value
            AddChange(VJ1)
        End Set
    End Property

    Public Property VJ2P As Integer?
        Get
            Return VJ2.P
        End Get
        Set(value As Integer?)
            VJ2.P = value
            AddChange(VJ2)
        End Set
    End Property
    Public Property VJ3P As Integer?
        Get
            Return VJ3.P
        End Get
        Set(value As Integer?)
            VJ3.P = value
            AddChange(VJ3)
        End Set
    End Property
    Public Property VJ4P As Integer?
        Get
            Return VJ4.P
        End Get
        Set(value As Integer?)
            VJ4.P = value
            AddChange(VJ4)
        End Set
    End Property
    Public Property VJ5P As Integer?
        Get
            Return VJ5.P
        End Get
        Set(value As Integer?)
            VJ5.P = value
            AddChange(VJ5)
        End Set
    End Property

    ''' <summary>
    ''' For each offset from 1 to 5 the same three steps run. First it reuses an object already in
    ''' VorJahrListe for that year and the current Betrieb, compared by reference with Is. Failing
    ''' that, it clones the first stored non-simulated value. Failing that, it creates an empty one.
    ''' New results go into VorJahrListe, so a later call for the same year hands back the same
    ''' objects with their edits.
    ''' </summary>
    Public Overrides Sub JahreswerteEintragen(Jahr As Integer, Halbjahr As Boolean)
        'VorjahresDatum
        VJ1 = (From VJ In VorJahrListe Where VJ.Jahr = Jahr - 1 AndAlso VJ.Betrieb Is DModell.AktuellerBetrieb).FirstOrDefault
        If VJ1 Is Nothing Then
            ' Simulated values are skipped, so only real stored data can seed a previous year.
            VJ1 = (From JW In DModell.Grunddaten.JahresWerte.JahresWertListe.Values
                   Where JW.Jahr = Jahr - 1 AndAlso JW.Betrieb Is DModell.AktuellerBetrieb AndAlso Not JW.Simuliert).FirstOrDefault
            If VJ1 Is Nothing Then
                ' With no stored value, a blank Jahreswert on the same JahresWerte container gets
                ' the year and Betrieb, so the properties still have an object to read.
                VJ1 = New Datenmodel.GrundDaten.JahresWerte.Jahreswert(DModell.Grunddaten.JahresWerte) With {.Jahr = Jahr - 1, .Betrieb = DModell.AktuellerBetrieb}
            Else
                ' The clone, not the stored entry, is what the wrapper properties later change and
                ' what ChangeLog collects.
                VJ1 = VJ1.Clone(Nothing)
            End If

            'war aber vielleicht schon mal benutzt.
            VorJahrListe.Add(VJ1)
        End If
        VJ2 = (From VJ In VorJahrListe Where VJ.Jahr = Jahr - 2 AndAlso VJ.Betrieb Is DModell.AktuellerBetrieb).FirstOrDefault
        If VJ2 Is Nothing Then
            VJ2 = (From JW In DModell.Grunddaten.JahresWerte.JahresWertListe.Values
                   Where JW.Jahr = Jahr - 2 AndAlso JW.Betrieb Is DModell.AktuellerBetrieb AndAlso Not JW.Simuliert).FirstOrDefault
            If VJ2 Is Nothing Then
                VJ2 = New Datenmodel.GrundDaten.JahresWerte.Jahreswert(DModell.Grunddaten.JahresWerte) With {.Jahr = Jahr - 2, .Betrieb = DModell.AktuellerBetrieb}
            Else
                VJ2 = VJ2.Clone(Nothing)
            End If
            VorJahrListe.Add(VJ2)
        End If

        VJ3 = (From VJ In VorJahrListe Where VJ.Jahr = Jahr - 3 AndAlso VJ.Betrieb Is DModell.AktuellerBetrieb).FirstOrDefault
        If VJ3 Is Nothing Then
            VJ3 = (From JW In DModell.Grunddaten.JahresWerte.JahresWertListe.Values
                   Where JW.Jahr = Jahr - 3 AndAlso JW.Betrieb Is DModell.AktuellerBetrieb AndAlso Not JW.Simuliert).FirstOrDefault
            If VJ3 Is Nothing Then
                VJ3 = New Datenmodel.GrundDaten.JahresWerte.Jahreswert(DModell.Grunddaten.JahresWerte) With {.Jahr = Jahr - 3, .Betrieb = DModell.AktuellerBetrieb}
            Else
                VJ3 = VJ3.Clone(Nothing)
            End If
            VorJahrListe.Add(VJ3)
        End If

        VJ4 = (From VJ In VorJahrListe Where VJ.Jahr = Jahr - 4 AndAlso VJ.Betrieb Is DModell.AktuellerBetrieb).FirstOrDefault
        If VJ4 Is Nothing Then
            VJ4 = (From JW In DModell.Grunddaten.JahresWerte.JahresWertListe.Values
                   Where JW.Jahr = Jahr - 4 AndAlso JW.Betrieb Is DModell.AktuellerBetrieb AndAlso Not JW.Simuliert).FirstOrDefault
            If VJ4 Is Nothing Then
                VJ4 = New Datenmodel.GrundDaten.JahresWerte.Jahreswert(DModell.Grunddaten.JahresWerte) With {.Jahr = Jahr - 4, .Betrieb = DModell.AktuellerBetrieb}
            Else
                VJ4 = VJ4.Clone(Nothing)
            End If
            VorJahrListe.Add(VJ4)
        End If

        VJ5 = (From VJ In VorJahrListe Where VJ.Jahr = Jahr - 5 AndAlso VJ.Betrieb Is DModell.AktuellerBetrieb).FirstOrDefault
        If VJ5 Is Nothing Then
            VJ5 = (From JW In DModell.Grunddaten.JahresWerte.JahresWertListe.Values
                   Where JW.Jahr = Jahr - 5 AndAlso JW.Betrieb Is DModell.AktuellerBetrieb AndAlso Not JW.Simuliert).FirstOrDefault
            If VJ5 Is Nothing Then
                VJ5 = New Datenmodel.GrundDaten.JahresWerte.Jahreswert(DModell.Grunddaten.JahresWerte) With {.Jahr = Jahr - 5, .Betrieb = DModell.AktuellerBetrieb}
            Else
                VJ5 = VJ5.Clone(Nothing)
            End If
            VorJahrListe.Add(VJ5)
        End If
    End Sub

    ''' <summary>
    ''' Each changed Jahreswert appears here only once, however many edits it got, because AddChange
    ''' checks Contains before adding.
    ''' </summary>
    Friend ChangeLog As New List(Of Datenmodel.GrundDaten.JahresWerte.Jahreswert)
    Private Sub AddChange(JW As Datenmodel.GrundDaten.JahresWerte.Jahreswert)
        If Not ChangeLog.Contains(JW) Then ChangeLog.Add(JW)
    End Sub

    ''' <summary>
    ''' Holds every previous-year object handed out, across all years and farms; this class only
    ''' adds to it.
    ''' </summary>
    Private VorJahrListe As New List(Of Datenmodel.GrundDaten.JahresWerte.Jahreswert)

    Public Overrides Function ItemCheck(columnName As String) As String
        Return Item(columnName)
    End Function

    ''' <summary>
    ''' Raising the change for all seven bound properties makes the view re-read them, which also
    ''' lets a binding that uses IDataErrorInfo run the checks again.
    ''' </summary>
    Public Overrides Sub TabAktivated()
        OnPropertyChanged("VJ1N")
        OnPropertyChanged("VJ2N")
        OnPropertyChanged("VJ1P")
        OnPropertyChanged("VJ2P")
        OnPropertyChanged("VJ3P")
        OnPropertyChanged("VJ4P")
        OnPropertyChanged("VJ5P")
    End Sub

    ''' <summary>
    ''' These flags start as False, so DatenOK stays False until all seven columns have been checked
    ''' and passed.
    ''' </summary>
    Private bN1 As Boolean
    Private bN2 As Boolean
    Private bP1 As Boolean
    Private bP2 As Boolean
    Private bP3 As Boolean
    Private bP4 As Boolean
    Private bP5 As Boolean

    ''' <summary>
    ''' The object-level error text is always empty; errors are reported only per column through
    ''' Item.
    ''' </summary>
    Public ReadOnly Property Error1 As String Implements IDataErrorInfo.Error
        Get
            Return ""
        End Get
    End Property

    Public Overrides ReadOnly Property DatenOK As Boolean
        Get
            Return bN1 And bN2 And bP1 And bP2 And bP3 And bP4 And bP5
        End Get
    End Property
End Class
End Namespace
