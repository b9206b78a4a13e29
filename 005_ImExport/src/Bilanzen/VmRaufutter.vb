' Holds the roughage inputs of a balance tab: the arable forage share, which is stored on the year
' record, and a list of feed rows that the user edits. Each row reports changes through its
' MengenWert event, and that event re-runs the row scan. Both the scan and the IDataErrorInfo
' check store pass flags, raise DatenOK and ask Parent to recheck. The flags are set only after
' validation or the scan has run, so until then DatenOK reads false for ruminant keepers.
Imports Datenmodel
Imports Datenmodel.Stammdaten.StoffStromTypen
Imports ImExport.Datenrahmen
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Controls.Primitives

Namespace Bilanzen
Public Class VmRaufutter
    Inherits BilanzDetailMaster
    Implements IDataErrorInfo

    Private RFListe As List(Of StoffStromTyp)
    Private _JahresWert As Datenmodel.GrundDaten.JahresWerte.Jahreswert
    Private bAcker As Boolean
    Private bRF As Boolean

    Public Sub New()
        ' Choices offered in every row: feed-category types flagged Futtermittel, plus crop types
        ' that are both coarse forage and Biogas-flagged. The list is built once and handed to
        ' each added row.
        RFListe = (From F As StoffStromTyp In DModell.Stammdaten.StoffStromTyp.GetList() _
                   Where (F.Kategorie = "FuMi" AndAlso F.Futtermittel) _
                   OrElse ((F.Kategorie = "Kult" AndAlso F.FutterGrob) AndAlso F.Biogas = True)).ToList()
    End Sub

    Public Property AckerFutterAnteil As Double
        Get
            Return JahresWert.AckerFutterAnteil
        End Get
        Set(value As Double)
            JahresWert.AckerFutterAnteil = value
        End Set
    End Property
    Public Property JahresWert As Datenmodel.GrundDaten.JahresWerte.Jahreswert
        Get
            Return _JahresWert
        End Get
        Set(value As Datenmodel.GrundDaten.JahresWerte.Jahreswert)
            _JahresWert = value
            OnPropertyChanged("") ' every value shown is the new year's
        End Set
    End Property
    ''' <summary>
    ''' Sind alle Daten eingegeben
    ''' </summary>
    Public Overrides ReadOnly Property DatenOK As Boolean
        Get
            ' Keepers who are not ruminant keepers always pass. Ruminant keepers need both the
            ' forage share check and the row scan to have passed.
            Return If(Parent.WiederkäuerHalter, bAcker And bRF, True)
        End Get
    End Property
    Default Public ReadOnly Property Item(columnName As String) As String Implements IDataErrorInfo.Item
        Get
            Dim Text As String = ""
            Select Case columnName
                Case "AckerFutterAnteil"
                    If Parent.WiederkäuerHalter Then
                        ' Only ruminant keepers must enter the share. For everyone else the flag
                        ' is forced to pass, so it cannot hold DatenOK back.
                        bAcker = Prüfen.WertCheck(AckerFutterAnteil, Text)
                    Else bAcker = True
                    End If
            End Select
            ' Each validation pass pushes the new state up, so the parent's overall check sees the
            ' updated flag.
            OnPropertyChanged("DatenOK")
            Parent.DatenPrüfen()

            Return Text
        End Get
    End Property

    Public Property RauFutterListe As ObservableCollection(Of VmRaufutterItem) = New ObservableCollection(Of VmRaufutterItem)
    Public Property AktuellesFutter As VmRaufutterItem

    Public Sub OnDelete()
        If Not AktuellesFutter Is Nothing Then
            ' Removal needs a Yes in the confirmation box. The scan then runs again, because the
            ' removed row may have been the only failing one.
            If MsgBox("Sicher?", vbQuestion Or vbYesNo, "ProFlura") = vbYes Then
                RauFutterListe.Remove(AktuellesFutter)
                RFPrüfung()
            End If
        End If
    End Sub

    Public Sub OnAdd()
        Dim neuesFutter As New VmRaufutterItem With {
             .RauFutterliste = RFListe
        }
        ' With this handler wired, later Menge edits and validations of this row rescan the whole
        ' list.
        AddHandler neuesFutter.MengenWert, AddressOf RFPrüfung
        RauFutterListe.Add(neuesFutter)
        ' A new row has not been validated yet, so its flags are false and the scan fails until
        ' Menge and RauFutter are checked.
        RFPrüfung()
    End Sub

    ''' <summary>
    ''' Recomputes bRF as the AND of all rows' WerteOK. An empty list passes: zero rows gives bRF =
    ''' True.
    ''' </summary>
    Private Sub RFPrüfung()
        bRF = True
        For Each RF As VmRaufutterItem In RauFutterListe
            If Not RF.WerteOK Then bRF = False
        Next
        OnPropertyChanged("DatenOK")
        Parent.DatenPrüfen()
    End Sub

    Public ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
        Get
            Return ""
        End Get
    End Property

    Public Overrides Sub JahreswerteEintragen(Jahr As Integer, HalbJahr As Boolean)
        ' Loading a year only rescans the rows; bAcker is not recomputed here.
        RFPrüfung()
    End Sub

    Public Overrides Sub TabAktivated()
    End Sub

    Public Overrides Function ItemCheck(columnName As String) As String
        ' Lets the parent run this tab's validation by column name, with the same side effects as
        ' a binding query.
        Return Item(columnName)
    End Function
End Class

''' <summary>
''' One roughage row: a selected type and an optional amount. Its validation sets two flags,
''' combined in WerteOK, and signals the owner through MengenWert.
''' </summary>
Public Class VmRaufutterItem
    Implements IDataErrorInfo

    Public Delegate Sub MengenWertEventHandler()
    Public Event MengenWert As MengenWertEventHandler

    Public Property RauFutterliste As List(Of StoffStromTyp)
    ''' <summary>
    ''' Flaggen zur Anzeige der Solmistverwendung in Biogasanlagen
    ''' </summary>
    Public Property BioGas As Boolean
    Public Property Menge As Double?
        Get
            Return _Menge
        End Get
        Set(value As Double?)
            _Menge = value
            ' Raised on every set, even when the value does not change.
            RaiseEvent MengenWert()
        End Set
    End Property
    Public Property RauFutter As StoffStromTyp
    Private bMenge As Boolean
    Private bRF As Boolean
    ''' <summary>
    ''' Daten prüfen
    ''' </summary>
    Default Public ReadOnly Property Item(columnName As String) As String Implements IDataErrorInfo.Item
        Get
            Dim Text As String = ""
            Select Case columnName
                Case "Menge"
                    ' An empty amount is allowed; a typed value still goes through WertCheck.
                    bMenge = Prüfen.WertCheck(Menge, Text, LeerWerteErlaubt:=True)
                Case "RauFutter"
                    If RauFutter Is Nothing Then
                        bRF = False
                        Text = "Eintrag wählen"
                    Else bRF = True
                    End If
            End Select
            ' Raised for every column, so the owner rescans after each flag change.
            RaiseEvent MengenWert()
            Return Text
        End Get
    End Property
    Public ReadOnly Property WerteOK As Boolean
        Get
            Return bMenge And bRF
        End Get
    End Property
    Public ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
        Get
            Return ""
        End Get
    End Property
    Private _Menge As Double?
End Class
End Namespace
