' Lists control values (Kontrolle records) in a sorted, filtered ListCollectionView and lets the
' user pick a culture group or category, an area and a display mode to narrow that list. Each
' selection setter copies its value into one shared KontrollwertFilter and then reassigns the
' view's filter, which makes the view re-run Filter on every item. Show opens a modal container
' window that hosts the control from GetControl. Edits run on a clone that is saved only when its
' dialog returns True, and changes in the underlying list trigger a refilter.
Imports System.ComponentModel
Imports System.Windows.Data
Imports Datenmodel

Namespace Kontrolle
Public Class KontrollenVW
    Inherits Datenmodel.DatenViewMaster

    Public Overrides Sub Show()
        ' Owner is set to the container window so that dialogs opened later by OnItemEdit are
        ' owned by it, not by the main window.
        MyBase.Show()
        Dim Fenster As New fwpContainerWindow
        Fenster.Owner = DModell.MainWindow
        Owner = Fenster
        Fenster.ChildContainer.Children.Add(GetControl)
        Fenster.ShowDialog()
    End Sub

    Public Overrides Function GetControl() As System.Windows.Controls.UserControl
        Dim Ctrl As New ucKontrollWerte
        Ctrl.DataContext = Me
        Return Ctrl
    End Function
    ''' <summary>
    ''' KontrollFilter must exist before FiltereKontrollen runs, because the view's filter delegate
    ''' is bound to that instance. _AktuelleKontrollKat is written directly, bypassing the property
    ''' setter, so the first area is shown as selected while the filter's Bereich stays Nothing and
    ''' no area restriction applies yet.
    ''' </summary>
    Public Sub New()
        KontrollListe = DModell.Grunddaten.KontrollWerte
        KategorieListe = New List(Of Object)
        KontrollKategorieView = New ListCollectionView(DModell.Stammdaten.KontrollKategorie.GetList)
        _AktuelleKontrollKat = DModell.Stammdaten.KontrollKategorie.GetElement(0)
        _FModus = FilterModi.Aktiv
        KontrollView = New ListCollectionView(DModell.Grunddaten.KontrollWerte.KontrollListe.DataCollection)
        KontrollFilter = New KontrollenVW.KontrollwertFilter
        KontrollView.SortDescriptions.Add(New SortDescription("Name", ListSortDirection.Ascending))
        FiltereKontrollen()
        ' The empty string is the "no restriction" choice. Neither type check in the
        ' AktuelleKategorie setter matches it, so both filter fields stay cleared.
        KategorieListe.Add("")
        ' Adds one entry per distinct culture group that is used by at least one control. The
        ' categories added next skip unnamed or blank-named ones.
        For Each Item In (From Anbau In DModell.Grunddaten.KontrollWerte.KontrollListe.Values Where Not Anbau.KulturGruppe Is Nothing Group By Anbau.KulturGruppe Into Group)
            KategorieListe.Add(Item.KulturGruppe)
        Next
        For Each Item In (From Anbau In DModell.Grunddaten.KontrollWerte.KontrollListe.Values Where Not Anbau.KulturKategorie Is Nothing AndAlso Not String.IsNullOrWhiteSpace(Anbau.KulturKategorie.Name) Group By Anbau.KulturKategorie Into Group)
            KategorieListe.Add(Item.KulturKategorie)
        Next
    End Sub

#Region "Eigenschaften"

    Private WithEvents KontrollListe As GrundDaten.KontrollWerte
    Public Property KategorieListe As List(Of Object)
    Public Property KontrollKategorieView As ListCollectionView
    Public Property AktuelleKontrollBereich As Stammdaten.StammdatenMaster.StammdatenElement
        Set(value As Stammdaten.StammdatenMaster.StammdatenElement)
            _AktuelleKontrollKat = value
            KontrollFilter.Bereich = value
            FiltereKontrollen()
        End Set
        Get
            Return _AktuelleKontrollKat
        End Get
    End Property
    Dim _AktuelleKontrollKat As Object
    Dim _AktuelleKategorie As Object

    Public Property AktuelleKategorie As Object
        Set(value As Object)
            _AktuelleKategorie = value
            KontrollFilter.Kategorie = Nothing
            KontrollFilter.KulturGruppe = Nothing
            If TypeOf (value) Is GrundDaten.KulturGruppen.KulturGruppe Then
                KontrollFilter.KulturGruppe = value
            ElseIf TypeOf (value) Is Stammdaten.KulturKategorien.KulturKategorie Then
                KontrollFilter.Kategorie = value
            End If
            FiltereKontrollen()
        End Set
        Get
            Return _AktuelleKategorie
        End Get

    End Property


    ''' <summary>
    ''' Supplies every FilterModi value to a selection list in the view.
    ''' </summary>
    Public ReadOnly Property EnumAnzeigeFilter As IEnumerable(Of FilterModi)
        Get
            Return [Enum].GetValues(GetType(FilterModi)).Cast(Of FilterModi)
        End Get
    End Property
    Dim _FModus As FilterModi
    Public Property FilterModus As FilterModi
        Get
            Return _FModus
        End Get
        Set(value As FilterModi)
            _FModus = value
            KontrollFilter.FilterModus = _FModus
            FiltereKontrollen()
        End Set
    End Property



    Dim KontrollFilter As KontrollenVW.KontrollwertFilter
    Public Property KontrollView As ListCollectionView
    ''' <summary>
    ''' Reassigning Filter, even to an equivalent delegate, makes the view evaluate every item
    ''' again. The setters rely on this to refresh the list.
    ''' </summary>
    Private Sub FiltereKontrollen()
        KontrollView.Filter = AddressOf KontrollFilter.Filter

    End Sub
    Public Property AktuelleKontrolle As GrundDaten.KontrollWerte.Kontrolle
    ''' <summary>
    ''' For a new record, Id is ignored and fixed defaults are filled in. For an existing one, an
    ''' unknown Id returns silently. The dialog works on a clone, so cancelling leaves the stored
    ''' record unchanged. The control kind is chosen by which link is set, and KulturGruppe takes
    ''' precedence over KulturKategorie.
    ''' </summary>
    Public Sub OnItemEdit(Id As Guid?, Neu As Boolean)
        Dim Vic As New vmKontrolle
        Vic.Parent = Me
        If Neu Then
            Vic.Daten = New GrundDaten.KontrollWerte.Kontrolle(DModell.Grunddaten.KontrollWerte)
            Vic.Daten.KontrollKategorie = DModell.Stammdaten.KontrollKategorie.MapObject(1)
            Vic.Daten.KontrollEH = DModell.Stammdaten.KontrollEH.GetElement(29)
            Vic.IstNeubuchung = True
            Vic.AktuelleArt = KontrollArten.Kulturgruppe

        Else
            AktuelleKontrolle = DModell.Grunddaten.KontrollWerte.GetElement(Id)
            If AktuelleKontrolle Is Nothing Then Return
            Vic.Daten = AktuelleKontrolle.Clone
            If Not Vic.Daten.KulturGruppe Is Nothing Then
                Vic.AktuelleArt = KontrollArten.Kulturgruppe
            ElseIf Not Vic.Daten.KulturKategorie Is Nothing Then
                Vic.AktuelleArt = KontrollArten.Kategorie
            Else
                Vic.AktuelleArt = KontrollArten.Allgemein
            End If
        End If
        Dim Fenster As New fwpKontrollWert
        Fenster.Owner = Owner
        Fenster.DataContext = Vic
        ' ShowDialog returns a nullable Boolean. Both Nothing and False skip saving.
        If Fenster.ShowDialog Then
            Vic.Daten.Speichern()
        End If
    End Sub

    Public Sub OnItemDelete(Id As Guid)
        ' Deleting only sets the geloescht flag and saves. The record is not removed from the
        ' collection here.
        AktuelleKontrolle = DModell.Grunddaten.KontrollWerte.GetElement(Id)
        If AktuelleKontrolle Is Nothing Then Return
        AktuelleKontrolle.geloescht = True
        AktuelleKontrolle.Speichern()
    End Sub
    ''' <summary>
    ''' Refilters whenever an element of the list changes, so edits such as a changed Anzeigen flag
    ''' are reflected in the view.
    ''' </summary>
    Private Sub KontrollListe_MapObjectChanged(ID As Guid) Handles KontrollListe.MapObjectChanged
        FiltereKontrollen()
    End Sub
#End Region


    Public Class KontrollwertFilter
        Public FilterModus As FilterModi = FilterModi.Aktiv
        Public KulturGruppe As GrundDaten.KulturGruppen.KulturGruppe
        Public Kategorie As Stammdaten.KulturKategorien.KulturKategorie
        Public Bereich As Stammdaten.StammdatenMaster.StammdatenElement
        Public Standard As Boolean
        ''' <summary>
        ''' Evaluates in three steps. First, the mode decides visibility: Alle shows everything,
        ''' Aktiv shows items where Anzeigen is True, and any other mode shows items where it is
        ''' False. Second, a set group, or failing that a set category, must be the same object
        ''' reference as the item's. Third, an area with Id 0 means no area restriction. Example: in
        ''' mode Aktiv, an item with Anzeigen True but a different KulturGruppe yields False.
        ''' </summary>
        Public Function Filter(item As Object) As Boolean
            Dim Kon = TryCast(item, Datenmodel.GrundDaten.KontrollWerte.Kontrolle)
            If Kon Is Nothing Then Return False

            Dim Anzeige As Boolean
            If FilterModus = FilterModi.Alle Then
                Anzeige = True
            ElseIf FilterModus = FilterModi.Aktiv Then
                Anzeige = Kon.Anzeigen
            Else
                Anzeige = Not Kon.Anzeigen
            End If
            If Anzeige Then
                If Not KulturGruppe Is Nothing AndAlso Not Kon.KulturGruppe Is KulturGruppe Then
                    Anzeige = False
                ElseIf Not Kategorie Is Nothing AndAlso Not Kon.KulturKategorie Is Kategorie Then
                    Anzeige = False
                End If
            End If
            If Not Bereich Is Nothing AndAlso Bereich.Id <> 0 AndAlso Not Kon.KontrollKategorie Is Bereich Then
                Anzeige = False
            End If
            Return Anzeige
        End Function
    End Class
End Class

End Namespace
