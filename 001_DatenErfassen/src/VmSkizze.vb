' View model for a dialog that collects a sketch name and, when needed, a farm, and reports
' whether both inputs are valid. ShowSpeichern puts a filter on the farm list view, opens the
' dialog with this object as its DataContext and returns the dialog result. The binding queries
' the IDataErrorInfo indexer for each property, and each check stores a flag. DatenOK combines
' these flags and is re-announced after every check.
Imports System.ComponentModel
Imports System.Windows.Data
Imports Datenmodel
Imports Datenmodel.GrundDaten.Betriebe

Public Class VmSkizze
    Inherits ViewModelMaster
    Implements IDataErrorInfo

    Property Skizzenname As String
    Property AktuellerBetrieb As Betrieb


    ''' <summary>
    ''' The view starts unfiltered; ShowSpeichern sets its filter before the dialog opens.
    ''' </summary>
    Property BetriebsView As New ListCollectionView(DModell.Grunddaten.Betriebe.BetriebsListe.DataCollection)
    Public Function ShowSpeichern(Owner As Object) As Boolean
        Dim bf As New BetriebsFilter
        BetriebsView.Filter = AddressOf bf.Filter
        Dim w As New fwpNeuerSchlagBetrieb
        w.Owner = Owner
        w.DataContext = Me
        Return w.ShowDialog.Value
    End Function

    Private Class BetriebsFilter
        Public Function Filter(item As Object) As Boolean
            Dim B As Betrieb = TryCast(item, Betrieb)
            ' Rejects non-farm items, partner farms and farms without a type; the rest pass unless
            ' their type Id is 10.
            If B Is Nothing OrElse B.IstPartner OrElse B.BetriebsTyp Is Nothing Then Return False
            Return B.BetriebsTyp?.Id <> 10
        End Function
    End Class

    Private _SchlagErstellen As Boolean = True
    Public Property SchlagErstellen As Boolean
        Get
            Return _SchlagErstellen
        End Get
        Set(value As Boolean)
            _SchlagErstellen = value
            ' Raising the change for AktuellerBetrieb makes the binding query the indexer for that
            ' column again, so toggling re-runs the farm check.
            OnPropertyChanged("AktuellerBetrieb")
        End Set
    End Property

    Property SelIndex As Integer
    ''' <summary>
    ''' Both flags start False and are set only as a side effect of the indexer, so DatenOK stays
    ''' False until the binding has checked both columns.
    ''' </summary>
    Private bName As Boolean
    Private bBetrieb As Boolean

    Default ReadOnly Property Item(columnName As String) As String Implements IDataErrorInfo.Item
        Get
            Dim Fehler As String = ""
            Select Case columnName
                Case "Skizzenname"
                    bName = Prüfen.WertCheck(Skizzenname, Fehler, 3)
                Case "AktuellerBetrieb"
                    ' A farm is required only in multi-farm configuration with SchlagErstellen on;
                    ' otherwise the farm column counts as valid.
                    If DModell.ProgrammConfig.Mutibetrieb Then
                        If SchlagErstellen Then
                            bBetrieb = Prüfen.ObjektCheck(AktuellerBetrieb, Fehler)
                        Else
                            bBetrieb = True
                        End If
                    Else
                        bBetrieb = True
                    End If
            End Select
            OnPropertyChanged("DatenOK")
            Return Fehler
        End Get
    End Property
    Public ReadOnly Property DatenOK As Boolean
        Get
            Return bName And bBetrieb
        End Get
    End Property
    ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
        Get
            Return ""
        End Get
    End Property
End Class
