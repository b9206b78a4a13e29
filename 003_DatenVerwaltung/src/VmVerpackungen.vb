' Drives the packaging list dialog. Show fills the unit choices, sets the sort order and the
' default unit, then opens the window modally with this object as its data context. The unit
' choice and the filter mode are copied into a private VerpackungsFilter. FilterAnwenden then
' reassigns the view's Filter so that the list is evaluated again. OnEdit works on a clone of the
' selected packaging, or on a new one, and saves only when the edit dialog is confirmed. OnDelete
' acts on the packaging last set as current.
Imports System.ComponentModel
Imports System.Windows.Data

Public Class VmVerpackungen
    Inherits ViewModellMaster

    ''' <summary>
    ''' This initializer runs after the base constructor has set DModell, so the view wraps the
    ''' packaging collection of the shared model. The view stays unsorted and unfiltered until Show
    ''' runs.
    ''' </summary>
    Public Property VerpackungsView As New ListCollectionView(DModell.Grunddaten.
                                                      Verpackungen.Verpackungsliste.DataCollection)

    Public Property AktuelleVerpackung As Datenmodel.GrundDaten.Verpackungen.Verpackung
    Private fVerpackungen As fwpVerpackugen

    Public Sub Show()
        Dim einheit As Datenmodel.Stammdaten.Einheiten.Einheit
        ' The placeholder unit with Id -99 heads the list. The filter compares units only when the
        ' chosen unit's EHTyp isn't Unbekannt; otherwise every unit passes.
        einheit = New Datenmodel.Stammdaten.Einheiten.Einheit(-99, "alle", 0, 1, False, False, False, False, False)
        EinheitenListe.Add(einheit)
        EinheitenListe.Add(DModell.Stammdaten.DosierEH.getEinheit("kg"))
        EinheitenListe.Add(DModell.Stammdaten.DosierEH.getEinheit("Stk."))
        ' Assigning through the property rather than the field copies the unit into VPFilter and
        ' applies the filter before the window opens.
        AktuelleEinheit = einheit
        ' Sorting uses the nested path DosierEH.Name and then Menge, so packagings of one unit
        ' stay together, smallest amount first.
        VerpackungsView.SortDescriptions.Add(New SortDescription("DosierEH.Name", ListSortDirection.Ascending))
        VerpackungsView.SortDescriptions.Add(New SortDescription("Menge", ListSortDirection.Ascending))
        fVerpackungen = New fwpVerpackugen
        fVerpackungen.Owner = DModell.MainWindow
        fVerpackungen.DataContext = Me
        ' This call blocks until the window closes. fVerpackungen is set beforehand because OnEdit
        ' uses it as the owner of the edit dialog.
        fVerpackungen.ShowDialog()
    End Sub

    Private _AktuelleEinheit As Datenmodel.Stammdaten.Einheiten.Einheit
    Public Property AktuelleEinheit As Datenmodel.Stammdaten.Einheiten.Einheit
        Get
            Return _AktuelleEinheit
        End Get
        Set
            ' This is a reference comparison, so choosing the same unit again does nothing and the
            ' filter isn't reapplied.
            If Not _AktuelleEinheit Is Value Then
                _AktuelleEinheit = Value
                Me.VPFilter.EinheitenTyp = Value
                FilterAnwenden()
            End If
        End Set
    End Property
    Public Property EinheitenListe As New List(Of Datenmodel.Stammdaten.Einheiten.Einheit)
    ''' <summary>
    ''' Id is read only when neu is False. Editing a clone leaves the listed object untouched if the
    ''' dialog is cancelled. ShowDialog returns a nullable Boolean, and If treats Nothing like
    ''' False, so nothing is saved in that case.
    ''' </summary>
    Public Sub OnEdit(Id As Guid?, neu As Boolean)
        Dim VPmodel = New VmVerpackungEdit
        If neu Then
            VPmodel.Daten = New Datenmodel.GrundDaten.Verpackungen.Verpackung(DModell.Grunddaten.Verpackungen)
            VPmodel.Daten.Name = "Kiste "
            VPmodel.Daten.CreateNewId()
        Else
            ' This sets AktuelleVerpackung as a side effect, which OnDelete later relies on. An
            ' unknown Id ends the method without opening a dialog.
            AktuelleVerpackung = DModell.Grunddaten.Verpackungen.GetElement(Id)
            If AktuelleVerpackung Is Nothing Then Exit Sub
            VPmodel.Daten = AktuelleVerpackung.Clone
        End If
        Dim f As New fwpVerpackungEdit
        f.Owner = fVerpackungen
        f.DataContext = VPmodel
        If f.ShowDialog Then
            VPmodel.Daten.Speichern(True)
        End If
    End Sub

    Private _FilterModus As FilterModi = FilterModi.Aktiv
    Public Property FilterModus As FilterModi
        Get
            Return _FilterModus
        End Get
        Set
            ' There is no equality check, so every assignment reapplies the filter, even when the
            ' mode is unchanged.
            _FilterModus = Value
            VPFilter.Modus = Value
            FilterAnwenden()
        End Set
    End Property

    Private VPFilter As New VerpackungsFilter
    Private Sub FilterAnwenden()
        ' Setting Filter on a ListCollectionView refreshes the view, so the predicate runs over
        ' all items again even though it still points at the same VPFilter.
        VerpackungsView.Filter = New Predicate(Of Object)(AddressOf VPFilter.Filter)
    End Sub

    Public Sub OnDelete()
        ' Acts on the list's selection; the filter then moves it to the hidden entries.
        If AktuelleVerpackung Is Nothing Then Exit Sub
        AktuelleVerpackung.Delete()
        FilterAnwenden()
    End Sub

    Private Class VerpackungsFilter
        Public Modus As FilterModi = FilterModi.Aktiv
        Public EinheitenTyp As Datenmodel.Stammdaten.Einheiten.Einheit

        ''' <summary>
        ''' Sichtbar starts as True, so Alle keeps every packaging, Aktiv takes Anzeigen and
        ''' Ausgeblendet takes geloescht. Only the visible items are then narrowed by unit, using
        ''' reference identity. For example, with mode Aktiv, a shown packaging whose DosierEH is
        ''' the kg unit stays when kg is chosen and is hidden when Stk. is chosen.
        ''' </summary>
        Public Function Filter(item As Object) As Boolean
            Dim Verpackung = TryCast(item, Datenmodel.GrundDaten.Verpackungen.Verpackung)
            If Verpackung IsNot Nothing Then
                Dim Sichtbar As Boolean = True
                If Modus = FilterModi.Aktiv Then Sichtbar = Verpackung.Anzeigen
                If Modus = FilterModi.Ausgeblendet Then Sichtbar = Verpackung.geloescht

                If Sichtbar Then
                    If EinheitenTyp IsNot Nothing Then
                        If EinheitenTyp.EHTyp <> Datenmodel.Stammdaten.Einheiten.Einheit.EinheitTyp.Unbekannt Then
                            Sichtbar = Verpackung.DosierEH Is EinheitenTyp
                        End If
                    End If
                End If
                Return Sichtbar
            Else
                ' Items of any other type are hidden.
                Return False
            End If
        End Function
    End Class

End Class
