' View model for one entry row: choosing a type string swaps in a filtered, name-sorted view over
' the matching data list and preselects its first item. The user then picks an item and a
' quantity. WPF validation through IDataErrorInfo stores a pass flag for each checked column and
' notifies Parent after every check. Parent must be assigned before any validation query runs.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Data

Namespace Betriebsmittel
Public Class VmBetriebsmittelZugang : Inherits ViewModellMaster : Implements IDataErrorInfo

    Public Parent As VmSammelZugang
    Public Property AktuellerMittelTyp As String
        Get
            Return _AktuellerMittelTyp
        End Get
        Set(ByVal value As String)
            _AktuellerMittelTyp = value
            ' An unmatched string keeps the previous view, but the filter and a further name sort
            ' are still applied to it.
            Select Case _AktuellerMittelTyp
                Case "Pflanzenschutzmittel"
                    MittelView = New ListCollectionView(DModell.Betriebsmittel.Pflanzenschutzmittel.PSListe.DataCollection)

                Case "Düngemittel"
                    MittelView = New ListCollectionView(DModell.Betriebsmittel.Mineralduenger.MDListe.DataCollection)

                Case "Saatgut"
                    MittelView = New ListCollectionView(DModell.Betriebsmittel.Saatgut.SortenListe.DataCollection)

                Case "Zwischenfrucht"
                    MittelView = New ListCollectionView(DModell.Betriebsmittel.Zwischenfruechte.ZFListe.DataCollection)
            End Select
            MittelView.Filter = AddressOf BMFilter.Filter
            MittelView.SortDescriptions.Add(New SortDescription("Name", ListSortDirection.Ascending))
            ' The first item left after filtering and sorting becomes the selection. If the filter
            ' hides every item, the selection is Nothing and validation then reports "Mittel
            ' wählen".
            If MittelView.Count = 0 Then
                AktuellesMittel = Nothing
            Else
                AktuellesMittel = DirectCast(MittelView.GetItemAt(0), Datenmodel.Betriebsmittel.BetriebsmittelElementMaster)
            End If
            ' Only MittelView is announced, so bindings to AktuellerMittelTyp itself are not
            ' notified by this setter.
            OnPropertyChanged("MittelView")
        End Set
    End Property
    Private Class MittelFilter

        ''' <summary>
        ''' Anything that is not a BetriebsmittelElementMaster casts to Nothing and is rejected.
        ''' Others need Anzeigen set, and a Sorte also needs a KulturGruppe whose category key is
        ''' not "O".
        ''' </summary>
        Public Function Filter(item As Object) As Boolean
            Dim Element As Datenmodel.Betriebsmittel.BetriebsmittelElementMaster = TryCast(item, Datenmodel.Betriebsmittel.BetriebsmittelElementMaster)

            If TypeOf (Element) Is Datenmodel.Betriebsmittel.Sorten.Sorte Then
                Dim S As Datenmodel.Betriebsmittel.Sorten.Sorte = Element

                Return Element IsNot Nothing AndAlso Element.Anzeigen AndAlso S.KulturGruppe IsNot Nothing AndAlso S.KulturGruppe.KulturKategorie.Key <> "O"
            Else

                Return Element IsNot Nothing AndAlso Element.Anzeigen

            End If

        End Function
    End Class

    ''' <summary>
    ''' One filter instance is reused by every view built in AktuellerMittelTyp.
    ''' </summary>
    Private BMFilter As New MittelFilter()
    Public Property Menge As Double
    Public Property Preis As Double?
    Public Property MittelTypen As New List(Of String)

    Public Property MittelView As ListCollectionView


    Public Property MittelListe As ObservableCollection(Of Datenmodel.Betriebsmittel.BetriebsmittelElementMaster)

    Public Property AktuellesMittel As Datenmodel.Betriebsmittel.BetriebsmittelElementMaster
        Get
            Return _AktuellesMittel
        End Get
        Set(ByVal value As Datenmodel.Betriebsmittel.BetriebsmittelElementMaster)
            _AktuellesMittel = value
            OnPropertyChanged("AktuellesMittel")
        End Set
    End Property
    Public Sub New()
        MittelTypen.Add("Pflanzenschutzmittel")
        MittelTypen.Add("Düngemittel")
        MittelTypen.Add("Saatgut")
        MittelTypen.Add("Zwischenfrucht")
        ' Assigned after the list is filled, so a new row starts with the first type's view and
        ' its first visible item selected.
        AktuellerMittelTyp = "Pflanzenschutzmittel"
    End Sub

    ''' <summary>
    ''' WPF queries this once per bound column. The result flag is cached so that ElementOK reflects
    ''' the latest check of each column.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal columnName As String) As String Implements IDataErrorInfo.Item
        Get

            Dim Error_Rückgabe As String = ""
            Select Case columnName
                Case "Menge"
                    bMenge = Prüfen.WertCheck(Menge, Error_Rückgabe, 0, True, False, Nothing, 0, False)

                Case "AktuellesMittel"
                    If AktuellesMittel IsNot Nothing Then
                        bMittel = True
                    Else
                        bMittel = False
                        Error_Rückgabe = "Mittel wählen"
                    End If

            End Select
            ' Runs after every column check, so the parent can re-evaluate its input on each
            ' validation pass.
            Parent.EingabePrüfen()
            Return Error_Rückgabe

        End Get
    End Property
    Dim _AktuellesMittel As Datenmodel.Betriebsmittel.BetriebsmittelElementMaster
    Dim _AktuellerMittelTyp As String
    ''' <summary>
    ''' Both flags start False, so ElementOK stays False until Menge and AktuellesMittel have each
    ''' passed validation.
    ''' </summary>
    Dim bMenge As Boolean
    Dim bMittel As Boolean

    Public Sub OnDelete()
        ' The parent performs the actual removal of this row.
        Parent.OnRemove(Me)
    End Sub
    Public ReadOnly Property [Error] As String Implements IDataErrorInfo.[Error]
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property ElementOK As Boolean
        Get
            Return bMenge And bMittel
        End Get
    End Property
End Class
End Namespace
