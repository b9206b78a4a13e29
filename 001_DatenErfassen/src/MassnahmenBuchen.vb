' Opens, edits and saves field-measure bookings (Sammelbuchung) through a WPF entry dialog, then
' turns a confirmed result into saved records, split and linked bookings, terminal tasks and
' outgoing events. OnBuchungEdit is the hub. ShowTracking routes bookings from the
' auto-documentation into it, and OnBuchungEditTaskData parses an imported task XML into an order
' booking, calls it, and writes the chosen names back into that XML. The view model xBuchung is
' rebuilt on each OnBuchungEdit call and stays set after a confirmed dialog, which
' OnBuchungEditTaskData relies on. Auftrag is filled by ReadXML and is Nothing again once
' OnBuchungEditTaskData returns normally.
Imports ImExport
Imports Datenmodel
Imports Datenmodel.Buchen
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.Schlaege
Imports Datenmodel.GrundDaten.Kulturen
Imports Datenmodel.GrundDaten.KulturGruppen

Imports System.Windows
Imports System.IO
Imports System.Data
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports System.Linq
Imports ImExport.ISOXML
Imports ImExport.TorveTra
Imports System.IO.Compression

Public Class MassnahmenBuchen


    ''' <summary>
    ''' Passed into each new VMBuchen as its Jahr. For an existing booking it is then replaced by
    ''' the harvest year of the field of the first displayed assignment.
    ''' </summary>
    Public Jahr As Integer
    Public Property DModell As Daten
    ''' <summary>
    ''' DatenVerwalten and ShowArbeitsgang only forward the matching xBuchung events.
    ''' SendToAgriRouter forwards the TaskWriter event and is also raised directly for a written
    ''' task archive.
    ''' </summary>
    Public Event DatenVerwalten(Bereich As BuchungsBereich)
    Public Event ShowArbeitsgang()
    Public Event SendToAgriRouter(Id As String, Pfad As String)
    Public Event SendToCeres(Job As SprayJob)
    Public Event IsoXMLGebucht(Datei As String)
    Public Event AuftragDrucken(SB As Sammelbuchung)
    ''' <summary>
    ''' Because this field is WithEvents, assigning a new VMBuchen reattaches the two Handles
    ''' methods below, and assigning Nothing detaches them. Only the current dialog's view model can
    ''' therefore raise DatenVerwalten or ShowArbeitsgang here.
    ''' </summary>
    Private WithEvents xBuchung As VMBuchen
    Private Sub xBuchung_DatenVerwalten(Bereich As BuchungsBereich) Handles xBuchung.DatenVerwalten
        RaiseEvent DatenVerwalten(Bereich)
    End Sub
    Private Sub xBuchung_ShowHandArbeit() Handles xBuchung.ShowHandArbeit
        RaiseEvent ShowArbeitsgang()
    End Sub

    ''' <summary>
    ''' Replaced with a fresh TaskWriter before each terminal upload. Because the field is
    ''' WithEvents, the forwarding handler below follows each new instance.
    ''' </summary>
    Private WithEvents _Taskwriter As New ImExport.ISOXML.TaskWriter
    Private Sub _Taskwriter_SendToAgrirouter(Endpoint As String, FilePath As String) Handles _Taskwriter.SendToAgrirouter
        RaiseEvent SendToAgriRouter(Endpoint, FilePath)
    End Sub
    ''' <summary>
    ''' Each call builds its own VmAutoDoku with this object as Parent. The lambda discards the
    ''' Boolean from OnBuchungEdit, so ShowTracking never learns whether the booking was saved.
    ''' </summary>
    Public Sub ShowTracking()
        Dim xVM As New VmAutoDoku With {.Parent = Me}
        ' A sequence booked in the auto-documentation opens the booking dialog.
        AddHandler xVM.BuchungEdit, Sub(SB) OnBuchungEdit(SB)
        xVM.ShowTracking()

    End Sub
    ''' <summary>
    ''' Returns True only when the dialog is confirmed and all save steps finish without an
    ''' exception. It returns False on cancel, on an unfinished tracking run, on a declined area
    ''' dialog, or when an exception is caught and shown. With AltBuchung Nothing, a new booking is
    ''' built from Bereich and the optional field, culture or assignment lists. Otherwise the dialog
    ''' binds to the object returned by AltBuchung.Clone.
    ''' </summary>
    Public Function OnBuchungEdit(AltBuchung As Sammelbuchung, Optional Bereich As BuchungsBereich = Nothing, Optional SchlagListe As System.Collections.ObjectModel.ObservableCollection(Of Schlag) = Nothing, Optional StartKultur As Kultur = Nothing, Optional ZuordnungsListe As List(Of BuchungsZuordnung) = Nothing, Optional BDatum As Date? = Nothing, Optional NeuerSatz As VmNeuerSatz = Nothing) As Boolean
        If AltBuchung IsNot Nothing Then
            ' Proposals from task data, auto-documentation or the data router and planned
            ' bookings are released (booked) first. If a tracking run is attached, the booking can
            ' only be released once that run has finished.
            If Not (AltBuchung.Status <> Datenmodel.Buchen.BuchungsStatus.VorschlagTaskdata AndAlso AltBuchung.Status <> Datenmodel.Buchen.BuchungsStatus.VorschlagAutodoku AndAlso AltBuchung.Status <> Datenmodel.Buchen.BuchungsStatus.VorschlagAgriRouter) OrElse AltBuchung.Status = Datenmodel.Buchen.BuchungsStatus.Planung Then
                If AltBuchung.TrackingSequenz IsNot Nothing Then
                    If AltBuchung.TrackingSequenz.abgeschlossen = False Then
                        MsgBox("Das Tracking für diese Buchung ist noch nicht abgeschlossen." & vbCrLf & vbCrLf & "Deshalb kann die Buchung noch nicht bearbeitet / finalisiert werden.", MsgBoxStyle.Critical, "DorreTec")
                        Return False
                    Else
                        AltBuchung.Status = Datenmodel.Buchen.BuchungsStatus.Gebucht

                    End If
                Else
                    AltBuchung.Status = Datenmodel.Buchen.BuchungsStatus.Gebucht
                End If
            ElseIf AltBuchung.Status = Datenmodel.Buchen.BuchungsStatus.Gebucht AndAlso AltBuchung.Bereich = Nothing Then
                Dim fwpbereich As New fwpDokBereich
                If fwpbereich.ShowDialog = True Then
                    AltBuchung.Bereich = fwpbereich.Befehl
                    AltBuchung.Status = Datenmodel.Buchen.BuchungsStatus.Gebucht
                Else
                    Return False
                End If
            ElseIf Not (AltBuchung.Status <> Datenmodel.Buchen.BuchungsStatus.Gebucht AndAlso AltBuchung.Status <> Datenmodel.Buchen.BuchungsStatus.Gebucht) OrElse AltBuchung.Status = Datenmodel.Buchen.BuchungsStatus.Gebucht Then
                AltBuchung.Status = Datenmodel.Buchen.BuchungsStatus.Gebucht
            End If
        End If

        Dim fwpErfassung As New fwpErfassung
        Dim xUC As System.Windows.Controls.UserControl = Nothing
        Dim Kopf As Boolean
        Try


            Dim AltKultID As New List(Of Guid)
            If AltBuchung IsNot Nothing Then
                ' For an existing booking its stored Bereich always replaces the Bereich argument,
                ' so the argument counts only for new bookings.
                Bereich = AltBuchung.Bereich
            End If
            ' If there is still no area, the machine combination's Einsatzbereich Id is taken and
            ' written back into AltBuchung as well. For a new booking, the ?. operator skips this
            ' step.
            If Bereich = Nothing AndAlso AltBuchung?.MaschinenKombi IsNot Nothing Then
                Bereich = AltBuchung.MaschinenKombi.Einsatzbereich.Id
                AltBuchung.Bereich = Bereich
            End If
            ' VMBuchen receives the Auftrag field, which is set only while OnBuchungEditTaskData
            ' runs and is Nothing for every other caller. The area goes into both Bereich and
            ' BuchungBereich.
            xBuchung = New VMBuchen(Auftrag) With {.IstMultibetieb = DModell.ProgrammConfig.Mutibetrieb, .Bereich = Bereich, .BuchungBereich = Bereich, .Jahr = Jahr}
            ' For Wassergabe with ShowLetztmals, fields with the latest BestellBeginn come first,
            ' then they are ordered by field number.
            If Bereich = BuchungsBereich.Wassergabe AndAlso DModell.AktuelleSettings.ShowLetztmals = True Then
                xBuchung.SchlagView.SortDescriptions.Clear()
                xBuchung.SchlagView.SortDescriptions.Add(New System.ComponentModel.SortDescription("Daten.BestellBeginn", System.ComponentModel.ListSortDirection.Descending))
                xBuchung.SchlagView.SortDescriptions.Add(New System.ComponentModel.SortDescription("Daten.SchlagNr", System.ComponentModel.ListSortDirection.Ascending))
            End If
            ' Rechnen stays False while the selections below are loaded. It is switched back on
            ' just before the single FlächeRechnen call that follows both branches.
            xBuchung.Rechnen = False
            If AltBuchung Is Nothing Then

                xBuchung.IstNeuBuchung = True
                xBuchung.Daten = New Sammelbuchung(DModell.Buchungen.Sammelbuchungen, Bereich)
                xBuchung.Daten.BuchungsHerkunft = Buchungsherkuenfte.Loakale

                If NeuerSatz IsNot Nothing Then
                    NeuerSatz.Parent = xBuchung
                    xBuchung.NeuerSatz = NeuerSatz
                    If NeuerSatz.AKultur?.KulturGruppe IsNot Nothing Then xBuchung.AktuelleKultur = NeuerSatz.AKultur
                    ' When NeuerSatz is given, ZuordnungsListe must not be Nothing, because For
                    ' Each over Nothing throws; the Catch below then shows the error and the
                    ' method returns False. Each assignment is added to the new booking and
                    ' pointed back at it, so both sides refer to each other.
                    For Each Z As BuchungsZuordnung In ZuordnungsListe
                        xBuchung.Daten.Zuordnungen.Add(Z)
                        Z.Sammelbuchung = xBuchung.Daten
                    Next

                End If


                ' Example: BuchungsModus 21 gives mode 1 for Mechanisch, while Pflanzenschutz,
                ' Mineraldüngung and Wirtschaftsdünger always get mode 2. Settings up to 2 are
                ' used as they are, except for Weide, SonstigeKosten, NminWert and Kontrolle,
                ' which always get mode 0.
                If DModell.AktuelleSettings.BuchungsModus > 2 Then
                    If Bereich = BuchungsBereich.Pflanzenschutz OrElse Bereich = BuchungsBereich.Mineraldüngung OrElse Bereich = BuchungsBereich.Wirtschaftsdünger Then
                        xBuchung.AktuellerModus = 2
                    Else
                        xBuchung.AktuellerModus = DModell.AktuelleSettings.BuchungsModus - 20
                    End If

                Else
                    If Bereich = BuchungsBereich.Weide OrElse Bereich = BuchungsBereich.SonstigeKosten OrElse Bereich = BuchungsBereich.NminWert OrElse Bereich = BuchungsBereich.Kontrolle Then
                        xBuchung.AktuellerModus = 0
                    Else
                        xBuchung.AktuellerModus = DModell.AktuelleSettings.BuchungsModus
                    End If

                End If
                ' SchlagListe(0) must exist, so an empty list throws. The culture loop has no Exit
                ' For, so the last entry whose group matches the first field's main culture group
                ' becomes the current culture.
                If SchlagListe IsNot Nothing Then
                    'Für Multi -Modus
                    For Each kw In xBuchung.KulturListe
                        If kw.KulturGruppe.Id = SchlagListe(0).Hauptkultur.Kulturgruppe.Id Then xBuchung.AktuelleKultur = kw
                    Next
                    For Each MSchlag In SchlagListe
                        ' For a field whose main culture group is not yet active, one of two
                        ' things happens. With no active group, a VMKulturwahl is created for it
                        ' and made current, unless the group is a container; a container becomes
                        ' current only for Mechanisch, Mineraldüngung and Wirtschaftsdünger. With
                        ' a group already active, MultiWahl is switched on and the list entry for
                        ' the new group is ticked.
                        If xBuchung.AktiveKulturGruppen.Contains(MSchlag.Hauptkultur.Kulturgruppe) = False Then
                            If xBuchung.AktiveKulturGruppen.Count = 0 Then
                                'Keine Kulturgruppe ist gewählt
                                Dim NKW As New VMKulturwahl With {.KulturGruppe = MSchlag.Hauptkultur.Kulturgruppe, .Gewählt = True}
                                If NKW.KulturGruppe.IstContainer = False Then
                                    xBuchung.AktuelleKultur = NKW
                                Else
                                    If Bereich = BuchungsBereich.Mechanisch OrElse Bereich = BuchungsBereich.Mineraldüngung OrElse Bereich = BuchungsBereich.Wirtschaftsdünger Then xBuchung.AktuelleKultur = NKW
                                End If

                            Else
                                'Es gibt schon eine gewählte Kulturgruppe, also: Feld als nicht gewählt selektieren
                                If xBuchung.MultiWahl = False Then xBuchung.MultiWahl = True
                                For Each KW In xBuchung.KulturListe
                                    If KW.KulturGruppe.Id = MSchlag.Hauptkultur.Kulturgruppe.Id AndAlso Not KW.Gewählt Then KW.Gewählt = True
                                Next
                            End If

                            For Each vms As VMSchlag In xBuchung.SchlagView
                                If vms.Daten.Id = MSchlag.Id Then vms.AlleGewählt = True
                            Next
                        End If

                        ' Runs for every field, including those whose group was already active.
                        ' Each field's culture entry therefore ends up ticked and its row fully
                        ' selected, even when the block above was skipped.
                        For Each kw In xBuchung.KulturListe
                            If kw.KulturGruppe.Id = MSchlag.Hauptkultur.Kulturgruppe.Id AndAlso Not kw.Gewählt Then kw.Gewählt = True
                        Next
                        For Each vms As VMSchlag In xBuchung.SchlagView
                            If vms.Daten.Id = MSchlag.Id Then vms.AlleGewählt = True
                        Next
                    Next
                    If xBuchung.KulturListe.Count > 0 AndAlso xBuchung.AktuelleKultur Is Nothing Then xBuchung.AktuelleKultur = xBuchung.KulturListe(0)
                Else
                    ' The first assignment decides the current culture. Its Satz's culture group
                    ' is used when a Satz is set, otherwise its field's main culture group. If its
                    ' Satz has no Kultur, the current culture is left unchanged, and again the
                    ' last matching entry wins.
                    If ZuordnungsListe IsNot Nothing Then
                        For Each kw In xBuchung.KulturListe
                            If ZuordnungsListe(0).Satz Is Nothing Then
                                If kw.KulturGruppe.Id = ZuordnungsListe(0).Schlag.Hauptkultur.Kulturgruppe.Id Then xBuchung.AktuelleKultur = kw
                            ElseIf ZuordnungsListe(0).Satz.Kultur IsNot Nothing Then
                                If kw.KulturGruppe.Id = ZuordnungsListe(0).Satz.Kultur.Kulturgruppe.Id Then xBuchung.AktuelleKultur = kw
                            End If

                        Next


                        ' Uses the same group handling as the SchlagListe case, but takes the
                        ' Satz's culture group for variety assignments. Here a container group
                        ' never becomes the current culture.
                        For Each Z In ZuordnungsListe
                            If Z.Satz Is Nothing Then
                                If xBuchung.AktiveKulturGruppen.Contains(Z.Schlag.Hauptkultur.Kulturgruppe) = False Then
                                    If xBuchung.AktiveKulturGruppen.Count = 0 Then
                                        'Keine Kulturgruppe ist gewählt
                                        Dim NKW As New VMKulturwahl With {.KulturGruppe = Z.Schlag.Hauptkultur.Kulturgruppe, .Gewählt = True}
                                        If NKW.KulturGruppe.IstContainer = False Then xBuchung.AktuelleKultur = NKW

                                    Else
                                        'Es gibt schon eine gewählte Kulturgruppe, also: Feld als nicht gewählt selektieren
                                        If xBuchung.MultiWahl = False Then xBuchung.MultiWahl = True
                                        For Each KW In xBuchung.KulturListe
                                            If KW.KulturGruppe.Id = Z.Schlag.Hauptkultur.Kulturgruppe.Id AndAlso Not KW.Gewählt Then KW.Gewählt = True
                                        Next
                                    End If
                                End If
                            Else

                                If xBuchung.AktiveKulturGruppen.Contains(Z.Satz.Kultur.Kulturgruppe) = False Then
                                    If xBuchung.AktiveKulturGruppen.Count = 0 Then
                                        'Keine Kulturgruppe ist gewählt
                                        Dim NKW As New VMKulturwahl With {.KulturGruppe = Z.Satz.Kultur.Kulturgruppe, .Gewählt = True}
                                        If NKW.KulturGruppe.IstContainer = False Then xBuchung.AktuelleKultur = NKW

                                    Else
                                        'Es gibt schon eine gewählte Kulturgruppe, also: Feld als nicht gewählt selektieren
                                        If xBuchung.MultiWahl = False Then xBuchung.MultiWahl = True
                                        For Each KW In xBuchung.KulturListe
                                            If KW.KulturGruppe.Id = Z.Satz.Kultur.Kulturgruppe.Id AndAlso Not KW.Gewählt Then KW.Gewählt = True
                                        Next
                                    End If

                                End If
                            End If

                            ' Field-level assignments go to the field row, which also selects all
                            ' its varieties when it has a Sorten list. Variety assignments go only
                            ' to the variety row whose Satz Id matches, so an assignment whose
                            ' Satz has no row stays unattached.
                            For Each vms As VMSchlag In xBuchung.SchlagView
                                If vms.Daten.Id = Z.Schlag.Id Then
                                    If Z.Satz Is Nothing Then
                                        vms.AddZuodnung(Z)
                                        If vms.Sorten IsNot Nothing Then vms.AlleGewählt = True
                                    Else
                                        For Each sorte In vms.Sorten
                                            If sorte.Daten.Id = Z.Satz.Id Then sorte.AddZuodnung(Z)
                                        Next
                                    End If

                                End If
                            Next
                        Next
                    Else
                        If StartKultur IsNot Nothing Then
                            For Each kw In xBuchung.KulturListe
                                If kw.KulturGruppe.Id = StartKultur.Kulturgruppe.Id Then xBuchung.AktuelleKultur = kw
                            Next
                        End If

                    End If

                End If
                ' Example: with a ZuordnungsListe, 11 field rows switch on both filters and 10
                ' rows leave them off. The existing-booking branch makes the same check on
                ' SchlagListe instead of SchlagView.
                If ZuordnungsListe IsNot Nothing AndAlso xBuchung.SchlagView.Count > 10 Then
                    xBuchung.ZeigeNurGebucht = True
                    xBuchung.NurGewaehlteSchlaege = True
                End If
            Else
                ' AltBuchung is still read after this line, for its seed detail and in the status
                ' split. Its Zuordnungen list is changed only in that split.
                xBuchung.Daten = AltBuchung.Clone(Nothing)
                ' BDatum overrides the booking's first date. A booking without assignments then
                ' counts as new, which decides whether the order is sent to the terminal after
                ' saving.
                If BDatum IsNot Nothing Then
                    xBuchung.Datum = BDatum
                    If xBuchung.Daten.Zuordnungen.Count = 0 Then xBuchung.IstNeuBuchung = True
                Else
                    xBuchung.Datum = AltBuchung.FirstDate
                End If

                ' A stored KostenLU takes precedence over Dauer. After confirmation, the duration
                ' is written back to KostenLU in the service-provider or non-per-hectare case, so
                ' reopening the booking shows that stored value.
                If AltBuchung.KostenLU IsNot Nothing Then
                    xBuchung.Dauer = AltBuchung.KostenLU
                Else
                    xBuchung.Dauer = AltBuchung.Dauer
                End If
                If Auftrag IsNot Nothing Then
                    xBuchung.IstNeuBuchung = True
                End If
                If Bereich = BuchungsBereich.Bestellung Then
                    Dim xBE As BEDetail = Nothing
                    ' The seed amount as saved: the clone's is recomputed before the area is known.
                    For Each D In AltBuchung.Details
                        If TypeOf D Is BEDetail Then xBE = D
                    Next
                    ' Example: seed GrundMenge 50 and plant-protection GrundMenge 2 give 2 / (50 /
                    ' 100) = 4 in the dialog. After confirmation the value is multiplied by the
                    ' seed GrundMenge / 100 as then edited, so with 50 it returns to 2. Details
                    ' whose first indication lists "BL" among its ZeitpunktCODEs are left unscaled
                    ' in both steps.
                    If xBE IsNot Nothing Then
                        For Each d In xBuchung.Daten.Details
                            If d.Bereich = BuchungsBereich.Pflanzenschutz Then
                                Dim xPS As PsDetail = TryCast(d, PsDetail)
                                If xPS IsNot Nothing Then
                                    If xPS?.Ind1 Is Nothing OrElse Not xPS.Ind1.ZeitpunktCODEs.Contains("BL") Then
                                        d.GrundMenge = d.GrundMenge / (xBE.GrundMenge / 100)
                                    End If
                                End If
                            End If

                        Next
                    End If
                End If
                ' A tracking sequence without a time allocation gets the auto-documentation time
                ' model from the settings before the dialog opens.
                If xBuchung.Daten.TrackingSequenz IsNot Nothing AndAlso xBuchung.Daten.TrackingSequenz.ZeitZuteilung = Nothing Then xBuchung.Daten.TrackingSequenz.ZeitZuteilung = DModell.AktuelleSettings.AutoDokZeitModell
                ' BuchungsHerkunft values above 2 make the date read-only in the dialog.
                If xBuchung.Daten.BuchungsHerkunft > 2 Then xBuchung.DatumÄnderbar = False
                Dim ersteZO As BuchungsZuordnung = xBuchung.Daten.Zuordnungen.Where(Function(Z) Z.Anzeigen = True).FirstOrDefault
                If ersteZO IsNot Nothing Then xBuchung.Jahr = ersteZO.Schlag.Erntejahr
                ' Rebuilds the culture list from the displayed assignments. It takes non-container
                ' main culture groups, the culture group of each Satz, and container main groups
                ' only for assignments without a Satz. Each group appears once, in the order it is
                ' first met.
                Dim KulturListe As List(Of KulturGruppe) = New List(Of KulturGruppe)
                xBuchung.KulturListe.Clear()
                For Each zuo In xBuchung.Daten.Zuordnungen
                    If zuo.Anzeigen = True Then
                        If zuo.Schlag.Hauptkultur.IstContainer = False Then
                            If KulturListe.Contains(zuo.Schlag.Hauptkultur.Kulturgruppe) = False Then
                                KulturListe.Add(zuo.Schlag.Hauptkultur.Kulturgruppe)
                            End If
                        End If
                        If zuo.Satz IsNot Nothing Then
                            If KulturListe.Contains(zuo.Satz.Kultur.Kulturgruppe) = False Then
                                KulturListe.Add(zuo.Satz.Kultur.Kulturgruppe)
                            End If
                        End If
                        If zuo.Satz Is Nothing AndAlso zuo.Schlag.Hauptkultur.IstContainer AndAlso AltBuchung IsNot Nothing AndAlso KulturListe.Contains(zuo.Schlag.Hauptkultur.Kulturgruppe) = False Then
                            KulturListe.Add(zuo.Schlag.Hauptkultur.Kulturgruppe)
                        End If
                    End If
                Next
                ' The first group added becomes the current culture, and every group is ticked.
                ' The KulturGewählt handler is attached before Gewählt is set, so a KulturGewählt
                ' raised by that assignment reaches xBuchung.KulturwahlGeändert.
                For Each ku As KulturGruppe In KulturListe
                    Dim xVMKult As New VMKulturwahl With {.KulturGruppe = ku}
                    AddHandler xVMKult.KulturGewählt, AddressOf xBuchung.KulturwahlGeändert
                    xBuchung.KulturListe.Add(xVMKult)
                    If xBuchung.KulturListe.Count = 1 Then
                        xBuchung.AktuelleKultur = xVMKult
                    End If
                    xVMKult.Gewählt = True
                Next

                For Each Z In xBuchung.Daten.Zuordnungen
                    If Z.Anzeigen = True Then
                        '' Schleife durch die Zuordnungen und Schläge
                        ' für jede Zuordnung wird der Schlag (VM Schlag) und ggfs. die SortenZuordnung (VmBestellungSorte) gesucht. 
                        ' Wenn die Sortenzuordnung noch nicht existiert, wird sie erstellt
                        AltKultID.Add(Z.Id)
                        For Each xvm As VMSchlag In xBuchung.SchlagView
                            If xvm.Daten.Id = Z.Schlag.Id Then
                                If Z.Satz Is Nothing Then
                                    If xvm.Daten.Id = Z.Schlag.Id Then
                                        xvm.GesamtwahlEintragen(Z)
                                    End If
                                Else
                                    Dim SortExists As Boolean = False
                                    For Each sorte As VmBestellungSorte In xvm.Sorten
                                        If sorte.Daten.Id = Z.Satz.Id Then
                                            sorte.Zuordnung = Z
                                            ' Example: Satz area 5 with Teilflaeche 3 gives
                                            ' TFgewählt True. Teilflaeche 5 or Nothing gives
                                            ' False.
                                            sorte.TFgewählt = (Z.Teilflaeche <> Nothing AndAlso Z.Teilflaeche <> sorte.Daten.Flaeche)
                                            sorte.Gewählt = True
                                            SortExists = True
                                            Exit For
                                        End If
                                    Next
                                    ' A missing variety row is created from the field's SatzListe
                                    ' entry with the same Id. The water-guidance column is visible
                                    ' only for plant protection with the setting on and a
                                    ' Wasserfuehrung element Id above 0. The spray-programme list
                                    ' is attached only under SmartSpray.
                                    If SortExists = False Then
                                        Dim SatzDaten As Saetze.Satz = xvm.Daten.SatzListe.Where(Function(S) S.Id = Z.Satz.Id).FirstOrDefault
                                        Dim NeueSorte As New VmBestellungSorte With {.Daten = SatzDaten, .ParentSchlag = xvm, .Wählbar = True, .WasserFührungSichtbar = (Bereich = BuchungsBereich.Pflanzenschutz AndAlso DModell.AktuelleSettings.WasserFuehrung AndAlso CType(SatzDaten.Wasserfuehrung, Datenmodel.Stammdaten.StammdatenMaster.StammdatenElement).Id > 0)}
                                        If DModell.ProgrammConfig.SmartSpray = True Then NeueSorte.SprühPrgView = New System.Windows.Data.ListCollectionView(DModell.Grunddaten.SpruehProgramme.ProgrammListe.DataCollection)
                                        NeueSorte.Zuordnung = Z
                                        NeueSorte.TFgewählt = (Z.Teilflaeche <> Nothing AndAlso Z.Teilflaeche <> SatzDaten.Flaeche)

                                        NeueSorte.Gewählt = True
                                        xvm.Sorten.Add(NeueSorte)
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
                ' More than 10 field rows switch on both filters, as for new bookings.
                If xBuchung.SchlagListe.Count > 10 Then
                    xBuchung.ZeigeNurGebucht = True
                    xBuchung.NurGewaehlteSchlaege = True
                End If
            End If
            xBuchung.Rechnen = True
            xBuchung.FlächeRechnen()
            ' A new Satz uses the Satz-creation header instead of the booking header.
            If NeuerSatz Is Nothing Then
                fwpErfassung.panKopf.Children.Add(New ucSammelbuchung)
            Else
                fwpErfassung.panKopf.Children.Add(New ucSatzErstellen)
            End If

            ' Each area gets its own detail control, and Ernte uses a container control.
            Select Case Bereich
                Case BuchungsBereich.Mechanisch : xUC = New ucMM
                Case BuchungsBereich.Bestellung : xUC = New ucBEv2
                Case BuchungsBereich.Pflanzenschutz : xUC = New ucPS
                Case BuchungsBereich.Mineraldüngung : xUC = New ucMD
                Case BuchungsBereich.Wirtschaftsdünger : xUC = New ucWD
                Case BuchungsBereich.Wassergabe : xUC = New ucWA
                Case BuchungsBereich.Kontrolle : xUC = New ucKO
                Case BuchungsBereich.Ernte : xUC = New ucERcontainer
                ' NminWert and SonstigeKosten use the short base-data header.
                Case BuchungsBereich.NminWert : xUC = New ucNmin() : Kopf = True
                Case BuchungsBereich.SonstigeKosten : xUC = New ucSonstige() : Kopf = True
            End Select
            fwpErfassung.panDetail.Children.Add(xUC)
            If Kopf Then
                fwpErfassung.panBasisdaten.Children.Add(New ucBasisKurz)
            Else
                fwpErfassung.panBasisdaten.Children.Add(New ucBasisdaten)

            End If
            fwpErfassung.DataContext = xBuchung
            fwpErfassung.Owner = DModell.MainWindow

            ' Example: on a 1920×1080 screen with an 800×600 window, Left = 960 − 750 = 210 and
            ' Top = 540 − 450 = 90. The window therefore sits 350 units left of and 150 above the
            ' centred position.
            If NeuerSatz IsNot Nothing Then
                fwpErfassung.WindowStartupLocation = WindowStartupLocation.Manual

                ' Berechne die Mittelkoordinaten
                Dim Bwidth As Double = SystemParameters.PrimaryScreenWidth
                Dim BHeight As Double = SystemParameters.PrimaryScreenHeight
                Dim FensterWidth As Double = fwpErfassung.Width
                Dim FensterHeight As Double = fwpErfassung.Height

                ' Berechne die NeuenDailogPosition
                Dim linksPosition As Double = (Bwidth / 2) - ((FensterWidth + 700) / 2)
                Dim oberePosition As Double = (BHeight / 2) - ((FensterHeight + 300) / 2)

                ' Setze die neuen Positionen
                fwpErfassung.Left = linksPosition
                fwpErfassung.Top = oberePosition
            End If


            If fwpErfassung.ShowDialog = True Then
                ' A new Satz is saved in this order. Its geodata takes the Satz name and is saved
                ' first. The field is flagged for sub-field sketches and saved if it was not
                ' flagged yet. The Satz then takes the geodata and is saved. Finally the Satz is
                ' added to the in-memory SatzListe, which is created if it is Nothing.
                If xBuchung.NeuerSatz IsNot Nothing Then
                    If xBuchung.NeuerSatz.GeoDaten IsNot Nothing Then
                        xBuchung.NeuerSatz.GeoDaten.Name = xBuchung.NeuerSatz.Name
                        xBuchung.NeuerSatz.GeoDaten.Speichern(True, True, Nothing)
                        If xBuchung.NeuerSatz.Daten.Schlag.TeilschlagSkizzen = False Then
                            xBuchung.NeuerSatz.Daten.Schlag.TeilschlagSkizzen = True
                            xBuchung.NeuerSatz.Daten.Schlag.Speichern(True, True, Nothing)
                        End If
                    End If
                    xBuchung.NeuerSatz.Daten.GeoDaten = xBuchung.NeuerSatz.GeoDaten
                    xBuchung.NeuerSatz.Daten.Speichern(True, True, Nothing)
                    Dim Schlg As Schlag = xBuchung.NeuerSatz.Daten.Schlag
                    If Schlg.SatzListe Is Nothing Then Schlg.SatzListe = New System.Collections.ObjectModel.ObservableCollection(Of Saetze.Satz)
                    Schlg.SatzListe.Add(xBuchung.NeuerSatz.Daten)
                End If
                ' Example: Menge 2 per hectare on 3.5 ha of EinsatzFläche gives GesamtMenge 7.
                ' With HaBezug set, GesamtMenge stays Nothing.
                If xBuchung.Daten.AusAutodok Then
                    If xBuchung.Detail?.Detail IsNot Nothing Then
                        xBuchung.Detail.Detail.GesamtMenge = Nothing
                        If xBuchung.Detail.HaBezug = False Then
                            xBuchung.Detail.Detail.GesamtMenge = xBuchung.Detail.Detail.Menge * xBuchung.EinsatzFläche
                        End If
                    End If
                End If
                ' A machine combination flagged Insert stores this booking's Taetigkeit as its
                ' standard activity and is then saved.
                If xBuchung.Daten.MaschinenKombi?.Insert = True Then
                    xBuchung.Daten.MaschinenKombi.Standardtaetigkeit = xBuchung.Daten.Taetigkeit
                    xBuchung.Daten.MaschinenKombi.Speichern(True, True, Nothing)
                End If
                ' Example with Dauer 10 on 4 ha. Without service-provider billing, each displayed
                ' assignment gets the booking date and Dauer 10 when HaBezugBasis is set, else 10
                ' / 4 = 2.5. With billing, or with no Dauer, every assignment (hidden ones too)
                ' gets the date. KostenLU then becomes Round(10 / 4) = 2, because Math.Round
                ' rounds 2.5 to the even 2; with HaBezugBasis it takes Dauer unchanged.
                If xBuchung.Daten.AusAutodok = False AndAlso xBuchung.DauerÄnderbar = True Then
                    If xBuchung.AbrechnungDienstleister = False AndAlso xBuchung.Dauer IsNot Nothing Then
                        For Each Z In xBuchung.Daten.Zuordnungen
                            If Z.Anzeigen = True Then
                                Z.Datum = xBuchung.Datum
                                If xBuchung.HaBezugBasis Then
                                    Z.Dauer = xBuchung.Dauer
                                Else
                                    Z.Dauer = xBuchung.Dauer / xBuchung.EinsatzFläche
                                End If
                            End If
                        Next
                    Else
                        For Each Z In xBuchung.Daten.Zuordnungen
                            Z.Datum = xBuchung.Datum
                        Next
                        If xBuchung.HaBezugBasis = False Then
                            If xBuchung.Dauer IsNot Nothing Then
                                xBuchung.Daten.KostenLU = Math.Round(CDbl(xBuchung.Dauer / xBuchung.EinsatzFläche))
                            End If
                        Else
                            xBuchung.Daten.KostenLU = xBuchung.Dauer
                        End If
                    End If
                Else
                    ' Auto-documented bookings, and bookings whose duration cannot be edited, keep
                    ' their stored times. Only displayed assignments still carrying one of the two
                    ' fixed dates compared here take the latest date among the assignments of the
                    ' same field.
                    For Each Z In xBuchung.Daten.Zuordnungen
                        If Z.Anzeigen = True Then
                            If Z.Datum = CDate("01.01.2001") OrElse Z.Datum = CDate("01.01.0001") Then
                                Dim ZOrt = xBuchung.Daten.Zuordnungen.Where(Function(ZO) ZO.Schlag Is Z.Schlag).OrderByDescending(Function(ZO) ZO.Datum).FirstOrDefault
                                If ZOrt IsNot Nothing Then
                                    Z.Datum = ZOrt.Datum
                                Else
                                    ZOrt = xBuchung.Daten.Zuordnungen.OrderByDescending(Function(ZO) ZO.Datum).FirstOrDefault
                                    Z.Datum = ZOrt.Datum
                                End If
                            End If
                        End If
                    Next
                End If

                ' Reverses the division made when the clone was loaded, using the seed GrundMenge
                ' as edited in the dialog. The same "BL" check keeps both steps on the same
                ' details.
                If Bereich = BuchungsBereich.Bestellung Then
                    Dim xBE As BEDetail = Nothing

                    For Each D In xBuchung.Daten.Details
                        If TypeOf D Is BEDetail Then xBE = D
                    Next
                    If xBE IsNot Nothing Then
                        For Each d In xBuchung.Daten.Details
                            If d.Bereich = BuchungsBereich.Pflanzenschutz Then
                                Dim xPS As PsDetail = TryCast(d, PsDetail)
                                If xPS IsNot Nothing Then
                                    If xPS?.Ind1 Is Nothing OrElse Not xPS.Ind1.ZeitpunktCODEs.Contains("BL") Then
                                        d.GrundMenge = d.GrundMenge * (xBE.GrundMenge / 100)
                                    End If
                                End If
                            End If
                        Next
                    End If
                ElseIf Bereich = BuchungsBereich.Ernte Then
                    ' With harvest preparation documentation on and the view showing its list, the
                    ' four preparation values from EVorbereitung are copied onto every ErDetail of
                    ' the booking.
                    If DModell.AktuelleSettings.VorernteDokumentation Then
                        Dim xer As vmER = TryCast(xBuchung.Detail, vmER)
                        If xer IsNot Nothing Then
                            If xer.ZeigeListe = True Then
                                For Each D In xBuchung.Daten.Details
                                    Dim erD As ErDetail = TryCast(D, ErDetail)
                                    If erD IsNot Nothing Then
                                        erD.Befahrbar = xer.EVorbereitung.Befahrbar
                                        erD.Erntereife = xer.EVorbereitung.Erntereife
                                        erD.Faekalien = xer.EVorbereitung.Faekalien
                                        erD.Unkraeuter = xer.EVorbereitung.Unkraeuter
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If

                ' A booking whose auto-documented order is still running is booked once saved.
                If xBuchung.Daten.Status = Datenmodel.Buchen.BuchungsStatus.VorschlagAutodokuAuftragLaeuft Then _
                        xBuchung.Daten.Status = Datenmodel.Buchen.BuchungsStatus.Gebucht

                ' A HelferLohn above 1 becomes the new default in the settings, which are saved at
                ' once. Values of 1 or less keep the stored default.
                If xBuchung.ZeigeHelferstunden AndAlso xBuchung.Daten.HelferLohn > 1 Then
                    DModell.AktuelleSettings.HelferLohn = xBuchung.Daten.HelferLohn
                    DModell.AktuelleSettings.Speichern(True, True, Nothing)
                End If

                ' A status change made in the dialog splits the order. Only the assignments ticked
                ' in the dialog move into a new linked booking, and the rest stay in AltBuchung.
                ' StatusBeiEditBeginn 0 skips the split. The edited booking then gets Status 1 if
                ' it became an order (mode 21), otherwise 0 with its Name cleared.
                If xBuchung.StatusBeiEditBeginn > 0 AndAlso xBuchung.StatusBeiEditBeginn <> xBuchung.Daten.Status Then
                    Dim ObStatus As Integer = Datenmodel.Buchen.BuchungsStatus.Gebucht
                    If xBuchung.ZeigeAuftragName Then ObStatus = Datenmodel.Buchen.BuchungsStatus.Auftrag Else xBuchung.Daten.Name = Nothing

                    xBuchung.Daten.Status = ObStatus
                    Dim rest As New List(Of BuchungsZuordnung)
                    Dim vorhanden As New List(Of BuchungsZuordnung)

                    ' Each displayed assignment of AltBuchung counts as read out when a field row
                    ' holds it as a displayed field-level assignment, or when a ticked variety row
                    ' holds it. Otherwise it goes to rest. The row loop stops at the first row
                    ' that claims it.
                    For Each Z In AltBuchung.Zuordnungen
                        If Z.Anzeigen = True Then
                            Dim ZOausgelesen As Boolean = False
                            For Each vms As VMSchlag In xBuchung.SchlagView
                                If vms.Zuordnung?.Id IsNot Nothing Then
                                    If vms.Zuordnung.Anzeigen = True AndAlso vms.Zuordnung.Id = Z.Id AndAlso vms.Zuordnung.Satz Is Nothing Then
                                        ZOausgelesen = True
                                        vorhanden.Add(Z)
                                    End If
                                    If vms.HatKeineSorten = False Then
                                        For Each sorte As VmBestellungSorte In vms.Sorten
                                            If sorte.Gewählt = True AndAlso sorte.Zuordnung.Id = Z.Id Then
                                                ZOausgelesen = True
                                                vorhanden.Add(Z)
                                                Exit For
                                            End If
                                        Next
                                    End If
                                ElseIf vms.HatKeineSorten = False Then
                                    For Each sorte As VmBestellungSorte In vms.Sorten
                                        If sorte.Gewählt AndAlso sorte.Zuordnung.Id = Z.Id Then
                                            ZOausgelesen = True
                                            vorhanden.Add(Z)
                                            Exit For
                                        End If
                                    Next
                                End If
                                If ZOausgelesen Then Exit For
                            Next
                            If ZOausgelesen = False Then rest.Add(Z)
                        End If
                    Next
                    ' The split happens only when something stays behind. Otherwise the edited
                    ' booking is saved as a single record.
                    If rest.Count > 0 Then
                        'Bloß wenn es bisher nicht ausgelesene Subjekte gibt.

                        'Erstellen der neuen Buchung:

                        Dim addSB As New Sammelbuchung(xBuchung.Daten.parent)
                        addSB.VerbundBuchungen.Clear()
                        addSB.Status = ObStatus
                        addSB.CopyFrom(xBuchung.Daten)
                        addSB.CreateNewId()

                        For Each D In addSB.Details
                            D.CreateNewId()
                            D.Sammelbuchung = addSB

                        Next
                        ' The AltBuchung assignments that were displayed when the dialog opened
                        ' get their geloescht flag reset to False.
                        For Each Z In AltBuchung.Zuordnungen
                            If AltKultID.Contains(Z.Id) Then
                                Z.geloescht = False

                            End If

                        Next

                        ' Walking backwards keeps the indexes valid while RemoveAt shifts later
                        ' entries. Entries flagged geloescht are dropped from addSB. Every other
                        ' entry is re-pointed to addSB and removed from AltBuchung by Id, so one
                        ' assignment is never kept in both bookings.
                        For Z2 As Integer = addSB.Zuordnungen.Count - 1 To 0 Step -1

                            If addSB.Zuordnungen(Z2).geloescht = True Then
                                addSB.Zuordnungen.RemoveAt(Z2)
                            Else
                                addSB.Zuordnungen(Z2).Sammelbuchung = addSB

                                For Z1 As Integer = AltBuchung.Zuordnungen.Count - 1 To 0 Step -1
                                    If AltBuchung.Zuordnungen(Z1).Id = addSB.Zuordnungen(Z2).Id Then AltBuchung.Zuordnungen.RemoveAt(Z1)
                                Next
                            End If
                        Next
                        ' Saving order: addSB first, then the link from AltBuchung to addSB in its
                        ' VerbundBuchungen, then AltBuchung. On this path the edited booking in
                        ' xBuchung.Daten is not saved itself.
                        addSB.Speichern(True, True, Nothing)
                        Dim neueVerbindung As New VerbundBuchungen.VerbundBuchung(DModell.Buchungen.Verbundbuchungen)
                        neueVerbindung.Sammelbuchung = AltBuchung
                        neueVerbindung.VerbundeneBuchung = addSB
                        AltBuchung.VerbundBuchungen.Add(neueVerbindung)
                        AltBuchung.Speichern(True, True, Nothing)
                    Else
                        xBuchung.Daten.Speichern(True, True, Nothing)

                    End If
                Else
                    xBuchung.Daten.Speichern(True, True, Nothing)
                End If
                ' An order goes to the terminal only if it is new, the setting is on, its status
                ' is Auftrag and a device other than "keine" is chosen.
                If xBuchung.IstNeuBuchung AndAlso DModell.AktuelleSettings.AuftragAnTerminal AndAlso xBuchung.Daten.Status = Datenmodel.Buchen.BuchungsStatus.Auftrag AndAlso xBuchung.AktuellesDevice.Kennung <> "keine" Then
                    ' A fresh writer is created for each upload, and the WithEvents field keeps
                    ' its SendToAgrirouter event forwarded.
                    _Taskwriter = New TaskWriter
                    _Taskwriter.AuftragToTask(xBuchung.Daten, xBuchung.AktuellesDevice, DModell.AktuelleSettings.ISOXMLVersion, False)
                End If
                ' For SmartSpray plant-protection orders whose view shows a programme, one job
                ' item is collected per ticked variety, holding the field key, the variety key and
                ' the programme Id. SendToCeres is raised only when at least one item exists.
                If DModell.ProgrammConfig.SmartSpray AndAlso xBuchung.Daten.Status = Datenmodel.Buchen.BuchungsStatus.Auftrag AndAlso xBuchung.Bereich = BuchungsBereich.Pflanzenschutz Then
                    Dim xPS As vmPS = TryCast(xBuchung.Detail, vmPS)

                    If xPS IsNot Nothing AndAlso xPS.ZeigeProgramm = True Then
                        Dim CeresJob As New SprayJob With {.Name = xBuchung.Daten.AuftragName, .DeviceID = xBuchung.SpruehGeraetID}
                        For Each vm As VMSchlag In xBuchung.SchlagView
                            For Each sartenwahl As VmBestellungSorte In vm.Sorten
                                If sartenwahl.Gewählt Then
                                    CeresJob.TargetList.Add(New SprayJob.JobItem With {.Schlag = vm.Daten.SmartKey, .Sorte = sartenwahl.Daten.SmartKey, .Programm = sartenwahl.SprühProgramm.Id})
                                End If
                            Next
                        Next
                        If CeresJob.TargetList.Count > 0 Then
                            RaiseEvent SendToCeres(CeresJob)
                        End If
                    End If


                End If


                ' xBuchung is left set on this return path, because OnBuchungEditTaskData reads
                ' its Daten, AktuelleKultur and AktuellesDevice afterwards.
                xUC = Nothing
                fwpErfassung = Nothing
                ' An imported task file is reported unless its booking was saved as booked.
                If xBuchung.Daten.IsoXmlBuchungsInfo IsNot Nothing AndAlso xBuchung.Daten.Status <> Datenmodel.Buchen.BuchungsStatus.Gebucht Then
                    RaiseEvent IsoXMLGebucht(xBuchung.Daten.IsoXmlBuchungsInfo.DateiPfad)
                End If
                If xBuchung.AuftragAusdrucken = True Then
                    RaiseEvent AuftragDrucken(xBuchung.Daten)
                End If
                Return True
            End If

        Catch ex As Exception
            ' An exception during setup or saving is shown with this location text and code 203.
            ' The method then falls through to the cleanup and returns False, even if some saves
            ' had already run.
            Datenmodel.Print.FehlerWindow(ex, "DatenErfassen -> MassnahmenBuchen -> OnBuchungEdit", 203, False, Nothing)
        End Try
        ' On cancel or error, Detail is cleared before xBuchung is dropped. Setting the WithEvents
        ' field to Nothing also detaches its event handlers.
        xUC = Nothing
        fwpErfassung = Nothing
        xBuchung.Detail = Nothing
        xBuchung = Nothing
        Return False
    End Function


    ''' <summary>
    ''' The list shown by fwpISOsammelbuchung, which binds to this object as its DataContext. It is
    ''' replaced on each OnSammelBuchungsListe call.
    ''' </summary>
    Public Property SBuchungsListe As List(Of Sammelbuchung)
    ''' <summary>
    ''' Confirming marks every passed booking and its IsoXml info as booked. Speichern with False as
    ''' its first argument hands back queries, which are gathered and sent to DModell.Query in one
    ''' call. Each booking must carry IsoXmlBuchungsInfo, since it is written without a Nothing
    ''' check. Cancelling changes nothing and returns False.
    ''' </summary>
    Public Function OnSammelBuchungsListe(SBuchungen As List(Of Sammelbuchung)) As Boolean
        SBuchungsListe = SBuchungen
        Dim fwp As New fwpISOsammelbuchung
        fwp.DataContext = Me
        If fwp.ShowDialog = True Then
            Dim QueryList As New List(Of DatenBank.Query)
            For Each s As Sammelbuchung In SBuchungen
                s.Status = Datenmodel.Buchen.BuchungsStatus.Gebucht
                s.IsoXmlBuchungsInfo.Status = IsoXmlBuchungsStatus.Gebucht
                QueryList.AddRange(s.Speichern(False, True, Nothing))
            Next
            DModell.Query(QueryList, False, False)
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' The parsed task container. OnBuchungEditTaskData creates it, ReadXML fills it, and
    ''' OnBuchungEdit passes it to VMBuchen, where a set container also marks an existing booking as
    ''' new. It is reset to Nothing when the task run ends normally.
    ''' </summary>
    Private Auftrag As XmlAuftrag.AuftragsContainer
    ''' <summary>
    ''' The field ReadXML is currently filling. Each PFD element replaces it and each PNT element
    ''' adds a point to it, so a PNT must come after some PFD in document order.
    ''' </summary>
    Private Schlag As XmlAuftrag.AuftragSchlag

    ''' <summary>
    ''' Parses the task XML, builds an order booking S1 with details and field assignments, and
    ''' opens it in OnBuchungEdit. If the dialog is confirmed, the chosen names are written back
    ''' into the XML, which is saved, zipped, and sent or copied depending on the chosen device.
    ''' Returns the dialog result.
    ''' </summary>
    Public Function OnBuchungEditTaskData(value As FarmBlick.TaskDaten) As Boolean
        Auftrag = New XmlAuftrag.AuftragsContainer
        ReadXML(value.XML.DocumentElement)
        Dim S1 As New Sammelbuchung(DModell.Buchungen.Sammelbuchungen)
        S1.CreateNewId()
        S1.Status = Datenmodel.Buchen.BuchungsStatus.Auftrag

        ' A seed product in either slot makes this a seed booking; otherwise Bereich1 is used
        ' directly. Example: Bereich1 4 with Bereich2 2 gives Bestellung, with an MdDetail first
        ' and a BEDetail second.
        If Auftrag.Bereich1 = 2 OrElse Auftrag.Bereich2 = 2 Then
            S1.Bereich = BuchungsBereich.Bestellung
        Else
            S1.Bereich = Auftrag.Bereich1
        End If

        Dim Detail1 As BuchungsDetailElementMaster = Nothing
        ' Bereich1 holds the area set by ReadXML, and 2 to 5 select the detail type. Any other
        ' value leaves Detail1 as Nothing, and the booking then gets no first detail.
        If Auftrag.Bereich1 = 2 Then
            Detail1 = New BEDetail(CType(BEDetails.Instance(DModell), DatenMaster))
        ElseIf Auftrag.Bereich1 = 3 Then
            Detail1 = New PSRahmenDetail(CType(PSRahmenDetails.Instance(DModell), DatenMaster))
        ElseIf Auftrag.Bereich1 = 4 Then
            Detail1 = New MdDetail(CType(MDDetails.Instance(DModell), DatenMaster))
        ElseIf Auftrag.Bereich1 = 5 Then
            Detail1 = New WdDetail(CType(WDDetails.Instance(DModell), DatenMaster))
        End If

        ' With a seed first product and Ziel1KöM2 set, ZielMenge1 goes into KoeM2 instead of
        ' Menge.
        If Auftrag.Bereich1 = 2 AndAlso value.Ziel1KöM2 Then
            CType(Detail1, BEDetail).KoeM2 = value.ZielMenge1
        ElseIf Detail1 IsNot Nothing Then
            Detail1.Menge = value.ZielMenge1
        End If
        If Detail1 IsNot Nothing Then S1.Details.Add(Detail1)
        Dim Detail2 As BuchungsDetailElementMaster
        ' A second detail exists only for a Bereich2 above 0 and uses the same code-to-type
        ' mapping. It receives ZielMenge2 as Menge unless its code is 2.
        If Auftrag.Bereich2 > 0 Then
            Detail2 = Nothing
            If Auftrag.Bereich2 = 2 Then
                Detail2 = New BEDetail(CType(BEDetails.Instance(DModell), DatenMaster))
            ElseIf Auftrag.Bereich2 = 3 Then
                Detail2 = New PSRahmenDetail(CType(PSRahmenDetails.Instance(DModell), DatenMaster))
            ElseIf Auftrag.Bereich2 = 4 Then
                Detail2 = New MdDetail(CType(MDDetails.Instance(DModell), DatenMaster))
            ElseIf Auftrag.Bereich2 = 5 Then
                Detail2 = New WdDetail(CType(WDDetails.Instance(DModell), DatenMaster))
            End If


            If Auftrag.Bereich2 = 2 Then
            Else
                Detail2.Menge = value.ZielMenge2
            End If
            S1.Details.Add(Detail2)
        End If

        ' SchlagVerlinkung pairs the field ID from the task file (key) with a GUID string (value),
        ' which is compared with each tracking field's GeoDaten Id. The first hit gets an
        ' assignment dated today and both loops stop. A value that is not a GUID makes Guid.Parse
        ' throw, and this method has no handler.
        For Each MSchlag In Auftrag.SchlagListe
            Dim Found As Boolean = False
            For Each FB As KeyValuePair(Of String, String) In value.SchlagVerlinkung
                If MSchlag.FarmblickID = FB.Key Then
                    For Each mse In DModell.Grunddaten.Schlaege.TrackingSchlaege
                        If mse.GeoDaten?.Id = System.Guid.Parse(FB.Value) Then
                            Found = True
                            Dim NewZO As New BuchungsZuordnung(DModell.Buchungen.BuchungsZuordnungen) With {.Schlag = mse, .Sammelbuchung = S1}
                            NewZO.CreateNewId()
                            NewZO.Sammelbuchung = S1
                            NewZO.Datum = Now.Date
                            S1.Zuordnungen.Add(NewZO)
                            MSchlag.Zugeordnet = True
                            MSchlag.Schlag = mse
                            Exit For
                        End If
                    Next

                End If
                If Found = True Then Exit For
            Next
            ' The fallback compares the first polygon point, rounded to 6 decimals, with the first
            ' imported point, so a field without imported points stays unassigned. This loop does
            ' not stop at a match, so every field sharing that point gets an assignment.
            If Found = False AndAlso MSchlag.Punkte.Count > 0 Then
                'Prüfung ob es den Schlag bereits gibt, aber noch nicht verlinkt ist.

                For Each trSchlag In DModell.Grunddaten.Schlaege.TrackingSchlaege
                    If trSchlag.GeoDaten IsNot Nothing Then
                        Dim P As New Windows.Point(Math.Round(trSchlag.GeoDaten.Polygon(0).X, 6), Math.Round(trSchlag.GeoDaten.Polygon(0).Y, 6))
                        If P = MSchlag.Punkte(0) Then
                            Dim NewZO As New BuchungsZuordnung(DModell.Buchungen.BuchungsZuordnungen) With {.Schlag = trSchlag, .Sammelbuchung = S1}
                            NewZO.CreateNewId()
                            NewZO.Datum = Now.Date
                            NewZO.Sammelbuchung = S1
                            S1.Zuordnungen.Add(NewZO)
                            MSchlag.Schlag = trSchlag
                            MSchlag.Zugeordnet = True

                        End If

                    End If
                Next
            End If
        Next

        ' S1 has status Auftrag, which none of the status branches in OnBuchungEdit change.
        ' Because Auftrag is set, the view model treats S1 as a new booking.
        Dim Ergebnis As Boolean = OnBuchungEdit(S1, value.Bereich1)

        ' Names chosen in the dialog are written into the XmlAttribute objects that ReadXML
        ' collected. Those attributes belong to value.XML, so the saved file carries the new
        ' names. Imported fields without a matched tracking field keep their names.
        If Ergebnis = True Then
            For Each MSchlag In Auftrag.SchlagListe
                If MSchlag.Schlag IsNot Nothing Then MSchlag.NameAttribute.Value = MSchlag.Schlag.Name
            Next
            If Auftrag.Worker IsNot Nothing Then Auftrag.Worker.NameAttribute.Value = xBuchung.Daten.Mitarbeiter.Name
            If Auftrag.Kultur IsNot Nothing Then Auftrag.Kultur.NameAttribute.Value = xBuchung.AktuelleKultur.KulturGruppe.Name
            ' For seed bookings, each detail writes its product name into the slot its code
            ' occupies: seed into Sorte and the code-2 slot, mineral fertiliser into the code-4
            ' slot, and plant protection the fixed name "Brühe" into the code-3 slot. Fertiliser
            ' bookings put the first detail's Mittel name into Produkt1.
            If S1.Bereich = BuchungsBereich.Bestellung Then
                For Each dt In xBuchung.Daten.Details
                    If TypeOf dt Is BEDetail Then
                        If Auftrag.Sorte IsNot Nothing Then Auftrag.Sorte.NameAttribute.Value = dt.Mittel.Name
                        If Auftrag.Bereich1 = 2 Then
                            Auftrag.Produkt1.NameAttribute.Value = dt.Mittel.Name
                        ElseIf Auftrag.Bereich2 = 2 Then
                            Auftrag.Produkt2.NameAttribute.Value = dt.Mittel.Name
                        End If
                    ElseIf TypeOf dt Is MdDetail Then
                        If Auftrag.Bereich1 = 4 Then
                            Auftrag.Produkt1.NameAttribute.Value = dt.Mittel.Name
                        ElseIf Auftrag.Bereich2 = 4 Then
                            Auftrag.Produkt2.NameAttribute.Value = dt.Mittel.Name
                        End If

                    ElseIf TypeOf dt Is PSRahmenDetail Then
                        If Auftrag.Bereich1 = 3 Then
                            Auftrag.Produkt1.NameAttribute.Value = "Brühe"
                        ElseIf Auftrag.Bereich2 = 3 Then
                            Auftrag.Produkt2.NameAttribute.Value = "Brühe"
                        End If
                    End If
                Next


            ElseIf S1.Bereich = BuchungsBereich.Pflanzenschutz Then
                If Auftrag.Bereich1 = 3 Then
                    Auftrag.Produkt1.NameAttribute.Value = "Brühe"
                ElseIf Auftrag.Bereich2 = 3 Then
                    Auftrag.Produkt2.NameAttribute.Value = "Brühe"
                End If
            ElseIf S1.Bereich = BuchungsBereich.Mineraldüngung Or S1.Bereich = BuchungsBereich.Wirtschaftsdünger Then
                Auftrag.Produkt1.NameAttribute.Value = xBuchung.Daten.Details(0).Mittel.Name
            End If

            ' Saves the document as TASKDATA.XML in the Auftrag\TASKDATA folder under the temp
            ' path; that folder must already exist. The whole folder is then zipped beside it.
            ' ZipName uses the UTC sortable "s" format, with its colons replaced by hyphens
            ' because Windows file names cannot contain colons.
            value.XML.Save(Path.Combine(Path.GetTempPath(), "Auftrag", "TASKDATA", "TASKDATA.XML"))
            ZipName = $"{Now.ToUniversalTime.ToString("s")}_TASKDATA.ZIP"
            ZipName = ZipName.Replace(":", "-")
            ZipFile.CreateFromDirectory(Path.Combine(Path.GetTempPath(), "Auftrag", "TASKDATA"), Path.Combine(Path.GetTempPath(), "Auftrag", ZipName))
            ' An order for a data router is sent once its archive is written; for a USB stick the
            ' saved task files are copied to the chosen folder.
            If xBuchung.Daten.Status = Datenmodel.Buchen.BuchungsStatus.Auftrag AndAlso xBuchung.AktuellesDevice.GeraeteTyp = GeraeteTypen.AgriRouter Then
                RaiseEvent SendToAgriRouter(xBuchung.AktuellesDevice.Id.ToString, Path.Combine(Path.GetTempPath(), "Auftrag", ZipName))
            ElseIf xBuchung.Daten.Status = Datenmodel.Buchen.BuchungsStatus.Auftrag AndAlso xBuchung.AktuellesDevice.GeraeteTyp = GeraeteTypen.USBstick Then
                Dim diaFol As New FolderBrowserDialog
                If diaFol.ShowDialog = DialogResult.OK Then
                    ' For a USB stick, the files of the TASKDATA folder (not the zip) are copied
                    ' into the chosen folder, overwriting files of the same name. Cancelling the
                    ' folder dialog copies nothing.
                    Dim files = Directory.GetFiles(System.IO.Path.Combine(Path.GetTempPath(), "Auftrag", "TASKDATA"))
                    For Each d As String In files
                        File.Copy(d, Path.Combine(diaFol.SelectedPath, New FileInfo(d).Name), True)
                    Next
                End If
            End If
        End If

        ' Resetting Auftrag stops later OnBuchungEdit calls from passing this container to
        ' VMBuchen or marking their booking as new.
        Auftrag = Nothing
        Return Ergebnis

    End Function
    ''' <summary>
    ''' File name of the latest task archive, set and then used within OnBuchungEditTaskData.
    ''' </summary>
    Private ZipName As String
    ''' <summary>
    ''' Walks the XML depth first in document order, filling Auftrag and keeping the attribute
    ''' objects whose values are rewritten later. An element whose name matches the pattern, such as
    ''' "P12_Abc", is skipped together with its whole subtree. The pattern is not anchored, so any
    ''' name containing "P", optional digits and "_" matches, while "PFD" does not. Nodes that are
    ''' not elements are ignored.
    ''' </summary>
    Private Sub ReadXML(Node As Xml.XmlNode)
        Dim Reg As New Regex("P[0-9]*_[A-Z,a-z]*")
        Dim match As Match = Reg.Match(Node.Name)
        If Not match.Success Then
            If Node.NodeType = Xml.XmlNodeType.Element Then
                Select Case Node.Name
                    ' Attribute A is kept as the ID matched against the SchlagVerlinkung keys; C
                    ' is kept both as the name and as the attribute object used for renaming.
                    Case "PFD"
                        Dim nSchlag As New XmlAuftrag.AuftragSchlag
                        Schlag = nSchlag
                        Schlag.Element = Node
                        Auftrag.SchlagListe.Add(Schlag)
                        For Each attr As Xml.XmlAttribute In Node.Attributes
                            Select Case attr.Name
                                Case "A"
                                    Schlag.FarmblickID = attr.Value
                                Case "C"
                                    Schlag.Name = attr.Value
                                    Schlag.NameAttribute = attr
                            End Select
                        Next
                    Case "PNT"
                        Dim xP As Integer
                        Dim X As String = ""
                        Dim Y As String = ""
                        For Each attr As Xml.XmlAttribute In Node.Attributes
                            Select Case attr.Name
                                Case "A" : xP = CInt(attr.Value)
                                Case "D" : X = attr.Value
                                Case "C" : Y = attr.Value
                            End Select
                        Next
                        ' Only points with A = 2 are kept, with X taken from D and Y from C. The
                        ' XML decimals use a point and are parsed with the invariant culture.
                        If xP = 2 Then
                            Schlag.Punkte.Add(New System.Windows.Point(Double.Parse(X, Globalization.CultureInfo.InvariantCulture), Double.Parse(Y, Globalization.CultureInfo.InvariantCulture)))
                        End If
                    ' WKR, CTP and CVT each store the node and its B attribute for renaming. A
                    ' later node of the same kind replaces the earlier one.
                    Case "WKR"
                        Auftrag.Worker = New XmlAuftrag.NodeAttribut(Node)
                        For Each attr As Xml.XmlAttribute In Node.Attributes
                            Select Case attr.Name
                                Case "B" : Auftrag.Worker.NameAttribute = attr
                            End Select
                        Next
                    Case "CTP"
                        Auftrag.Kultur = New XmlAuftrag.NodeAttribut(Node)
                        For Each attr As Xml.XmlAttribute In Node.Attributes
                            Select Case attr.Name
                                Case "B" : Auftrag.Kultur.NameAttribute = attr
                            End Select
                        Next
                    Case "CVT"
                        Auftrag.Sorte = New XmlAuftrag.NodeAttribut(Node)
                        For Each attr As Xml.XmlAttribute In Node.Attributes
                            Select Case attr.Name
                                Case "B" : Auftrag.Sorte.NameAttribute = attr
                            End Select
                        Next
                    Case "PDT"
                        ' The first PDT becomes Produkt1 and every later one overwrites Produkt2,
                        ' so with three products the third ends up in Produkt2.
                        If Auftrag.Produkt1 Is Nothing Then

                            Auftrag.Produkt1 = New XmlAuftrag.NodeAttribut(Node)
                            For Each attr As Xml.XmlAttribute In Node.Attributes
                                Select Case attr.Name
                                    Case "B" : Auftrag.Produkt1.NameAttribute = attr
                                End Select
                            Next
                        Else
                            Auftrag.Produkt2 = New XmlAuftrag.NodeAttribut(Node)
                            For Each attr As Xml.XmlAttribute In Node.Attributes
                                Select Case attr.Name
                                    Case "B" : Auftrag.Produkt2.NameAttribute = attr
                                End Select
                            Next

                        End If
                    ' B selects the area from "Cropprotection", "Fertilizer" or "Seeds"; any other
                    ' value leaves xBereich at 0. An A value ending in "1" sets Bereich1, any
                    ' other sets Bereich2. If GülleEH is already set, a mineral fertiliser area
                    ' becomes Wirtschaftsdünger.
                    Case "PGP"
                        Dim B1 As String = Nothing
                        Dim B2 As String = Nothing
                        For Each attr As Xml.XmlAttribute In Node.Attributes
                            If attr.Name = "A" Then B1 = attr.Value
                            If attr.Name = "B" Then B2 = attr.Value
                        Next
                        Dim xBereich As Integer
                        If B2 = "Cropprotection" Then
                            xBereich = BuchungsBereich.Pflanzenschutz
                        ElseIf B2 = "Fertilizer" Then
                            xBereich = BuchungsBereich.Mineraldüngung
                        ElseIf B2 = "Seeds" Then
                            xBereich = BuchungsBereich.Bestellung
                        End If

                        If B1.EndsWith("1") Then
                            Auftrag.Bereich1 = xBereich
                            If Auftrag.GülleEH AndAlso Auftrag.Bereich1 = BuchungsBereich.Mineraldüngung Then Auftrag.Bereich1 = BuchungsBereich.Wirtschaftsdünger


                        Else
                            Auftrag.Bereich2 = xBereich
                            If Auftrag.GülleEH AndAlso Auftrag.Bereich2 = BuchungsBereich.Mineraldüngung Then Auftrag.Bereich2 = BuchungsBereich.Wirtschaftsdünger

                        End If
                    Case "VPN"
                        Dim E As String = ""
                        For Each attr As Xml.XmlAttribute In Node.Attributes
                            If attr.Name = "E" Then E = attr.Value
                        Next
                        ' A unit containing "m³" marks the product as GülleEH, which turns a
                        ' mineral fertiliser area into Wirtschaftsdünger. This node converts only Bereich1,
                        ' while PGP nodes read later convert either area themselves.
                        If E.Contains("m³") Then Auftrag.GülleEH = True
                        If Auftrag.GülleEH Then
                            If Auftrag.Bereich1 = BuchungsBereich.Mineraldüngung Then Auftrag.Bereich1 = BuchungsBereich.Wirtschaftsdünger

                        End If
                End Select

                ' Children are read only for elements that passed the name check. Points nested in
                ' a PFD are therefore read right after that PFD has replaced Schlag.
                If Node.HasChildNodes Then
                    For Each N As Xml.XmlNode In Node.ChildNodes
                        ReadXML(N)
                    Next
                End If
            End If
        End If
    End Sub

End Class
