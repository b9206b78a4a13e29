' Manages the Zwischenfrucht entries of the Betriebsmittel administration. Each data-model
' Zwischenfrucht is wrapped in a VMZfListElement and shown through a ListCollectionView sorted by
' name. A nested ZwischenfruchtFilter filters that view by the current mode. Changing FilterModus
' or raising MapObjectChanged on the data-model collection both reapply the filter. Editing runs
' through a VMZwischenfrucht dialog and replaces the list element only after OK. Stock amounts
' arrive per element through MittelBestand, and OnBestandFortschreiben later transfers them.
Imports System.ComponentModel
Imports Datenmodel
Imports Datenmodel.Betriebsmittel
Imports System.Collections.ObjectModel
Imports System.Windows.Data


Namespace Betriebsmittel
    Public Class ZwischenfruchtVW
        Inherits VMBetriebsmittelMaster

        Dim ZwischenfruchtListe As ObservableCollection(Of VMZfListElement) = New ObservableCollection(Of VMZfListElement)
        Dim _FilterModus As FilterModi
        ''' <summary>
        ''' Declared WithEvents so the collection's MapObjectChanged event reaches
        ''' _ZFListe_PropertyChanged.
        ''' </summary>
        Dim WithEvents _ZFListe As Datenmodel.Betriebsmittel.ZwischenFruechte = DModell.Betriebsmittel.Zwischenfruechte
        Dim ZFfilter As ZwischenfruchtFilter = New ZwischenfruchtFilter

        Public Sub New()
            For Each Zf As Datenmodel.Betriebsmittel.Zwischenfrucht In DModell.Betriebsmittel.Zwischenfruechte.ZFListe.Values
                ZwischenfruchtListe.Add(New VMZfListElement With {.Daten = Zf})
                MittelListe.Add(Zf)
            Next
            Verwaltungtext = "Zwischenfruchtverwaltung"
            EinzelLager = DModell.AktuelleSettings.ZFLagerEinzelbetrieb
            ' The view must exist before FilterModus is set below, because the setter's FilterZF
            ' assigns the view's Filter.
            ZwischenfruchtView = New ListCollectionView(ZwischenfruchtListe)
            ' Sorts on the nested path Daten.Name of each list element, not on the wrapper itself.
            ZwischenfruchtView.SortDescriptions.Add(New SortDescription("Daten.Name", ListSortDirection.Ascending))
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
                ' The filter object reads its mode only when it evaluates an item, so the mode is
                ' copied before FilterZF reapplies it.
                ZFfilter.FilterModus = _FilterModus
                FilterZF()
            End Set
        End Property


        Private Sub _ZFListe_PropertyChanged(Id As Guid) Handles _ZFListe.MapObjectChanged
            FilterZF()
        End Sub

        Private Sub FilterZF()

            ' Assigning Filter, even the same delegate again, makes the ListCollectionView
            ' re-evaluate every element. That is how mode and data changes become visible.
            ZwischenfruchtView.Filter = AddressOf ZFfilter.Filter

        End Sub
        Public Overrides Sub OnBestandFortschreiben()
            ZeigeErweitertesNeu = False
            If FrageBestandÜbertragen() Then

                For Each ZFListElemet In ZwischenfruchtListe

                    ' Bestand is nullable, so only positive amounts are transferred. For example,
                    ' 3.5 is transferred, while 0 or the Nothing left by BestandswerteClear is
                    ' skipped.
                    If ZFListElemet.Bestand IsNot Nothing AndAlso ZFListElemet.Bestand > 0 Then
                        BestandÜbertragen(ZFListElemet.Daten, ZFListElemet.Bestand)
                    End If

                Next
            End If

        End Sub

        Public Property ZwischenfruchtView As ListCollectionView
        Dim _AktuellesZF As VMZfListElement
        Public Property AktuelleZwischenfrucht As VMZfListElement
            Get
                Return _AktuellesZF
            End Get
            Set(value As VMZfListElement)
                _AktuellesZF = value
                ' A Nothing selection leaves the base class's AktuellesMittel at its previous
                ' value.
                If Not value Is Nothing Then
                    AktuellesMittel = value.Daten
                End If
            End Set
        End Property

        Public Overrides Sub OnItemEdit(Id As Guid?, Neu As Boolean)
            Dim Zf As VMZwischenfrucht = New VMZwischenfrucht
            If Neu Then
                Zf.Daten = New Datenmodel.Betriebsmittel.Zwischenfrucht(DModell.Betriebsmittel.Zwischenfruechte)
                ' New entries get their dosage and price units from element 2 of the respective
                ' Stammdaten lists.
                Zf.Daten.DosierEH = DModell.Stammdaten.DosierEH.GetElement(2)
                Zf.Daten.PreisEH = DModell.Stammdaten.PreisEH.GetElement(2)
            Else
                If AktuelleZwischenfrucht.Daten Is Nothing Then
                    Exit Sub
                Else
                    ' The dialog binds to the result of Clone rather than to the listed Daten
                    ' itself.
                    Zf.Daten = AktuelleZwischenfrucht.Daten.Clone(Nothing)
                End If
            End If

            Zf.Daten.ViewModell = Zf

            Dim fwp As fwpZwischenfrucht = New fwpZwischenfrucht With {.DataContext = Zf}
            If fwp.ShowDialog = True Then
                If Not Neu Then  'eine eventuell vorhandene löschen

                    ' The old element is matched by Id rather than by reference, then removed so
                    ' the saved data can be re-added below.
                    ZwischenfruchtListe.Remove(ZwischenfruchtListe.First(Function(listElement) listElement.Daten.Id = Zf.Daten.Id))
                End If
                Zf.Daten.Speichern(True, True, Nothing)
                ZwischenfruchtListe.Add(New VMZfListElement With {.Daten = Zf.Daten})

            End If
        End Sub
        Public Sub OnMittelDelete()
            If AktuelleZwischenfrucht Is Nothing OrElse Not Prüfen.Rückfrage(AktuelleZwischenfrucht.Daten, "") Then Exit Sub
            AktuelleZwischenfrucht.Daten.Delete()
        End Sub

        Public Overrides Sub MittelBestand(Menge As Double, BM As Datenmodel.Betriebsmittel.BetriebsmittelElementMaster)
            Try
                ' The element is looked up by reference identity with BM, not by Id.
                ZwischenfruchtListe.FirstOrDefault(Function(Zf) Zf.Daten Is BM).Bestand = Menge
            Catch ex As Exception
            End Try

        End Sub
        Public Overrides Sub BestandswerteClear()
            If ZwischenfruchtListe Is Nothing Then Exit Sub
            For Each zfListElemet In ZwischenfruchtListe
                ' Nothing here makes OnBestandFortschreiben skip the element until a new amount
                ' arrives.
                zfListElemet.Bestand = Nothing
            Next
        End Sub
#Region "Filterfunktionen"
        Class ZwischenfruchtFilter
            Public Property FilterModus As FilterModi
            ''' <summary>
            ''' Alle accepts every item and Aktiv accepts items whose Daten.Anzeigen is set. Any
            ''' other mode accepts only items whose Daten.geloescht is set.
            ''' </summary>
            Public Function Filter(ByVal item As Object) As Boolean
                Dim Zf As VMZfListElement = TryCast(item, VMZfListElement)

                If FilterModus = FilterModi.Alle Then
                    Return True
                ElseIf FilterModus = FilterModi.Aktiv Then
                    Return Zf.Daten.Anzeigen
                Else
                    Return Zf.Daten.geloescht
                End If
            End Function
        End Class
#End Region

    End Class
End Namespace
