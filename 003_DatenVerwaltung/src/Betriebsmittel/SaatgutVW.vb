Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Data
Imports Datenmodel
Imports Datenmodel.Betriebsmittel

Namespace Betriebsmittel
    ''' <summary>
    ''' One variety in the seed list with its computed stock.
    ''' </summary>
    Public Class VMSorteListElement
        Inherits ViewModellMaster
        ''' <summary>
        ''' The wrapped variety; Bestand stays Nothing until a stock value is set through
        ''' MittelBestand.
        ''' </summary>
        Public Property Daten As Sorten.Sorte
        Private _Bestand As Double?
        Public Property Bestand As Double?
            Get
                Return _Bestand
            End Get
            Set(value As Double?)
                _Bestand = value
                OnPropertyChanged(NameOf(Bestand))
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Seed and variety management with stock accounting, in the manner of the other operating
    ''' supplies.
    ''' </summary>
    Public Class SaatgutVW
        Inherits VMBetriebsmittelMaster

        ''' <summary>
        ''' Holds exactly one element per variety and is the source of SortenView; OnItemEdit
        ''' replaces elements in it.
        ''' </summary>
        Private SortenListe As New ObservableCollection(Of VMSorteListElement)
        ''' <summary>
        ''' Declared WithEvents so that MapObjectChanged of the seed data can re-run the filter.
        ''' </summary>
        Private WithEvents _Saatgut As Sorten = DModell.Betriebsmittel.Saatgut
        Private _FilterModus As FilterModi
        Public Property SortenView As ListCollectionView
        Public Property KulturGruppenView As New ListCollectionView(DModell.Grunddaten.KulturGruppen.KulturGruppenListe.DataCollection)
        ''' <summary>The variety being edited in fwpSorte.</summary>
        Public Property EditSorte As Sorten.Sorte

        ''' <summary>
        ''' The order matters: SortenView must exist before FilterModus is set, because its setter
        ''' assigns SortenView.Filter and would otherwise fail on Nothing.
        ''' </summary>
        Public Sub New()
            For Each S In DModell.Betriebsmittel.Saatgut.SortenListe.Values
                SortenListe.Add(New VMSorteListElement With {.Daten = S})
                ' Each variety also goes into the inherited MittelListe, next to its wrapper in
                ' SortenListe.
                MittelListe.Add(S)
            Next
            Verwaltungtext = "Saatgutverwaltung"
            EinzelLager = DModell.AktuelleSettings.SaatgutlagerEinzelbetrieb
            SortenView = New ListCollectionView(SortenListe)
            SortenView.SortDescriptions.Add(New SortDescription("Daten.Name", ListSortDirection.Ascending))
            KulturGruppenView.SortDescriptions.Add(New SortDescription("Name", ListSortDirection.Ascending))
            FilterModus = FilterModi.Aktiv
            AusbringwerteLaden()
            BestandswerteErrechnen()
        End Sub

        Public Overrides Property FilterModus As FilterModi
            Get
                Return _FilterModus
            End Get
            Set(value As FilterModi)
                _FilterModus = value
                FiltereSorten()
            End Set
        End Property

        Private Sub FiltereSorten()
            ' Assigning the Filter property makes the view re-evaluate every item, so even
            ' reassigning the same delegate refreshes the list after a mode or data change.
            SortenView.Filter = AddressOf Filter
        End Sub

        ''' <summary>Alle shows every variety, Aktiv the shown ones, any other mode the deleted ones.</summary>
        Private Function Filter(item As Object) As Boolean
            Dim S = TryCast(item, VMSorteListElement)
            ' Items that are not list elements are always hidden.
            If S Is Nothing Then Return False
            If _FilterModus = FilterModi.Alle Then Return True
            If _FilterModus = FilterModi.Aktiv Then Return S.Daten.Anzeigen
            Return S.Daten.geloescht
        End Function

        ''' <summary>
        ''' Any change to seed data re-runs the filter for all items; the Id is not used.
        ''' </summary>
        Private Sub _Saatgut_MapObjectChanged(Id As Guid) Handles _Saatgut.MapObjectChanged
            FiltereSorten()
        End Sub

        Public Overrides Sub OnItemEdit(Id As Guid?, Neu As Boolean)
            If Neu Then
                ' A new variety starts with kg as both dosing and price unit.
                EditSorte = New Sorten.Sorte(DModell.Betriebsmittel.Saatgut)
                EditSorte.DosierEH = DModell.Stammdaten.DosierEH.getEinheit("kg")
                EditSorte.PreisEH = DModell.Stammdaten.PreisEH.getEinheit("kg")
            Else
                Dim Alt = DModell.Betriebsmittel.Saatgut.GetElement(Id)
                ' An Id that is not found ends the edit without opening the dialog.
                If Alt Is Nothing Then Exit Sub
                ' Only a clone is edited, so cancelling the dialog leaves the stored variety
                ' unchanged.
                EditSorte = Alt.Clone
            End If
            Dim w As New fwpSorte With {.DataContext = Me, .Owner = DModell.MainWindow}
            If w.ShowDialog = True Then
                ' A new variety gets its Id only after the dialog is confirmed, so a cancelled one
                ' never receives an Id.
                If Neu Then EditSorte.CreateNewId()
                EditSorte.Speichern(True, True)
                Dim Gespeichert = DModell.Betriebsmittel.Saatgut.GetElement(EditSorte.Id)
                Dim Vorhanden = SortenListe.FirstOrDefault(Function(S) S.Daten.Id = EditSorte.Id)
                ' Removing the old element and adding a new one keeps a single element per
                ' variety; the new element starts with Bestand Nothing and lands at the end of the
                ' collection, while SortenView keeps sorting by name.
                If Vorhanden IsNot Nothing Then SortenListe.Remove(Vorhanden)
                ' Falls back to the edited object when GetElement finds nothing under the Id.
                SortenListe.Add(New VMSorteListElement With {.Daten = If(Gespeichert, EditSorte)})
            End If
        End Sub

        ''' <summary>Opens the clone (rootstock) management of the current variety.</summary>
        Public Sub OnKloneEdit()
            Dim Sorte = TryCast(AktuellesMittel, Sorten.Sorte)
            If Sorte Is Nothing Then Exit Sub
            Dim KV As New KlonVerwaltung(Sorte)
            Dim w As New fwpKloneVerwaltung With {.DataContext = KV, .Owner = DModell.MainWindow}
            w.ShowDialog()
        End Sub

        Public Overrides Sub OnBestandFortschreiben()
            ZeigeErweitertesNeu = False
            If FrageBestandÜbertragen() Then
                For Each S In SortenListe
                    ' Only positive stocks are carried over; Nothing, zero and negative stocks are
                    ' skipped, as is the whole loop when the question is declined.
                    If S.Bestand IsNot Nothing AndAlso S.Bestand > 0 Then BestandÜbertragen(S.Daten, S.Bestand)
                Next
            End If
        End Sub

        Public Overrides Sub MittelBestand(Menge As Double, BM As BetriebsmittelElementMaster)
            ' Matched by reference, not by Id, so a Menge for an object that is not held in any
            ' element is ignored.
            Dim S = SortenListe.FirstOrDefault(Function(x) x.Daten Is BM)
            If S IsNot Nothing Then S.Bestand = Menge
        End Sub

        Public Overrides Sub BestandswerteClear()
            ' Field initializers run only after the base constructor, so a call made while the
            ' base is still being built finds SortenListe still Nothing.
            If SortenListe Is Nothing Then Exit Sub
            For Each S In SortenListe
                S.Bestand = Nothing
            Next
        End Sub
    End Class

    ''' <summary>
    ''' The clones (mutants) of one variety (fwpKloneVerwaltung).
    ''' </summary>
    Public Class KlonVerwaltung
        Inherits ViewModellMaster

        Public Sub New(Sorte As Sorten.Sorte)
            Me.Sorte = Sorte
            ' The view runs over the shared clone collection and shows only undeleted clones whose
            ' Sorte is this very variety object.
            KlonView = New ListCollectionView(DModell.Betriebsmittel.Klone.KlonListe.DataCollection) With {
                .Filter = Function(K) CType(K, SortenKlone.SortenKlon).Sorte Is Sorte AndAlso Not CType(K, SortenKlone.SortenKlon).geloescht}
        End Sub

        Public ReadOnly Property Sorte As Sorten.Sorte
        Public Property KlonView As ListCollectionView
        Public Property AktuellerKlon As SortenKlone.SortenKlon

        ''' <summary>Edits the current clone, or a new one of the variety.</summary>
        Public Sub OnEdit(Neu As Boolean)
            Dim Klon As SortenKlone.SortenKlon
            If Neu Then
                Klon = New SortenKlone.SortenKlon(DModell.Betriebsmittel.Klone) With {.Sorte = Sorte}
                ' A new clone gets its Id before the dialog opens; if the dialog is cancelled it
                ' is simply not saved.
                Klon.CreateNewId()
            ElseIf AktuellerKlon IsNot Nothing Then
                ' Editing a clone keeps the shown clone unchanged when the dialog is cancelled.
                Klon = AktuellerKlon.Clone
            Else
                Exit Sub
            End If
            Dim VM As New vmKlone With {.Daten = Klon}
            ' Clone and view model refer to each other while the dialog is open.
            Klon.ViewModell = VM
            Dim w As New fwpKloneEdit With {.DataContext = VM}
            If w.ShowDialog = True Then
                Klon.Speichern()
                ' Refresh re-applies the filter, so a saved clone appears or a deleted one
                ' disappears.
                KlonView.Refresh()
            End If
        End Sub
    End Class
End Namespace
