' Edits one control record held in Daten. The constructor builds the choice lists: filtered
' control categories, crop groups and crop categories that occur on fields, and units. AktuelleArt
' decides whether a crop group, a crop category or neither stays on the record. The IDataErrorInfo
' indexer checks each bound field and stores a pass flag, and DatenOK combines those flags.
' DatenOK stays False until the indexer has been queried for every column it needs, because the
' flags start False.
Imports Datenmodel.GrundDaten
Imports Datenmodel.Stammdaten
Imports Datenmodel.Stammdaten.KontrollEH
Imports System.ComponentModel
Imports System.Windows.Data

Namespace Kontrolle
Public Class vmKontrolle
    Inherits ViewModellMaster
    Implements IDataErrorInfo

    ''' <summary>
    ''' Passes only master-data elements whose Id is in Erlaubt. Any other object, including
    ''' Nothing, is filtered out.
    ''' </summary>
    Public Class KategorieFilter
        Private Erlaubt As New List(Of Integer) From {1, 2, 3, 6}
        Public Function Filter(item As Object) As Boolean
            Dim myItem = TryCast(item, StammdatenMaster.StammdatenElement)
            If myItem IsNot Nothing Then
                Return Erlaubt.Contains(myItem.Id)
            End If
            Return False
        End Function
    End Class

    Public Property Parent As KontrollenVW
    Public Property BereichView As ListCollectionView
    Public Property KulturListe As New List(Of KulturGruppen.KulturGruppe)
    Public Property GruppenListe As New List(Of KulturKategorien.KulturKategorie)
    Public Property KontollEinheiten As New List(Of Einheiten.Einheit)
    ''' <summary>
    ''' Flag bei Neuanlage
    ''' </summary>
    Friend IstNeubuchung As Boolean
    Sub New()
        BereichView = New ListCollectionView(DModell.Stammdaten.KontrollKategorie.GetList)
        Dim myFilter As New KategorieFilter
        ' The predicate is bound to this filter instance, so the view keeps the instance alive for
        ' as long as the filter is set.
        BereichView.Filter = New Predicate(Of Object)(AddressOf myFilter.Filter)
        ' Groups fields that have a main crop with a crop group by that group, so each group
        ' appears once. For example, three fields growing crops of the same group add one entry to
        ' KulturListe.
        Dim myKulturList = From Anbau In DModell.Grunddaten.Schlaege.SchlagListe.Values
                           Where Anbau.Hauptkultur IsNot Nothing AndAlso Anbau.Hauptkultur.Kulturgruppe IsNot Nothing
                           Group Anbau By Anbau.Hauptkultur.Kulturgruppe Into KG = Group
        For Each myKultur In myKulturList
            KulturListe.Add(myKultur.Kulturgruppe)
        Next
        ' Same grouping by crop category, but categories with key "X" are left out.
        Dim myGruppenList = From Anbau In DModell.Grunddaten.Schlaege.SchlagListe.Values
                            Where Anbau.Hauptkultur IsNot Nothing AndAlso Anbau.Hauptkultur.Kulturgruppe IsNot Nothing AndAlso Anbau.Hauptkultur.Kulturgruppe.KulturKategorie.Key <> "X"
                            Group Anbau By Anbau.Hauptkultur.Kulturgruppe.KulturKategorie Into KB = Group
        ' Adds the master-data category whose key matches each category found on the fields, so
        ' the list holds the master-data instances. If several master entries share a key, each
        ' one is added.
        For Each Anbau In myGruppenList
            For Each myGruppe As KulturKategorien.KulturKategorie In DModell.Stammdaten.KulturKategorie.MapObject.Values
                If Anbau.KulturKategorie.Key = myGruppe.Key Then
                    GruppenListe.Add(myGruppe)
                End If
            Next
        Next
        ' Replaces the empty list created where the property is declared.
        KontollEinheiten = DModell.Stammdaten.KontrollEH.EinheitenListe(Einheiten.EinheitBereich.Kontrolle, False)
    End Sub
    ''' <summary>
    ''' KontolleKategorie
    ''' </summary>
    Public Property AktuellerBereich As StammdatenMaster.StammdatenElement
        Get
            Return Daten.KontrollKategorie
        End Get
        Set(value As StammdatenMaster.StammdatenElement)
            Daten.KontrollKategorie = value
        End Set
    End Property
    ''' <summary>
    ''' Neuanlage oder Wechsel der Art nach der Ersterfassung nicht möglich
    ''' </summary>
    Private _AktuelleArt As Integer
    ''' <summary>
    ''' The getter derives the kind from Daten. A crop group wins over a category, and a category
    ''' counts only with Id &gt; 0. Otherwise the kind is Allgemein, except on a new record, where
    ''' the last value set is kept so it can remain at no selection. For example, a record with both
    ''' a group and a category reports Kulturgruppe.
    ''' </summary>
    Public Property AktuelleArt As KontrollArten
        Get
            If Daten.KulturGruppe IsNot Nothing Then
                _AktuelleArt = KontrollArten.Kulturgruppe
            ElseIf Daten.KulturKategorie IsNot Nothing AndAlso Daten.KulturKategorie.Id > 0 Then
                _AktuelleArt = KontrollArten.Kategorie
            Else
                If IstNeubuchung = False Then _AktuelleArt = KontrollArten.Allgemein
            End If
            Return _AktuelleArt
        End Get
        Set(value As KontrollArten)
            ' Clears the reference that does not belong to the chosen kind, so the getter
            ' afterwards reports the same kind. Case Else leaves Daten unchanged.
            _AktuelleArt = value
            ZeigeKultur = False
            ZeigeGruppe = False
            Select Case value
                Case KontrollArten.Kulturgruppe
                    ZeigeKultur = True
                    Daten.KulturKategorie = Nothing
                Case KontrollArten.Kategorie
                    ZeigeGruppe = True
                    Daten.KulturGruppe = Nothing
                Case KontrollArten.Allgemein
                    Daten.KulturGruppe = Nothing
                    Daten.KulturKategorie = Nothing
                Case Else
                    ''keineEingabe
            End Select
            OnPropertyChanged("ZeigeGruppe")
            OnPropertyChanged("ZeigeKultur")
            OnPropertyChanged("DatenOK")
        End Set
    End Property
    ''' <summary>
    ''' Plain auto-properties, so the AktuelleArt setter raises their change notifications by hand.
    ''' </summary>
    Public Property ZeigeKultur As Boolean
    Public Property ZeigeGruppe As Boolean
    Public Property AktuelleKultur As KulturGruppen.KulturGruppe
        Get
            Return Daten.KulturGruppe
        End Get
        Set(value As KulturGruppen.KulturGruppe)
            Daten.KulturGruppe = value
        End Set
    End Property
    Public Property AktuelleGruppe As KulturKategorien.KulturKategorie
        Get
            ' Only this getter tolerates Daten being Nothing; the other accessors dereference it
            ' directly.
            Return Daten?.KulturKategorie
        End Get
        Set(value As KulturKategorien.KulturKategorie)
            Daten.KulturKategorie = value
        End Set
    End Property
    Public Property Einheit As Einheiten.Einheit
        Get
            Return Daten.KontrollEH
        End Get
        Set(value As Einheiten.Einheit)
            Daten.KontrollEH = value
        End Set
    End Property
    Public Property KontrollWert As String
        Get
            Return Daten.Name
        End Get
        Set(value As String)
            Daten.Name = value
        End Set
    End Property
    Public Property Daten As KontrollWerte.Kontrolle

    ''' <summary>
    ''' Set only by the indexer below and read by DatenOK.
    ''' </summary>
    Private bArt, bKult, bKont, bEH, bGruppe As Boolean
    ''' <summary>
    ''' Each queried column refreshes its flag, then DatenOK is re-raised so bound controls follow
    ''' the validation state. Unknown columns return an empty message and change no flag.
    ''' </summary>
    Public ReadOnly Property Item(columnName As String) As String Implements System.ComponentModel.IDataErrorInfo.Item
        Get
            Dim ErrMsg As String = ""
            Select Case columnName
                Case "AktuelleArt"
                    If AktuelleArt = KontrollArten.keineAuswahl Then
                        ErrMsg = "Eintrag wählen"
                        bArt = False
                    Else
                        bArt = True
                    End If
                Case "Einheit"
                    bEH = Prüfen.WertCheck(Einheit, ErrMsg, 1, False, False, Nothing, 0, False)
                Case "KontrollWert"
                    bKont = Prüfen.WertCheck(KontrollWert, ErrMsg, 3, False, False, Nothing, 0, False)
                Case "AktuelleKultur"
                    ' Checks Daten directly rather than the kind, so the message appears whenever
                    ' the group is empty, even if that field is hidden.
                    If Daten.KulturGruppe Is Nothing Then
                        ErrMsg = "Eintrag wählen"
                        bKult = False
                    Else
                        bKult = True
                    End If
                Case "AktuelleGruppe"
                    If Daten.KulturKategorie Is Nothing Then
                        ErrMsg = "Eintrag wählen"
                        bGruppe = False
                    Else
                        bGruppe = True
                    End If
                Case Else
                    ErrMsg = ""
            End Select
            OnPropertyChanged("DatenOK")
            Return ErrMsg
        End Get
    End Property
    ''' <summary>
    ''' Requires the kind, value and unit flags plus the flag that matches the kind. Allgemein needs
    ''' neither crop flag, and no selection always fails. For example, Kategorie with bGruppe True
    ''' and bKult False passes.
    ''' </summary>
    Public ReadOnly Property DatenOK As Boolean
        Get
            Dim bTyp As Boolean
            Select Case AktuelleArt
                Case KontrollArten.Kulturgruppe
                    bTyp = bKult
                Case KontrollArten.Kategorie
                    bTyp = bGruppe
                Case KontrollArten.Allgemein
                    bTyp = True
                Case Else
                    bTyp = False
            End Select
            Return bArt And bKont And bTyp And bEH
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing, so there is no object-level error; all checks are per column.
    ''' </summary>
    Public ReadOnly Property [Error] As String Implements System.ComponentModel.IDataErrorInfo.Error
        Get
            Return Nothing
        End Get
    End Property
End Class
End Namespace
