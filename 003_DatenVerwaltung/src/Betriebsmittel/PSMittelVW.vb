' A view model for managing plant protection products. It wraps each product of the data model's
' Pflanzenschutzmittel list in a VMPSlistElement held in PSMliste, and shows them through a sorted
' ListCollectionView. That view is filtered by a nested PSMittelFilter, whose settings change
' through the FilterModus, WirkBereich and WirkstoffFilter setters; each setter then reassigns the
' filter predicate. Editing products or indications opens modal dialogs on clones, and saves only
' when the dialog is accepted. Change events from the data model replace the affected list element
' on the dispatcher thread.
Imports System.ComponentModel
Imports System.Windows.Data

Namespace Betriebsmittel
Public Class PSMittelVW
    Inherits VMBetriebsmittelMaster
    Private WithEvents _PSListe As Datenmodel.Betriebsmittel.Pflanzenschutzmittel = DModell.Betriebsmittel.Pflanzenschutzmittel

    ''' <summary>
    ''' Rebuilds the list element of one changed product: it updates the map object, removes the old
    ''' element and adds a fresh one. The sort description on PSMittelView places the new element
    ''' back in name order.
    ''' </summary>
    Private Sub _PSListe_MapObjectChanged(ID As Guid) Handles _PSListe.MapObjectChanged

        Dim Dispatcher = DModell.Dispatcher
        ' With no dispatcher, or already on its thread, the work runs directly. Otherwise the
        ' handler re-enters itself through Dispatcher.Invoke, because the observable collection is
        ' bound to the view.
        If Dispatcher Is Nothing OrElse Dispatcher.CheckAccess Then
            DModell.Betriebsmittel.Pflanzenschutzmittel.MapObject.Update(ID)
            Dim AlterEintrag = PSMliste.FirstOrDefault(Function(p) p.Daten.Id = ID)

            If AlterEintrag IsNot Nothing Then PSMliste.Remove(AlterEintrag)
            Dim PSmittel = CType(DModell.Betriebsmittel.Pflanzenschutzmittel.GetElement(ID), Datenmodel.Betriebsmittel.PsMittel)
            ' A product whose Id differs from its ReferenzMittelId gets its reference product
            ' loaded. A product that is its own reference keeps ReferenzMittel as it is.
            If Not PSmittel.Id = PSmittel.ReferenzMittelId Then PSmittel.ReferenzMittel = DModell.Betriebsmittel.Pflanzenschutzmittel.GetElement(PSmittel.ReferenzMittelId)
            PSMliste.Add(New VMPSlistElement() With {.Daten = PSmittel, .Parent = Me})
            ' Reassigning the Filter predicate makes the ListCollectionView re-run it, so the
            ' added element is checked against the current filter settings.
            FilterePSM()
        Else
            Dispatcher.Invoke(Sub() _PSListe_MapObjectChanged(ID))
        End If
    End Sub

    Public Property ShowSammelAktionBox As Boolean

    Private PSMfilter As New PSMittelFilter()


    Public Property SymbolHeight As Integer = 16

    Public Sub New()
        ' Inserted at index 0, this gives the ingredient list a blank first choice for
        ' WirkstoffFilter.
        Wirkstoffliste.Insert(0, New Datenmodel.GrundDaten.PSWirkstoffe.PSwirkstoff(Nothing) With {.Name = ""})
        'Kulturgruppen die eine Kultur mit einem Satz in einem Schlag enthalten
        Dim GruppenListe As New List(Of Datenmodel.GrundDaten.KulturGruppen.KulturGruppe)
        ' Collects the culture groups of this year's fields by main culture. Groups without a
        ' PSHierarchie and container groups are skipped.
        For Each Gruppe In (From S In DModell.Grunddaten.Schlaege.SchlagListe.Values Where S.Erntejahr = DModell.AktuellesJahr Group By S.Hauptkultur.Kulturgruppe Into KGRuppe = Group).ToList
            If Gruppe.Kulturgruppe.PSHierarchie IsNot Nothing AndAlso Not Gruppe.Kulturgruppe.IstContainer Then GruppenListe.Add(Gruppe.Kulturgruppe)
        Next
        ' Adds the culture groups of visible sets on this year's fields. A set without a field is
        ' excluded, and Contains prevents duplicates. All list elements share this one
        ' GruppenListe instance.
        For Each SG In (From Satz In DModell.Grunddaten.SatzDaten.SatzListe.Values Where If(Satz.Schlag Is Nothing, False, Satz.Schlag.Erntejahr = DModell.AktuellesJahr) And Satz.Anzeigen Group By Satz.Kultur.Kulturgruppe Into Kultur = Group)

            If Not GruppenListe.Contains(SG.Kulturgruppe) AndAlso SG.Kulturgruppe.PSHierarchie IsNot Nothing Then GruppenListe.Add(SG.Kulturgruppe)
        Next
        For Each PSM In DModell.Betriebsmittel.Pflanzenschutzmittel.PSListe.Values
            PSMliste.Add(New VMPSlistElement With {.Daten = PSM, .Parent = Me, .KGruppen = GruppenListe})
            MittelListe.Add(PSM)
        Next
        Verwaltungtext = "Pflanzenschutzmittelverwaltung"
        EinzelLager = DModell.AktuelleSettings.PSLagerEinzelbetrieb
        ' PSMittelView must exist before WirkBereich is assigned below, because that setter calls
        ' FilterePSM, which sets PSMittelView.Filter.
        PSMittelView = New ListCollectionView(PSMliste)
        PSMittelView.SortDescriptions.Add(New SortDescription("Daten.Name", System.ComponentModel.ListSortDirection.Ascending))
        Dim AlleBereich = New Datenmodel.Stammdaten.PSWirkbereiche.PSwirkbereich(0, "Alle", False, True)
        WirkBereich = AlleBereich
        BereichsListe.Add(AlleBereich)
        ' Adds 15 areas keyed by the powers of two 1, 2, 4, … 16384. PSMittelFilter tests these
        ' keys as single bits of a product's WirkbereichsWert.
        For i As Integer = 0 To 14
            BereichsListe.Add(DModell.Stammdaten.PSWirkbereiche.MapObject(2 ^ i))

        Next
        WirkstoffView.SortDescriptions.Add(New SortDescription("Name", System.ComponentModel.ListSortDirection.Ascending))
        AusbringwerteLaden()
        BestandswerteErrechnen()


    End Sub
    ''' <summary>
    ''' Assigning a new predicate, even the same method, is what makes the view refresh.
    ''' </summary>
    Private Sub FilterePSM()
        PSMittelView.Filter = New Predicate(Of Object)(AddressOf PSMfilter.Filter)
    End Sub
    Public Property BereichsListe As New List(Of Datenmodel.Stammdaten.PSWirkbereiche.PSwirkbereich)
    Private _WirkBereich As Datenmodel.Stammdaten.PSWirkbereiche.PSwirkbereich


    Public Property WirkBereich As Datenmodel.Stammdaten.PSWirkbereiche.PSwirkbereich
        Get
            Return _WirkBereich
        End Get
        Set(value As Datenmodel.Stammdaten.PSWirkbereiche.PSwirkbereich)
            _WirkBereich = value
            PSMfilter.WirkGruppe = value
            FilterePSM()
        End Set
    End Property
    Public Property Wirkstoffliste As System.Collections.ObjectModel.ObservableCollection(Of Datenmodel.GrundDaten.PSWirkstoffe.PSwirkstoff) = DModell.Grunddaten.PSWirkstoffe.WirkstoffListe.DataCollection
    Public Property WirkstoffView As New System.Windows.Data.ListCollectionView(Wirkstoffliste)

    Private _WirkstoffFilter As Datenmodel.GrundDaten.PSWirkstoffe.PSwirkstoff

    Public Property WirkstoffFilter() As Datenmodel.GrundDaten.PSWirkstoffe.PSwirkstoff
        Get
            Return _WirkstoffFilter
        End Get
        Set(value As Datenmodel.GrundDaten.PSWirkstoffe.PSwirkstoff)
            ' Only an ingredient with an Id value filters the list. Nothing, or an entry whose Id
            ' has no value, clears the ingredient filter, while the selection itself is still
            ' stored.
            If value IsNot Nothing AndAlso value.Id.HasValue Then
                PSMfilter.WirkStoff = value
            Else
                PSMfilter.WirkStoff = Nothing
            End If
            _WirkstoffFilter = value
            FilterePSM()
        End Set
    End Property

    Public Property PSMliste As New System.Collections.ObjectModel.ObservableCollection(Of VMPSlistElement)

    Public Property PSMittelView As System.Windows.Data.ListCollectionView

    Private _FilterModus As FilterModi = FilterModi.Aktiv
    Public Overrides Property FilterModus As FilterModi
        Get
            Return _FilterModus
        End Get
        Set(value As FilterModi)
            _FilterModus = value
            PSMfilter.Filtermodus = _FilterModus
            ' Enumerating PSMittelView passes SetFilterModus only to the elements visible under
            ' the old filter. The filter is reapplied afterwards.
            For Each PSM As VMPSlistElement In PSMittelView
                PSM.SetFilterModus(value)
            Next
            FilterePSM()
        End Set
    End Property


    Public Property Daten As Datenmodel.Betriebsmittel.PsMittel

    Private _AktuellesPSM As VMPSlistElement

    Public Property AktuellesPSM() As VMPSlistElement
        Get
            Return _AktuellesPSM
        End Get
        Set(ByVal value As VMPSlistElement)
            ' Setting Nothing keeps the previous Daten and raises no AktuellesPSM notification.
            ' Daten is still announced in every case.
            _AktuellesPSM = value
            If value IsNot Nothing Then
                Daten = value.Daten
                AktuellesMittel = value.Daten
                OnPropertyChanged("AktuellesPSM")
            End If

            OnPropertyChanged("Daten")
        End Set
    End Property

    ''' <summary>
    ''' After the user confirms, every product with a stock above zero passes that amount to
    ''' BestandÜbertragen. Elements whose Bestand is Nothing or 0 are skipped.
    ''' </summary>
    Public Overrides Sub OnBestandFortschreiben()
        ZeigeErweitertesNeu = False
        If FrageBestandÜbertragen() Then
            For Each PSM In PSMliste
                If PSM.Bestand IsNot Nothing AndAlso PSM.Bestand > 0 Then
                    BestandÜbertragen(PSM.Daten, PSM.Bestand)
                End If
            Next
        End If

    End Sub

    Private fPS As fwpPSMittel
    Private vmPSM As VMPSmittel
    Private RefreshAktiv As Boolean
    ''' <summary>
    ''' A new product starts with element 0 of DosierEH as both dosing and price unit. An existing
    ''' one is edited as a clone, so cancelling the dialog leaves the stored product unchanged. An
    ''' unknown Id ends the method before any dialog opens.
    ''' </summary>
    Public Overrides Sub OnItemEdit(Id As Guid?, Neu As Boolean)
        vmPSM = New VMPSmittel(Me)
        If Neu Then
            vmPSM.Daten = New Datenmodel.Betriebsmittel.PsMittel(DModell.Betriebsmittel.Pflanzenschutzmittel)
            vmPSM.WirkstoffListeLaden()
            vmPSM.Daten.DosierEH = DModell.Stammdaten.DosierEH.GetElement(0)
            vmPSM.Daten.PreisEH = DModell.Stammdaten.DosierEH.GetElement(0)
        Else
            Daten = DModell.Betriebsmittel.Pflanzenschutzmittel.GetElement(Id)
            If Daten Is Nothing Then Exit Sub
            vmPSM.Daten = Daten.Clone
            If vmPSM.Daten.WirkstoffListe.Count = 0 Then vmPSM.WirkstoffListeLaden()
            For Each GF In Daten.GefahrenSymbole
                vmPSM.GefahrenSymbole.Add(GF)
            Next
        End If
        vmPSM.Daten.ViewModell = vmPSM
        fPS = New fwpPSMittel() With {.Owner = DModell.MainWindow}
        ' The area bitmask is copied into the dialog's view model here, and written back only
        ' after the dialog returns True.
        vmPSM.WirkGruppenvalue = vmPSM.Daten.WirkbereichsWert
        fPS.DataContext = vmPSM

        If fPS.ShowDialog Then
            vmPSM.Daten.WirkbereichsWert = vmPSM.WirkGruppenvalue
            vmPSM.Daten.Gefahrenklasse = vmPSM.Daten.Gefahrenklasse
            vmPSM.Daten.Speichern()
            If Daten Is Nothing Then
                For Each P As VMPSlistElement In PSMittelView
                    ' Ids are compared, because the saved object is the clone and not the instance
                    ' held by the list element.
                    If P.Daten.Id = vmPSM.Daten.Id Then
                        AktuellesMittel = P.Daten
                        OnPropertyChanged("AktuellesMittel")
                        Exit For
                    End If
                Next
            Else
                If vmPSM.Daten.Anzeigen <> Daten.Anzeigen AndAlso FilterModus Then
                    If AktuellerIndex Then
                        AktuellesMittel = PSMittelView.GetItemAt(AktuellerIndex - 1).Daten
                        OnPropertyChanged("AktuellesMittel")
                    End If
                End If
            End If
        End If
    End Sub

    Private _ZeigeNeuOptionen As Boolean
    Public Property ZeigeNeuOptionen As Boolean
        Get
            Return _ZeigeNeuOptionen
        End Get
        Set(ByVal value As Boolean)
            _ZeigeNeuOptionen = value
            OnPropertyChanged("ZeigeNeuOptionen")
        End Set
    End Property

    Public Property AktuelleIndikation As Datenmodel.Betriebsmittel.PsIndikation

    ''' <summary>
    ''' Deletes the selected product only after Prüfen.Rückfrage confirms. With no selection nothing
    ''' happens.
    ''' </summary>
    Public Sub OnPSMDelete()
        If AktuellesPSM Is Nothing OrElse Not Prüfen.Rückfrage(AktuellesPSM.Daten, "") Then Exit Sub
        AktuellesPSM.Daten.Delete()
    End Sub

    ''' <summary>
    ''' Needs a selected product. A new indication is bound to AktuellesMittel, while an existing
    ''' one is edited as a clone of AktuelleIndikation.
    ''' </summary>
    Public Sub OnInidikaEdit(Neu As Boolean)
        If AktuellesMittel Is Nothing Then Exit Sub
        Dim xvmIndikation As VMIndikation = New VMIndikation() With {.PSMittel = Daten}

        xvmIndikation.Zulassungasrten = DModell.Stammdaten.PSZulassungsart.GetList
        If Neu Then
            xvmIndikation.Daten = New Datenmodel.Betriebsmittel.PsIndikation(DModell.Betriebsmittel.PSIndikationen) With {.PSmittel = AktuellesMittel}
        Else
            xvmIndikation.Daten = AktuelleIndikation.Clone
        End If
        xvmIndikation.Daten.ViewModell = xvmIndikation
        ' For indications not taken from the product list, the culture choices come from this
        ' year's fields: the main culture's group and each set's culture group. Only groups with a
        ' PSCode count, and Contains keeps each PSKultur once.
        If Not xvmIndikation.Daten.AusPSMliste Then
            For Each Schlag In (From S In DModell.Grunddaten.Schlaege.SchlagListe.Values Where S.Erntejahr = AktuellesJahr)
                If Schlag.Hauptkultur.Kulturgruppe.PSCode IsNot Nothing AndAlso Not xvmIndikation.KulturListe.Contains(DModell.Stammdaten.PSKultur.GetElement(Schlag.Hauptkultur.Kulturgruppe.PSCode)) Then
                    xvmIndikation.KulturListe.Add(DModell.Stammdaten.PSKultur.GetElement(Schlag.Hauptkultur.Kulturgruppe.PSCode))
                End If
                If Schlag.SatzListe IsNot Nothing Then
                    For Each Satz In Schlag.SatzListe
                        If Satz.Kultur.Kulturgruppe.PSCode IsNot Nothing AndAlso Not xvmIndikation.KulturListe.Contains(DModell.Stammdaten.PSKultur.GetElement(Satz.Kultur.Kulturgruppe.PSCode)) Then
                            xvmIndikation.KulturListe.Add(DModell.Stammdaten.PSKultur.GetElement(Satz.Kultur.Kulturgruppe.PSCode))
                        End If
                    Next
                End If
            Next

        End If
        Dim xfwpPSIndikation As New fwpPSIndikation With {.DataContext = xvmIndikation, .Owner = DModell.MainWindow}

        ' ShowDialog returns a nullable Boolean, so saving happens only on an explicit True
        ' result.
        If xfwpPSIndikation.ShowDialog Then xvmIndikation.Daten.Speichern()
    End Sub
    ''' <summary>
    ''' Deletion needs a selected indication and a confirmed prompt.
    ''' </summary>
    Public Sub OnIndikaDelete()
        If AktuelleIndikation Is Nothing OrElse Not Prüfen.Rückfrage(AktuelleIndikation, "") Then Exit Sub
        AktuelleIndikation.Delete()
        ' The product's indication list filters on Anzeigen; setting its filter again hides the entry.
        PSMliste.FirstOrDefault(Function(P) P.Daten Is AktuelleIndikation.PSmittel)?.FiltereIndikationen()
    End Sub
    ''' <summary>
    ''' Declared WithEvents so that a HandEingabe raised during ShowImport opens the manual entry
    ''' dialog through PSimport_HandEingabe.
    ''' </summary>
    Dim WithEvents PSimport As ImExport.Pflanzenschutz.PSMimport

    Private Sub PSimport_HandEingabe() Handles PSimport.HandEingabe
        OnItemEdit(Nothing, True)
    End Sub
    Public Sub OnNeuPS()
        PSimport = New ImExport.Pflanzenschutz.PSMimport
        PSimport.ShowImport()
        ' Clearing the field also detaches the HandEingabe handler once the import has finished.
        PSimport = Nothing
    End Sub

    Public Sub OnNeuIndikation()
        OnInidikaEdit(True)
    End Sub

    Dim xPSMzusatz As ImExport.Pflanzenschutz.ZusatzstoffAnlegen
    Public Sub OnNeuZusatzstoff()
        xPSMzusatz = New ImExport.Pflanzenschutz.ZusatzstoffAnlegen
        xPSMzusatz.ShowZusatzStoffe()

    End Sub

    ''' <summary>
    ''' Finds the list element by reference identity with BM and sets its displayed stock. An
    ''' unknown BM changes nothing, and any exception is caught without action.
    ''' </summary>
    Public Overrides Sub MittelBestand(Menge As Double, BM As Datenmodel.Betriebsmittel.BetriebsmittelElementMaster)
        Try
            Dim Eintrag As VMPSlistElement = PSMliste.FirstOrDefault(Function(PS) PS.Daten Is BM)
            If Eintrag IsNot Nothing Then Eintrag.Bestand = Menge
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Resets the displayed stock of every element to Nothing, so products without booked stock
    ''' show no value.
    ''' </summary>
    Public Overrides Sub BestandswerteClear()
        If PSMliste Is Nothing Then Exit Sub
        For Each PS In PSMliste
            PS.Bestand = Nothing
        Next
    End Sub

    ''' <summary>
    ''' Holds the three filter criteria, which the view model sets before reassigning Filter.
    ''' </summary>
    Public Class PSMittelFilter
        Public Property Filtermodus As FilterModi = FilterModi.Aktiv
        Public Property WirkGruppe As Datenmodel.Stammdaten.PSWirkbereiche.PSwirkbereich

        Public Property WirkStoff As Datenmodel.GrundDaten.PSWirkstoffe.PSwirkstoff = Nothing


        Public Function Filter(item As Object) As Boolean
            Dim psm = TryCast(item, VMPSlistElement)
            ' Entries whose PSNummer equals "BD" are hidden in every filter mode.
            If psm.Daten.PSNummer = "BD" Then Return False

            Dim IstAktiv As Boolean
            ' Aktiv shows products with Anzeigen, Ausgeblendet shows products flagged geloescht,
            ' and any other mode lets every product through to the next checks.
            If Filtermodus = FilterModi.Aktiv Then
                IstAktiv = psm.Daten.Anzeigen
            ElseIf Filtermodus = FilterModi.Ausgeblendet Then
                IstAktiv = psm.Daten.geloescht
            Else
                IstAktiv = True
            End If
            If IstAktiv AndAlso WirkStoff IsNot Nothing Then
                Dim enth As Boolean = False
                For Each Ws In psm.Daten.WirkstoffListe
                    ' The ingredient is matched by reference identity, so only instances taken
                    ' from the same ingredient list match.
                    If Ws.Wirkstoff Is WirkStoff Then
                        enth = True
                        Exit For
                    End If
                Next
                IstAktiv = enth
            End If
            ' The area test is a bit AND, and a WirkGruppe with Id 0 skips it. For example,
            ' WirkbereichsWert 5 with area Id 4 gives 5 And 4 = 4, which is nonzero, so the
            ' product passes. With Id 2 the result is 0, so the product is hidden.
            If IstAktiv AndAlso WirkGruppe IsNot Nothing AndAlso WirkGruppe.Id Then IstAktiv = (psm.Daten.WirkbereichsWert And WirkGruppe.Id)
            Return IstAktiv
        End Function
    End Class

End Class
End Namespace
