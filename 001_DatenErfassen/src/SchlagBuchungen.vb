' Backs the field booking window: it keeps the current farm, harvest year, field and planting set
' in step with the shared model DModell, filters and sorts the field list, and drives two maps, an
' overview map for hovering, clicking and multi-selection and a detail map for the current field
' and booking tracks. Setting AktuellerBetrieb rebuilds the year list, picks a year and refilters;
' setting AktuellesJahr refilters and empties the selection; setting AktuellerSchlag first saves
' pending comment edits of the old field and then loads header, bookings, sets and documents of
' the new one. Selected fields are mirrored into a ranked list whose order feeds bookings, exports
' and the numbers drawn on the map. Fertiliser-need runs, booking dialogs, exports and FTP file
' lookups start from context-menu handlers, and results arriving on other threads are moved back
' onto the UI dispatcher.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports Datenmodel
Imports Datenmodel.GrundDaten

''' <summary>
''' ViewModell für Schlagbuchung, wird bis auf weiteres sowohl für das Ansichtfenster als auch dessen Datenkontext/Action benötigt.
''' </summary>
Public Class SchlagBuchungen
	Inherits ViewModelMaster
	Implements ISchlagFilter

	''' <summary>
	''' Field initializers such as SchlagView, SchlagFilter and SchlagKopf have already run when
	''' this body starts, so the assignment to AktuellerBetrieb below can rebuild the year list and
	''' filter at once. The licence checks that follow only ever switch Aktiv off, never back on.
	''' </summary>
	Public Sub New()
		MyBase.New

		If DModell.LogErweitert Then DModell.OnPrint("DatenErfassen -> SchlagBuchungen -> New", Nothing)

		' Holding the field list here lets DModellSchlagliste_MapObjectChanged refilter whenever a
		' field's map data changes.
		DModellSchlagliste = DModell.Grunddaten.Schlaege
		Dim d As New BetriebeFilter
		' The farm picker lists only visible, non-partner farms whose id is not Guid.Empty; see
		' BetriebeFilter.
		BetriebsView.Filter = AddressOf d.Filter

		' Assigning the model's own farm back through the property runs the whole setter: year
		' list, year choice, filter lists, filtering, sorting and the export menu.
		AktuellerBetrieb = DModell.AktuellerBetrieb

		If DModell.LogErweitert Then DModell.OnPrint("DatenErfassen -> SchlagBuchungen -> Sperre prüfen", Nothing)
		' A locked configuration always deactivates the window; school, demo or cancelled
		' configurations deactivate it only once Ablaufdatum lies before the current time.
		If DModell.ProgrammConfig.Gesperrt Then
			Aktiv = False
		ElseIf DModell.ProgrammConfig.Schulversion Or DModell.ProgrammConfig.Demoversion Or DModell.ProgrammConfig.Gekündigt Then
			If DModell.ProgrammConfig.Ablaufdatum < Now Then Aktiv = False
		End If

		If DModell.LogErweitert Then DModell.OnPrint("DatenErfassen -> SchlagBuchungen -> Status prüfen", Nothing)
		'Demo-Konfiguration prüfen
		If DModell.ProgrammStatus = 4 Or DModell.ProgrammStatus = 0 Then 'Schule oder Demo

			'Demo-Schläge festlegen
			Dim DemoCount = (From S In DModell.Grunddaten.Schlaege.SchlagListe.Values Where S.Betrieb Is AktuellerBetrieb AndAlso S.Erntejahr = DModell.AktuellesJahr AndAlso S.DemoSchlag).Count
			' Demo fields are chosen only when the current farm and year have none yet, so opening
			' the window again keeps the earlier choice.
			If DemoCount = 0 Then DemoSchlaegeFestlegen()

			' Status 4 also deactivates the window, while status 0 stays active and only gets the
			' demo filter.
			If DModell.ProgrammStatus = 4 Then
				Aktiv = False
			End If

			'Demo-Filter setzen
			SchlagFilter.TrialAfterDemo = True
			' The filter has just been switched to the demo fields, so the view is refiltered here
			' rather than on the next change.
			FiltereSchläge()
		End If

		' The export menu depends on the configuration and on the current farm, so it is built
		' last.
		ExportListeErstellen()
	End Sub

#Region "Events"

	''' <summary>
	''' wird ausgelöst, wenn der Benutzer einen Betrieb gewechselt hat.
	''' </summary>
	''' <param name="value">Aktuell gewählter Betrieb.</param>
	Public Event BetriebsWechsel(value As Betriebe.Betrieb)

	''' <summary>
	''' wird ausgelöst, wenn Wirtschaftsdüngerdaten bearbeitet werden sollen.
	''' </summary>
	''' <param name="DML">Nicht kategorisierte Wirtschaftsdünger.</param>
	Public Event DuengerdatenUnvollstaendig(DML As List(Of Betriebsmittel.WirtschaftsDuenger))

	''' <summary>
	''' Im Buchungsdialog könne Details zu den Investitionen bzwl. Reperaturen hinterlgt werden. 
	''' Konkret die Zeit in Studen und die Urdache für die Repartur als Suchwort. 
	''' Mit den Buttons "Über 15 Min" bzw "Unter 15 Min." werden bereits vorhandene Details übernommen oder erstellt werden.
	''' </summary>
	Public Event ExakteKosten()


	''' <summary>
	''' wird ausgelöst, um Schlagkarte zu drucken.
	''' </summary>
	Public Event SchlagKarteDrucken()

	''' <summary>
	''' wird ausgelöst, um die aktuelle Schlagliste in Excel zu übertragen.
	''' </summary>
	Public Event SchlagListeToExcel(SL As List(Of Schlaege.Schlag))
	''' <summary>
	''' wird ausgelöst, um N-min Werte erfasst werden sollen.
	''' </summary>
	''' <param name="Schlag">Zu erfassender Schlag</param>
	Public Event NminErfassen(Schlag As Schlaege.Schlag)

	''' <summary>
	''' Event zum drucken einer Sammelbuchung
	''' </summary>
	''' <param name="Buchung">Zu druckender Auftrag</param>
	Public Event AuftragPDF(Buchung As Datenmodel.Buchen.Sammelbuchung)

	''' <summary>
	''' Event zum exportieren einer BiogasPower Probe
	''' </summary>
	Public Event ExportBGPower()

	''' <summary>
	''' Event zum verweis auf den Datenverwaltungsdialogs
	''' </summary>
	''' <param name="Bereich"></param>
	Public Event DatenVerwalten(Bereich As Datenmodel.Buchen.BuchungsBereich)

	''' <summary>
	''' Wird ausgelöst sobald Gebuchte ISOxml-Daten ausgewertet werden sollen.
	''' </summary>
	''' <param name="Datei">Name der zu verarbeitenden Datei</param>
	Public Event IsoXMLGebucht(Datei As String)

	''' <summary>
	''' Wird ausgelöst sobald ISOxml-Daten ausgewertet werden sollen.
	''' </summary>
	''' <param name="Datei">Name der zu verarbeitenden Datei</param>
	Public Event ISOxmlVerarbeiten(Datei As String)

#End Region

	''' <summary>
	''' WithEvents references whose handlers further down react to farm switches, client loads,
	''' element updates and map-data changes of the shared model.
	''' </summary>
	Private WithEvents _DModell As Daten = DModell
	Private WithEvents _Betiebe As Betriebe = DModell.Grunddaten.Betriebe
	''' <summary>
	''' Assigned in the constructor; its MapObjectChanged event refilters the field list.
	''' </summary>
	Private WithEvents DModellSchlagliste As Schlaege
	Private WithEvents DModellBetriebe As Betriebe

	''' <summary>
	''' A change in a farm's map data rebuilds the export menu, which depends on the current farm.
	''' </summary>
	Private Sub _Betiebe_MapObjectChanged(ID As Guid) Handles _Betiebe.MapObjectChanged
		ExportListeErstellen()
	End Sub


#Region "Eigentschaften"

#Region "Betrieb und Jahr"

	''' <summary>
	''' Only the binding is refreshed; the farm value itself lives in DModell and is read by the
	''' getter.
	''' </summary>
	Private Sub _DModell_BetriebWechsel(value As Betriebe.Betrieb) Handles _DModell.BetriebWechsel
		OnPropertyChanged("AktuellerBetrieb")
	End Sub

	''' <summary>
	''' Called from outside after a client change so the bindings reread the farm view, the year
	''' list and the field view.
	''' </summary>
	Public Sub OnMandantChanged()
		OnPropertyChanged("BetriebsView")
		OnPropertyChanged("JahresListe")
		OnPropertyChanged("SchlagView")
	End Sub

	''' <summary>
	''' Auflisten, ob eine Demo-Schläge gewählt _werden sollen
	''' </summary>
	Private Sub DemoSchlaegeFestlegen()

		' Candidates are the visible fields of the current farm and year. Each pass draws a random
		' index with Rnd, skips draws outside the list and fields already marked, and marks a
		' field unless its culture category key is "X"; after 50 passes that exclusion no longer
		' applies. Each marked field is saved at once. Setting tries to 101 ends the loop after
		' the fifth mark, so at most five fields are marked in at most 100 passes, and an empty
		' list marks nothing.
		Dim _DemoSchlgListe As List(Of Schlaege.Schlag) = (From S In DModell.Grunddaten.Schlaege.SchlagListe.Values Where S.Anzeigen AndAlso S.Betrieb Is DModell.AktuellerBetrieb AndAlso S.Erntejahr = DModell.AktuellesJahr).ToList
		Dim AnzenZumMarkierend = _DemoSchlgListe.Count
		' Seeds Rnd from the system timer so that each run can pick different fields.
		Randomize()
		Dim counted, tries As Integer
		Do
			tries += 1
			Dim _index = CInt(AnzenZumMarkierend * Rnd()) + 1
			If _index < AnzenZumMarkierend Then
				If Not _DemoSchlgListe(_index).DemoSchlag Then
					If _DemoSchlgListe(_index).Hauptkultur.Kulturgruppe.KulturKategorie.Key <> "X" OrElse tries > 50 Then
						_DemoSchlgListe(_index).DemoSchlag = True
						counted += 1
						_DemoSchlgListe(_index).Speichern(True, True, Nothing)
						If counted = 5 Then tries = 101
					End If
				End If
			End If

		Loop Until tries > 100
	End Sub

	''' <summary>
	''' Wird vom Userinterface getrieben, bezieht sich auf den Aktuellen Betrieb
	''' </summary>
	Public Property AktuellerBetrieb As Betriebe.Betrieb Implements ISchlagFilter.AktuellerBetrieb
		Get
			' Read straight from DModell, so a farm switch made elsewhere shows up here once
			' _DModell_BetriebWechsel raises the change notice.
			Return DModell.AktuellerBetrieb
		End Get
		Set(value As Betriebe.Betrieb)
			' Forgetting the remembered ids stops _DModell_ElementUpdated from reselecting a field
			' or set of the previous farm.
			LetzteSchlagId = Nothing
			LetzteSatzID = Nothing

			' DModell must hold the new farm before the queries below, because they all compare
			' against DModell.AktuellerBetrieb.
			DModell.AktuellerBetrieb = value


			' Clearing the field goes through its setter, which first writes and saves pending
			' comment edits of the field being left.
			AktuellerSchlag = Nothing

			' With no farm the year list, filter lists and export menu keep their previous
			' contents.
			If value Is Nothing Then Exit Property

			' A farm without any field gets the new-farm introduction dialog before its list is
			' built, unless its type has id 10.
			Dim SC = (From S In _DModell.Grunddaten.Schlaege.SchlagListe.Values Where S.Betrieb Is _DModell.AktuellerBetrieb).Count
			If SC = 0 AndAlso (value.BetriebsTyp Is Nothing OrElse value.BetriebsTyp.Id <> 10) Then
				Dim BT As New ImExport.Invekos.vmNeuerBetrieb
				BT.ShowEinstieg()
			End If

			SchlagFilter.Betrieb = value
			'Jahresliste anpassen
			JahresListe.Clear()
			' One entry per harvest year found among this farm's fields, added in ascending order.
			For Each Gruppe In (From Schlag In DModell.Grunddaten.Schlaege.SchlagListe.Values Where Schlag.Betrieb Is DModell.AktuellerBetrieb Group Schlag By Schlag.Erntejahr Into Jahr = Group).OrderBy(Function(d) d.Erntejahr)
				JahresListe.Add(Gruppe.Erntejahr)
			Next
			If JahresListe.Count Then
				' A year of 0 means none has been chosen yet, so the start option decides: 0 takes
				' the current calendar year only if it has fields, 1 takes the newest year, 2 and
				' 3 take the stored StartJahr.
				If DModell.AktuellesJahr = 0 Then
					'StartJahr ist 0, Option ist "Heute" oder "Letzes" oder "Erfasstes"
					Select Case DModell.AktuelleSettings.OptionStartJahr.Id
						Case 0  'Heute
							If JahresListe.Contains(Now.Year) Then AktuellesJahr = Now.Year
						Case 1 'Letztes
							AktuellesJahr = JahresListe.Max
						Case 2, 3 'Jahr oder Erfasste Jahr
							AktuellesJahr = DModell.AktuelleSettings.StartJahr
					End Select
				End If

				' Any year without fields of this farm, including a 0 left by option 0, falls back
				' to the newest year; for a list holding years A and B with A < B and the current
				' calendar year absent, option 0 ends at B.
				If Not JahresListe.Contains(AktuellesJahr) Then AktuellesJahr = JahresListe.Max
				'Setzt Jahr in Filter
				SchlagFilter.Jahr = AktuellesJahr
			End If
			' Culture, culture-group and sowing-year choices are rebuilt for the new farm and year
			' before the view is filtered and sorted.
			SchlagFilterAnbauAnpassen()
			FiltereSchläge()
			SortiereSchläge()
			OnPropertyChanged("AktuellesJahr")
			OnPropertyChanged("AktuellerBetrieb")

			'Betrieb zur Buchung übertragen	
			If DModell.ProgrammConfig.Mutibetrieb Then
				' With several farms enabled the move-to-farm picker leaves out the new current
				' farm; reassigning Filter makes the view reevaluate its items.
				VerschubBetriebFilter.RefBetrieb = value
				VerschiebeBetriebeView.Filter = AddressOf VerschubBetriebFilter.Filter
			End If

			' The optional sample-order entry depends on the current farm, so the export menu is
			' rebuilt.
			ExportListeErstellen()

		End Set
	End Property

	''' <summary>
	''' Wird vom Userinterface getrieben, bezieht sich auf das Aktuelle Jahr
	''' </summary>
	Public Property AktuellesJahr As Integer Implements ISchlagFilter.AktuellesJahr
		Get
			Return DModell.AktuellesJahr
		End Get
		Set(value As Integer)
			' Clearing the remembered ids keeps _DModell_ElementUpdated from pulling back a field
			' or set of the previous year.
			LetzteSchlagId = Nothing
			LetzteSatzID = Nothing
			' DModell takes the year first because SchlagFilterAnbauAnpassen reads it back through
			' this property's getter.
			DModell.AktuellesJahr = value
			Buchen.Jahr = value
			SchlagFilter.Jahr = value
			SchlagFilterAnbauAnpassen()
			FiltereSchläge()
			' Both collections are cleared explicitly: _GewaehlteSchlaege_CollectionChanged
			' handles only Add and Remove, not the reset raised by Clear, so the ranked list would
			' otherwise keep its entries.
			GewaehlteSchlaege.Clear()
			GereihteSchläge.Clear()

			AktuellerSchlag = Nothing

			' With start option 2 the chosen year is stored as StartJahr and saved; the
			' AktuellerBetrieb setter reuses it whenever a farm is picked while no year is set.
			If DModell.AktuelleSettings.OptionStartJahr.Id = 2 Then
				DModell.AktuelleSettings.StartJahr = value
				DModell.AktuelleSettings.Speichern(True, True, Nothing)
			End If
			OnPropertyChanged("AktuellesJahr")
		End Set
	End Property

	''' <summary>
	''' Aktuelle Buchung, wird durch das Userinterface getrieben. (Eig. Aktuelle Sammleingabe) Vom Belgungsdiagramm in Reinform, Detailangaben / Werte / Text in der Listenansicht. 
	''' </summary>
	Public Property AktuelleBuchung As Datenmodel.Buchen.BuchungsZuordnung
		Get
			Return _AktuelleBuchung
		End Get
		Set(value As Datenmodel.Buchen.BuchungsZuordnung)
			' Switching bookings removes any track that OnShowSpur drew for the previous one on
			' the detail map.
			MapView.ClearRouten(True)
			_AktuelleBuchung = value
		End Set
	End Property
	Private _AktuelleBuchung As Datenmodel.Buchen.BuchungsZuordnung

	''' <summary>
	''' Opens the editor that fits the booking area: pasture and species-richness bookings get their
	''' own view models, Nmin bookings are not opened here, and every other area goes to Buchen with
	''' a clone, so the stored booking stays unchanged until that editor saves.
	''' </summary>
	Public Sub OnEdit()
		If AktuelleBuchung IsNot Nothing Then
			If AktuelleBuchung.Sammelbuchung.Bereich = Datenmodel.Buchen.BuchungsBereich.NminWert Then
			ElseIf AktuelleBuchung.Sammelbuchung.Bereich = Datenmodel.Buchen.BuchungsBereich.Weide Then
				Dim Vmw As New vmWeide(Me)
				Vmw.EditBeweidung(AktuelleBuchung.Sammelbuchung, Nothing)
			ElseIf AktuelleBuchung.Sammelbuchung.Bereich = Datenmodel.Buchen.BuchungsBereich.ArtenReichtum Then
				Dim AV As New VmArtenreich(Me)
				AV.EditArtenreichtum(AktuelleBuchung.Sammelbuchung, Nothing)
			Else
				' The booking year is taken from the field of the first assignment, so the
				' collective booking needs at least one assignment here.
				Buchen.Jahr = AktuelleBuchung.Sammelbuchung.Zuordnungen(0).Schlag.Erntejahr
				Buchen.OnBuchungEdit(AktuelleBuchung.Sammelbuchung.Clone(Nothing), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
			End If
		End If
	End Sub

	''' <summary>
	''' Only visible assignments are counted. With exactly one, after confirmation the whole
	''' collective booking is deleted; with more, the delete dialog bound to this view model lets
	''' the user choose what to remove.
	''' </summary>
	Public Sub OnDelete()
		If AktuelleBuchung IsNot Nothing Then
			Dim Anzahl = (From Z In AktuelleBuchung.Sammelbuchung.Zuordnungen Where Z.Anzeigen).Count
			If Anzahl = 1 Then
				If Prüfen.Rückfrage(Nothing) Then
					AktuelleBuchung.Sammelbuchung.GesammtbuchungLoeschen()
					' Nmin values are drawn on the detail map, so the current field is redrawn
					' once such a booking is gone.
					If AktuelleBuchung IsNot Nothing AndAlso AktuelleBuchung.Sammelbuchung.Bereich = Datenmodel.Buchen.BuchungsBereich.NminWert Then MapView.OnAktuellerSchlag(_AktuellerSchlag, True, Nothing)
				End If
			Else
				Dim Dlg As New fwpBuchungLöschen
				Dlg.Owner = DModell.MainWindow
				Dlg.DataContext = Me
				Dlg.ShowDialog()
			End If
		End If
	End Sub

	''' <summary>
	''' Only Nmin bookings carry a file here; the first detail is cast to NminDetail and its file is
	''' opened through ShowFile, which may first fetch it from the server.
	''' </summary>
	Public Sub OnNminDateiAnzeigen()
		If AktuelleBuchung IsNot Nothing Then
			If AktuelleBuchung.Sammelbuchung.Bereich = Datenmodel.Buchen.BuchungsBereich.NminWert Then
				Dim Detail = TryCast(AktuelleBuchung.Sammelbuchung.Details(0), Datenmodel.Buchen.NminDetail)
				If Detail IsNot Nothing AndAlso Detail.FileName IsNot Nothing Then ShowFile(Detail.FileName)
			End If
		End If
	End Sub

	''' <summary>
	''' Marks just the current assignment as deleted and saves it; the collective booking and its
	''' other assignments remain.
	''' </summary>
	Public Sub OnDeleteEinzel()
		AktuelleBuchung.geloescht = True
		AktuelleBuchung.Speichern(True, True, Nothing)
	End Sub

	''' <summary>
	''' Draws the tracking sequence of the current booking on the detail map: points are ordered by
	''' Zeitpunkt, turned into Punkt values and drawn in the device colour, which must hold a boxed
	''' Media.Color for the cast to succeed.
	''' </summary>
	Public Sub OnShowSpur()
		If AktuelleBuchung?.Sammelbuchung?.TrackingSequenz IsNot Nothing Then
			Dim Punkte As New List(Of Punkt)
			Dim Sortiert = AktuelleBuchung.Sammelbuchung.TrackingSequenz.PunktListe.OrderBy(Function(P) P.Zeitpunkt)
			Dim Farbe As Object = AktuelleBuchung.Sammelbuchung.TrackingSequenz.Device.Farbe
			For Each P In Sortiert
				Punkte.Add(New Punkt(P.Xpos(), P.YPos()))
			Next
			MapView.DrawRoute(Punkte, 0, CType(Farbe, Media.Color), False, Nothing, False)
		End If
	End Sub

	''' <summary>
	''' Deletes the whole collective booking of the current assignment without a confirmation
	''' prompt.
	''' </summary>
	Public Sub OnDeleteSammel()
		AktuelleBuchung.Sammelbuchung.GesammtbuchungLoeschen()
	End Sub

	''' <summary>
	''' Splits the current assignment off into a collective booking of its own after a yes/no
	''' prompt. The clone keeps the booking data but gets a new id, and each of its details gets one
	''' too, so nothing is shared with the old booking. The old booking is saved after the removal,
	''' then the new booking and the moved assignment; all queries are collected and run together in
	''' one DModell.Query call.
	''' </summary>
	Public Sub OnCheckOut()
		If AktuelleBuchung IsNot Nothing AndAlso MsgBox("Aktuelle Buchung aus Sammelbuchung herauslösen?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "ProFlura") = MsgBoxResult.Yes Then
			Dim QL As New List(Of Datenbank.Query)
			Dim Alt = AktuelleBuchung.Sammelbuchung
			Dim Neu As Datenmodel.Buchen.Sammelbuchung = Alt.Clone(Nothing)
			Neu.Zuordnungen.Clear()
			Neu.CreateNewId()
			Alt.Zuordnungen.Remove(AktuelleBuchung)
			QL.AddRange(Alt.Speichern(False, True, Nothing))
			' Pointing the assignment at the new booking comes after Alt was saved without it and
			' before the assignment itself is saved.
			AktuelleBuchung.Sammelbuchung = Neu
			For Each Detail In Neu.Details
				Detail.CreateNewId()
			Next
			Neu.Zuordnungen.Add(AktuelleBuchung)
			QL.AddRange(Neu.Speichern(False, True, Nothing))
			QL.AddRange(AktuelleBuchung.Speichern(False, True, Nothing))
			DModell.Query(QL, False, False)
		End If
	End Sub

	''' <summary>
	''' Aell Jahreszahlen in Select auflisten bei denen Schläge vorhanden sind. Wird in der UI an das Schlaguwahlmenü geblunden. Hat Sigleton charackter.
	''' </summary>
	Public Property JahresListe As New ObjectModel.ObservableCollection(Of Integer)

	''' <summary>
	''' CollectionsView für die Betriebeauswahl
	''' </summary>
	Public Property BetriebsView As New ListCollectionView(DModell.BetriebsCollection)

#Region "Betrieb verschieben"

	Public ReadOnly Property ZeigeSchlagMapUmschaltung As Boolean
		Get
			Return True
		End Get
	End Property

	''' <summary>
	''' Adds years that gained fields of the current farm since the list was built; existing entries
	''' are neither removed nor reordered, and new years are appended at the end.
	''' </summary>
	Public Sub OnJahreslistePruefen()
		For Each Gruppe In (From Schlag In DModell.Grunddaten.Schlaege.SchlagListe.Values Where Schlag.Betrieb Is DModell.AktuellerBetrieb Group Schlag By Schlag.Erntejahr Into Jahr = Group).OrderBy(Function(d) d.Erntejahr)
			If Not JahresListe.Contains(Gruppe.Erntejahr) Then JahresListe.Add(Gruppe.Erntejahr)
		Next
	End Sub

#End Region

#End Region

#Region "Liste der Schläge"

	''' <summary>
	''' Ermittelt zu verschenbener Schlag ohne den aktuellen Schlag.
	''' </summary>
	Private VerschubBetriebFilter As New BetiebeFiltern
	''' <summary>
	''' Filtered in the AktuellerBetrieb setter down to the farms a field may be moved to.
	''' </summary>
	Public Property VerschiebeBetriebeView As New ListCollectionView(DModell.Grunddaten.Betriebe.BetriebsListe.DataCollection)
	''' <summary>
	''' Hier werden die Datumsplanausgewerteten Buchungen verwaltet 
	''' </summary>
	Public Property BuchungsTypen As BuchungsTyp
		Get
			Return _BuchungsTypen
		End Get
		Set(value As BuchungsTyp)
			_BuchungsTypen = value
		End Set
	End Property
	Private _BuchungsTypen As BuchungsTyp
	''' <summary>
	''' CollectionsView für die Schlagauswahlliste im UserInterface.
	''' </summary>
	Public Property SchlagView As New ListCollectionView(DModell.Grunddaten.Schlaege.SchlagListe.DataCollection)


	''' <summary>
	''' Used as the filter of SatzView; hides planting sets flagged as deleted and any item that is
	''' not a Satz.
	''' </summary>
	Private mySatzFilter As New SatzFilter
	Private Class SatzFilter
		Public Function Filter(item As Object) As Boolean
			Dim v As Datenmodel.GrundDaten.Saetze.Satz = TryCast(item, Datenmodel.GrundDaten.Saetze.Satz)
			Return v IsNot Nothing AndAlso Not v.geloescht
		End Function
	End Class

	''' <summary>
	''' Farm picker filter: drops Nothing, hidden farms, partner farms and the farm whose id is
	''' Guid.Empty.
	''' </summary>
	Private Class BetriebeFilter
		Public Function Filter(item As Object) As Boolean
			Dim d As Betriebe.Betrieb = TryCast(item, Betriebe.Betrieb)
			If d Is Nothing OrElse Not d.Anzeigen OrElse d.IstPartner Then Return False
			Return Not (d.Id = Guid.Empty)
		End Function
	End Class

	''' <summary>
	''' Ermittelt zu verschenbener Schlag ohne den aktuellen Schlag.
	''' </summary>
	Private Class BetiebeFiltern
		''' <summary>
		''' Must be set before the filter is assigned; the target list then leaves out this farm,
		''' farms without a type or with type id 10, and partner farms.
		''' </summary>
		Public RefBetrieb As Betriebe.Betrieb
		Public Function Filter(item As Object) As Boolean
			Dim d As Betriebe.Betrieb = TryCast(item, Betriebe.Betrieb)
			Return d IsNot Nothing AndAlso d IsNot RefBetrieb AndAlso d.BetriebsTyp IsNot Nothing AndAlso d.BetriebsTyp.Id <> 10 AndAlso Not d.IstPartner
		End Function
	End Class

#Region "Kartenansicht"
	''' <summary>
	''' Overview map; created once in OnAddSchlagMAP, its hover, click and multi-selection events
	''' are handled below.
	''' </summary>
	Private WithEvents SchlagMAP As MapViewer.ucMapForm

	Public Sub OnMapClear()
		SchlagMAP.OnBasisClear()
	End Sub


	''' <summary>
	''' Only the first call creates the map, starting at zoom 14 with field selection on and all
	''' fields of the current year, so later calls with another panel leave it where it was placed.
	''' </summary>
	Public Sub OnAddSchlagMAP(Panel As Controls.Panel)
		If SchlagMAP Is Nothing Then
			SchlagMAP = New MapViewer.ucMapForm
			SchlagMAP.SetZoom(14)
			SchlagMAP.ZeigeSchlagWahl(True)
			Panel.Children.Clear()
			Panel.Children.Add(SchlagMAP)
			SchlagMAP.AddAlleSchläge(AktuellesJahr)
		End If
	End Sub


	''' <summary>
	''' Hovering always updates the context field shown beside the map, but changes the current
	''' field only when neither map multi-selection nor a fixed click selection is active.
	''' </summary>
	Private Sub SchlagMAP_EnterSchlag(Schlag As Schlaege.Schlag) Handles SchlagMAP.EnterSchlag
		ContexSchlag = Schlag
		ShowContexSchlag = ContexSchlag IsNot Nothing
		OnPropertyChanged("ContexSchlag")
		OnPropertyChanged("ShowContexSchlag")

		If SkizzenMehrfachwahl Then Exit Sub	'In diesem Fall darf nicht der aktuelle Schlag gesetzt werden
		If SchlagFixiert Then Exit Sub

		AktuellerSchlag = Schlag
	End Sub

	Public Property ShowContexSchlag As Boolean

	''' <summary>
	''' Schlag über den die Maus auf der Übersichtskarte schwebt
	''' </summary>
	Public Property ContexSchlag As Schlaege.Schlag

	Private SchlagFixiert As Boolean

	''' <summary>
	''' In multi-selection a click toggles membership in GewaehlteSchlaege, whose change handler
	''' keeps the ranked list in step. Otherwise a click fixes the field as current, so hovering no
	''' longer replaces it, and clicking that fixed field again releases it.
	''' </summary>
	Private Sub SchlagMAP_SchlagClick(Schlag As Schlaege.Schlag) Handles SchlagMAP.SchlagClick

		If SkizzenMehrfachwahl Then
			If GewaehlteSchlaege.Contains(Schlag) Then
				'Schlag freigeben
				SchlagMAP.AddRemoveSchlag(Schlag, False, False)
				GewaehlteSchlaege.Remove(Schlag)

			Else
				'Schlag zuweisen
				SchlagMAP.AddRemoveSchlag(Schlag, True, False)
				GewaehlteSchlaege.Add(Schlag)
			End If
		Else
			If SchlagFixiert AndAlso AktuellerSchlag Is Schlag Then
				SchlagMAP.AddRemoveSchlag(Schlag, False, True)
				SchlagFixiert = False
			Else
				SchlagFixiert = True
				SchlagMAP.AddRemoveSchlag(Schlag, True, True)
				AktuellerSchlag = Schlag
			End If
		End If

	End Sub

	Private SkizzenMehrfachwahl As Boolean
	''' <summary>
	''' Turning map multi-selection on or off also widens or narrows the culture list, because
	''' SchlagFilterAnbauAnpassen reads SkizzenMehrfachwahl; the display mode then follows the
	''' selection state.
	''' </summary>
	Private Sub SchlagMAP_MultiWahl(value As Boolean) Handles SchlagMAP.MultiWahl
		SkizzenMehrfachwahl = value
		ExtendedSchlagFilter.IstMapsAktiv(value)

		SchlagFilterAnbauAnpassen()
		If value Then
			AnzeigeModus = AnzeigeModi.MultiWahl
		ElseIf AktuellerSchlag Is Nothing Then
			AnzeigeModus = AnzeigeModi.KeinSchlag
		Else
			AnzeigeModus = AnzeigeModi.Schlagkarte
		End If
	End Sub

#End Region

	''' <summary>
	''' Detail map for the current field, its sets, routes and tracks; created by OnAddSchlagView.
	''' </summary>
	Private WithEvents MapView As MapViewer.ucMapForm


	''' <summary>
	''' Only the first call creates and places the map.
	''' </summary>
	Public Sub OnAddSchlagView(Panel As Controls.Panel)
		If MapView Is Nothing Then
			MapView = New MapViewer.ucMapForm
			Panel.Children.Clear()
			Panel.Children.Add(MapView)
		End If
	End Sub

	''' <summary>
	''' Switched off by the constructor for locked or expired configurations.
	''' </summary>
	Public Property Aktiv As Boolean = True

	Public Property AnzeigeModus As AnzeigeModi
		Get
			Return _AnzeigeModus
		End Get
		Set(value As AnzeigeModi)
			_AnzeigeModus = value
			' Leaving multi-selection clears routes and ranking numbers from the overview map, if
			' that map exists.
			If _AnzeigeModus <> AnzeigeModi.MultiWahl AndAlso SchlagMAP IsNot Nothing Then
				SchlagMAP.ClearRouten(True)
				SchlagMAP.NummernClear()
			End If
			OnPropertyChanged("AnzeigeModus")
		End Set
	End Property
	''' <summary>
	''' Starts in Extern until a field has been shown.
	''' </summary>
	Private _AnzeigeModus As AnzeigeModi = AnzeigeModi.Extern

	Private _AktuellerSchlag As Schlaege.Schlag

	Public Property AktuellerSchlag As Schlaege.Schlag
		Get
			Return _AktuellerSchlag
		End Get
		Set(value As Schlaege.Schlag)
			' Pending edits to comment, description and their print flags belong to the field
			' being left, so they are written to it and saved before the backing field changes;
			' reversing this order would put them on the new field or lose them.
			If _AktuellerSchlag IsNot Nothing Then
				If KommentarGeaendert Then
					_AktuellerSchlag.Kommentar = Jahreskommentar
					_AktuellerSchlag.KommentarDrucken = KommentarDrucken

					_AktuellerSchlag.Beschreibung = DauerKommentar
					_AktuellerSchlag.BeschreibungDrucken = BeschreibungDrucken

					KommentarGeaendert = False
					_AktuellerSchlag.Speichern(True, True, Nothing)
				End If
			End If

			' Once any field has been shown, clearing the field switches to the no-field mode;
			' before that the starting mode stays.
			If value IsNot Nothing Then ErstmalsSchlagAngezeigt = True


			_AktuellerSchlag = value
			' Only non-null values are remembered, so _DModell_ElementUpdated can rebind to the
			' same field after it was updated elsewhere.
			If value IsNot Nothing Then LetzteSchlagId = value.Id
			SatzlisteAnpassen()


			OnPropertyChanged("AktuellerSchlag")
			If value Is Nothing Then
				If ErstmalsSchlagAngezeigt Then AnzeigeModus = AnzeigeModi.KeinSchlag
			Else
				If AnzeigeModus <> AnzeigeModi.Schlagkarte Then AnzeigeModus = AnzeigeModi.Schlagkarte
			End If

			OnPropertyChanged("SatzView")

			' Clearing the set goes through its setter, which returns header and documents to
			' field level.
			AktuellerSatz = Nothing

			'Buchungshistory aktualisieren
			If value Is Nothing Then
				SchlagKopf.BuchungsView = Nothing
				SchlagKopf.BedarfsView = Nothing
			Else
				' The header gets fresh views over this field's booking assignments and
				' fertiliser-need results; new notes are marked as read on opening.
				SchlagKopf.BuchungsView = New ListCollectionView(_AktuellerSchlag.BuchungsZuordnungen.DataCollection)
				SchlagKopf.BedarfsView = New ListCollectionView(_AktuellerSchlag.Duegebedarfsrechnugen)
				If value.HatNeuBemerkungen Then value.BemerkungGelesenMarkieren()
			End If


			SchlagKopf.AktuellerSchlag = _AktuellerSchlag

			If _AktuellerSchlag IsNot Nothing Then
				Try
					' Backing fields are loaded directly so the property setters do not flag a
					' change; KommentarGeaendert is then reset for the newly loaded field.
					_Jahreskommentar = _AktuellerSchlag.Kommentar
					_DauerKommentar = _AktuellerSchlag.Beschreibung

					_KommentarDrucken = _AktuellerSchlag.KommentarDrucken
					_BeschreibungDrucken = _AktuellerSchlag.BeschreibungDrucken
					OnPropertyChanged("KommentarDrucken")
					OnPropertyChanged("BeschreibungDrucken")

					OnPropertyChanged("DauerKommentar")
					OnPropertyChanged("Jahreskommentar")
				Catch ex As Exception
				End Try
			End If
			KommentarGeaendert = False

			' The map column is shown, at width 4*, only in list mode for a field with geometry;
			' otherwise its width is 0.
			If AktuellerSchlag IsNot Nothing AndAlso AktuellerSchlag.GeoDaten IsNot Nothing AndAlso AktuellerModus = SchlagAnzeige.Liste Then
				'Karte anpassen
				SkizzenSpalte = New GridLength(4, GridUnitType.Star)
				MapView.OnAktuellerSchlag(_AktuellerSchlag, True, Nothing)
			Else
				SkizzenSpalte = New GridLength(0)
			End If
			OnPropertyChanged("SkizzenSpalte")

			' The next year is offered only when a year list exists, the current year is not the
			' newest one, and no visible field names this field as its Vorschlag; in the newest
			' year it stays false.
			AllowNextYear = False
			If JahresListe.Count > 0 Then
				If AktuellesJahr <> JahresListe.Max Then
					AllowNextYear = (From S As Schlaege.Schlag In DModell.Grunddaten.Schlaege.SchlagListe.Values
									 Where S.Vorschlag Is AktuellerSchlag AndAlso S.Anzeigen).Count = 0
				End If
			End If
			OnPropertyChanged("AllowNextYear")


			If _AktuellerSchlag IsNot Nothing Then
				' Compares the main culture with the culture found by the fixed key value 401.
				IstApfel = AktuellerSchlag.Hauptkultur Is DModell.Grunddaten.Kulturen.GetElement(Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.Kultur, 401, Nothing))
			End If
			OnPropertyChanged("IstApfel")

			' Documents follow the current field.
			Dokumente.Schlag = AktuellerSchlag

		End Set
	End Property
	''' <summary>
	'''  Gibt an ob Kommantar druckebar ist. Sammelfeldverknüpfung zu _AktuellerSchlag.
	''' </summary>
	Public Property KommentarDrucken() As Boolean
		Get
			Return _KommentarDrucken
		End Get
		Set(value As Boolean)
			' Only flags the change; the value reaches the field when the AktuellerSchlag setter
			' flushes it on the next field switch.
			_KommentarDrucken = value
			KommentarGeaendert = True
		End Set
	End Property
	''' <summary>
	'''  Gibt an ob Beschreibung druckebar ist. Sammelfeldverknüpfung zu _AktuellerSchlag.
	''' </summary>
	Public Property BeschreibungDrucken() As Boolean
		Get
			Return _BeschreibungDrucken
		End Get
		Set(value As Boolean)
			' Same as KommentarDrucken: written to the field only on the next field switch.
			_BeschreibungDrucken = value
			KommentarGeaendert = True
		End Set
	End Property
	''' <summary>
	''' Darf nichtmehr geändertwerden (Im Hilfstext steht Apfel)
	''' </summary>
	Public Property IstApfel As Boolean

	Public Property AllowNextYear As Boolean

	''' <summary>
	''' Breite der Spalte mit der geosChart (hat betrieb geoFirma zugewiesen UND aktuellem Schlag eine Geometrie (QUASI Schule ist schon raus))
	''' </summary>
	''' <returns></returns>
	Public Property SkizzenSpalte As GridLength

#Region "GUI State"

	''' <summary>
	''' Datei Düngung öffnen oder Schliesen
	''' </summary>
	''' <returns></returns>
	Public Property OpenDuengung As Boolean
		Get
			Return DModell.AktuelleSettings.DuengungOpen
		End Get
		Set(value As Boolean)
			' The panel state lives in the settings and is saved on every change, so it survives a
			' restart.
			DModell.AktuelleSettings.DuengungOpen = value
			DModell.AktuelleSettings.Speichern(True, True, Nothing)
		End Set
	End Property
	''' <summary>
	''' Datei Kommentar öffnen oder Schliesen
	''' </summary>
	''' <returns></returns>
	Public Property OpenKommentar As Boolean
		Get
			Return DModell.AktuelleSettings.KommentarOpen
		End Get
		Set(value As Boolean)
			' Saved immediately in the settings, like OpenDuengung.
			DModell.AktuelleSettings.KommentarOpen = value
			DModell.AktuelleSettings.Speichern(True, True, Nothing)

		End Set
	End Property

#End Region

	''' <summary>
	''' Aktuell im Header gewählter Satz (bewirft den Wechsel von Schlagkopf in den Satzkopf)
	''' </summary>
	Public Property AktuellerSatz As Datenmodel.GrundDaten.Saetze.Satz
		Get
			' The current set lives in the header, which switches between field and set display
			' when it changes.
			Return SchlagKopf.AktuellerSatz
		End Get
		Set(value As Datenmodel.GrundDaten.Saetze.Satz)
			SchlagKopf.AktuellerSatz = value
			If value IsNot Nothing Then LetzteSatzID = value.Id
			' The detail map highlights the set only when one is chosen.
			If SchlagKopf.AktuellerSatz IsNot Nothing Then MapView.OnAktuellerSatz(SchlagKopf.AktuellerSatz)
			OnPropertyChanged("AktuellerSatz")
			OnPropertyChanged("KeinSatzGewählt")
			Dokumente.Satz = value
		End Set
	End Property

	''' <summary>
	''' Flag welches gesetzt wird bevor der aktuelle Satz geändert werden darf (ViewerSatz hat dann einen änderas Event).
	''' </summary>
	Public Property KeinSatzGewählt As Boolean
		Get
			Return AktuellerSatz Is Nothing
		End Get
		Set(value As Boolean)
			' Binding true clears the set; false is ignored, since a set cannot be chosen through
			' this property.
			If value Then AktuellerSatz = Nothing
		End Set
	End Property

#End Region

#End Region

#Region "extendedFilter"

	Public Property ShowFilter As Boolean
		Get
			Return _ShowFilter
		End Get
		Set(value As Boolean)
			_ShowFilter = value
			' Opening the filter panel also switches the extended filter on; closing the panel
			' leaves the filter as it is.
			If value Then ExtendedSchlagFilter.FilterAktiv = True
		End Set
	End Property
	Private _ShowFilter As Boolean

	Public Property FilterAktiv As Boolean Implements ISchlagFilter.FilterAktiv
		Get
			Return ExtendedSchlagFilter.FilterAktiv
		End Get
		Set(value As Boolean)
			' Forwarded to ExtendedSchlagFilter; OnFilterAktivChanged is the interface hook that
			' refreshes this binding.
			ExtendedSchlagFilter.FilterAktiv = value
		End Set
	End Property

	Public Sub OnFilterAktivChanged() Implements ISchlagFilter.OnFilterAktivChanged
		OnPropertyChanged("FilterAktiv")
	End Sub

	''' <summary>
	''' Erweiteter Filter für die Schlagansicht
	''' </summary>
	Public Property ExtendedSchlagFilter As New SchlagFilterWerte(Me)

	''' <summary>
	''' Field filter used by SchlagView; its Betrieb, Jahr and free-text values are set from the
	''' properties of this class. ExtendedSchlagFilter is declared above this line, so it already
	''' exists when this initializer runs.
	''' </summary>
	Private SchlagFilter As New SchlagFilter With {.SFilter = ExtendedSchlagFilter, .DModell = DModell}

	''' <summary>
	''' Wenn zuvot öfters Filter an Kultur, Ansaatjahr, Haupt oder Nutzugnummer wahr dann hat es Sinn, da es sich um ein saisionales Verhalten handelt. Jedoch nicht bei Zusatz und Zwischennutzungen. Deshalb als Option.
	''' Saisonale Filter
	''' </summary>
	Public Sub OnOptionFilterGeändert()
		' The saved display options for X fields and for fields without culture are copied into
		' the filter before refiltering.
		ExtendedSchlagFilter.XSchläge = DModell.AktuelleSettings.XSchlaege
		ExtendedSchlagFilter.OhneAnbau = DModell.AktuelleSettings.SchlaegeOhneKultur

		OnFilterChanged()
	End Sub

	''' <summary>
	''' Rechentool für den Düngebedarf
	''' </summary>
	Private WithEvents _DuengeBedarf As DatenVerwaltung.Duengebedarf.DuengebedarfRechnen

	''' <summary>
	''' Rechentool für den Düngebedarf
	''' </summary>
	Public Function DuengeBedarf() As DatenVerwaltung.Duengebedarf.DuengebedarfRechnen
		' Created lazily; assigning the WithEvents field attaches the handlers below, so no event
		' arrives before the first call.
		If _DuengeBedarf Is Nothing Then
			_DuengeBedarf = New DatenVerwaltung.Duengebedarf.DuengebedarfRechnen
		End If
		Return _DuengeBedarf
	End Function

	Public Sub OnSammelDungebedarf(Liste As List(Of Schlaege.Schlag))
		DuengeBedarf().SammelRechnung(Liste)
	End Sub

	Public Sub OnSammelDungebedarf()
		' With more than one selected field the batch run covers the selection; otherwise it
		' covers all fields of the current year.
		If GewaehlteSchlaege.Count > 1 Then
			DuengeBedarf().SammelRechnung(GewaehlteSchlaege)
		Else
			DuengeBedarf().SammelRechnung(AktuellesJahr)
		End If
	End Sub

	Public Sub OnEinzelDungBedarf()
		Try
			' A field grown in sets needs a chosen set unless its culture category key is "O";
			' exceptions are shown through the error window.
			If AktuellerSchlag.Hauptkultur.Kulturgruppe.KulturKategorie.Key <> "O" AndAlso AktuellerSchlag.Satzanbau AndAlso AktuellerSatz Is Nothing Then
				MsgBox("Bitte gewünschten Satz wählen bzw. anlegen!", MsgBoxStyle.Information, "ProFlura")
			Else
				DuengeBedarf().EinzelRechnung(AktuellerSchlag, AktuellerSatz)
			End If
		Catch ex As Exception
			Datenmodel.Print.FehlerWindow(ex, "DatenErfassen -> Schlagbuchungen -> OnEinzelDungbedarf", 100, False, Nothing)
		End Try

	End Sub

	Private Sub _DuengeBedarf_DuengerdatenUnvollstaendig(sender As Object, DML As List(Of Betriebsmittel.WirtschaftsDuenger)) Handles _DuengeBedarf.DuengerdatenUnvollstaendig
		Dim UIDispatcher = DModell.Dispatcher
		' Must run on the UI dispatcher: called from another thread, it re-invokes itself there
		' synchronously; on the UI thread it lists the uncategorised manure names and raises
		' DuengerdatenUnvollstaendig only when the user chooses to edit them.
		If UIDispatcher Is Nothing OrElse UIDispatcher.CheckAccess Then


			Dim Msg = New Text.StringBuilder
			Msg.AppendLine("Folgende Wirtschaftsdünger sind nicht kategorisiert, deshalb ist eine Düngebedarfsberechnung nicht möglich:")
			Msg.AppendLine()
			For Each DU In DML
				Msg.AppendFormat(" ●  {0}", DU.Name)
				Msg.AppendLine()
			Next
			Msg.AppendLine()
			Msg.AppendLine("Sollen die Werte jetzt bearbeitet werden?")
			If MsgBox(Msg.ToString, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "ProFlura") = MsgBoxResult.Yes Then
				RaiseEvent DuengerdatenUnvollstaendig(DML)
			End If
		Else
			UIDispatcher.Invoke(New Action(Of Object, List(Of Betriebsmittel.WirtschaftsDuenger))(AddressOf _DuengeBedarf_DuengerdatenUnvollstaendig), sender, DML)
		End If
	End Sub

	''' <summary>
	''' Passes the request on so the window can open Nmin entry for that field.
	''' </summary>
	Private Sub _DuengeBedarf_NminErfassen(semnder As Object, Schlag As Schlaege.Schlag) Handles _DuengeBedarf.NminErfassen
		RaiseEvent NminErfassen(Schlag)
	End Sub

	Public Event Fortschritt(Meldung As String, Aktuell As Integer, Gesamt As Integer)
	''' <summary>
	''' Forwards progress messages of the fertiliser-need run unchanged.
	''' </summary>
	Private Sub _DuengeBedarf_Fortschritt(sender As Object, Meldung As String, Aktuell As Integer, Gesamt As Integer) Handles _DuengeBedarf.Fortschritt
		RaiseEvent Fortschritt(Meldung, Aktuell, Gesamt)
	End Sub

	Public Property AkutelleBedarf As Datenmodel.GrundDaten.DungBedarfswerte.DuengeBedarf

	''' <summary>
	''' Opens the PdfN file of a stored need result through ShowFile; exceptions, for example from
	''' an unknown id, are caught and ignored.
	''' </summary>
	Public Sub OnPdfN(Id As Guid)
		Try
			Dim Bedarf As Datenmodel.GrundDaten.DungBedarfswerte.DuengeBedarf = DModell.Grunddaten.DuengeBedarfsWerte.GetElement(Id)
			ShowFile(Bedarf.PdfN)
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Looks in the client's fertiliser folder first, asks the server through FtpSuche when the
	''' file is missing there, and opens it with its associated program only if it exists
	''' afterwards.
	''' </summary>
	Private Sub ShowFile(Datei As String)
		Try
			Dim fleP As String = IO.Path.Combine(Stuff.Stuff.DungePfad(DModell.IstMandantenVersion, DModell.BetriebsId), Datei)
			If Not IO.File.Exists(fleP) Then FtpSuche(Datei)
			If IO.File.Exists(fleP) Then Process.Start(fleP)
		Catch ex As Exception
		End Try
	End Sub


	''' <summary>
	''' Same as OnPdfN for the PdfPK file.
	''' </summary>
	Public Sub OnPdfPK(id As Guid)
		Try
			Dim Bedarf As Datenmodel.GrundDaten.DungBedarfswerte.DuengeBedarf = DModell.Grunddaten.DuengeBedarfsWerte.GetElement(id)
			ShowFile(Bedarf.PdfPK)
		Catch ex As Exception

		End Try
	End Sub

	''' <summary>
	''' Only with central storage: the local fertiliser folder is created when missing, GetFileSize
	''' asks the server for the file's size, and only a size above 0 leads to a full download
	''' written into that folder, replacing an older copy. A size of 0 and any FTP error are
	''' reported by message box.
	''' </summary>
	Private Sub FtpSuche(Datei As String)

		If DModell.ProgrammConfig.ZentraleDatenablage Then
			If Not IO.Directory.Exists(Stuff.Stuff.DungePfad(DModell.IstMandantenVersion, DModell.BetriebsId)) Then
				IO.Directory.CreateDirectory(Stuff.Stuff.DungePfad(DModell.IstMandantenVersion, DModell.BetriebsId))
			End If

			Dim path = DModell.FTPconnectionPfad & "/" & Datei
			Try
				Dim ftpRequest As System.Net.FtpWebRequest = System.Net.FtpWebRequest.Create(path)
				ftpRequest.Credentials = DModell.FTPCredntials
				ftpRequest.Method = System.Net.WebRequestMethods.Ftp.GetFileSize
				Using r As System.Net.FtpWebResponse = ftpRequest.GetResponse
				If r.ContentLength > 0 Then
					Dim client As New System.Net.WebClient
					client.Credentials = DModell.FTPCredntials
					Dim mas As Byte() = client.DownloadData(path)
					Try
						Dim fleP As String = IO.Path.Combine(Stuff.Stuff.DungePfad(DModell.IstMandantenVersion, DModell.BetriebsId), Datei)
						Using newFile As IO.FileStream = IO.File.Create(fleP)
							newFile.Write(mas, 0, mas.Length)
							newFile.Close()
						End Using
					Catch ebn As Exception
						MessageBox.Show(ebn.Message)
					End Try

				Else
					MsgBox(Datei & vbNewLine & vbNewLine & "nicht gefunden! (auch Server)", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "ProFlura")
				End If
				End Using
			Catch ex As Exception
				MsgBox(Datei & vbNewLine & vbNewLine & ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "ProFlura")
			End Try
		Else
			MsgBox(Datei & vbNewLine & vbNewLine & "nicht gefunden!", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "ProFlura")
		End If
	End Sub

	''' <summary>
	''' After confirmation, removes server and local files as described below, flags the need result
	''' deleted, saves it and refreshes the header list and the current field's fertiliser info.
	''' </summary>
	Public Sub OnDungbedarfDelete(Id As Guid)
		If Not Prüfen.Rückfrage(Nothing) Then Exit Sub

		Dim Bedarf As Datenmodel.GrundDaten.DungBedarfswerte.DuengeBedarf = DModell.Grunddaten.DuengeBedarfsWerte.GetElement(Id)
		' Server copies are removed only with central storage. Local copies in the fertiliser-need
		' folder (Stuff.DungePfad, where they are written and opened) are removed either way.
		If DModell.ProgrammConfig.ZentraleDatenablage Then
			If Not String.IsNullOrWhiteSpace(Bedarf.PdfN) Then FTP_Delete(Bedarf.PdfN)
			If Not String.IsNullOrWhiteSpace(Bedarf.PdfPK) Then FTP_Delete(Bedarf.PdfPK)
		End If
		Try
			If Not String.IsNullOrWhiteSpace(Bedarf.PdfN) Then
				Dim fleP As String = IO.Path.Combine(Stuff.Stuff.DungePfad(DModell.IstMandantenVersion, DModell.BetriebsId), Bedarf.PdfN)
				If IO.File.Exists(fleP) Then IO.File.Delete(fleP)
			End If
		Catch
		End Try
		Try
			If Not String.IsNullOrWhiteSpace(Bedarf.PdfPK) Then
				Dim fleP As String = IO.Path.Combine(Stuff.Stuff.DungePfad(DModell.IstMandantenVersion, DModell.BetriebsId), Bedarf.PdfPK)
				If IO.File.Exists(fleP) Then IO.File.Delete(fleP)
			End If
		Catch
		End Try

		' The record is flagged and saved even when removing a file failed, because those errors
		' are caught above.
		Bedarf.geloescht = True
		Bedarf.Speichern(True, True, Nothing)
		SchlagKopf.FiltereBedarf()
		AktuellerSchlag.RefreshDungInfo()
	End Sub

	''' <summary>
	''' Deletes one file on the server. A WebException is logged with status code and description
	''' when the server answered, or with the exception message when it did not; a response, if any,
	''' is closed afterwards.
	''' </summary>
	Private Sub FTP_Delete(filename As String)

		Dim path As String = IO.Path.Combine(DModell.FTPconnectionPfad, filename)
		' Create the request.
		Dim request1 As System.Net.FtpWebRequest = System.Net.FtpWebRequest.Create(path)
		request1.Method = System.Net.WebRequestMethods.Ftp.DeleteFile
		request1.Credentials = DModell.FTPCredntials
		' Get the server's response.
		Dim response As System.Net.FtpWebResponse
		Try
			response = request1.GetResponse()
		Catch eb As Net.WebException
			' The exception carries the server's response to the rejected request, or Nothing when
			' no answer came back.
			response = DirectCast(eb.Response, System.Net.FtpWebResponse)
			If response Is Nothing Then
				Datenmodel.Print.Fehler("Datenerfassen -> Schlagbuchungen -> FTP_Delete: " & eb.Message)
			Else
				Datenmodel.Print.Fehler("Datenerfassen -> Schlagbuchungen -> FTP_Delete: " & CInt(response.StatusCode) & "-" & response.StatusDescription)
			End If
		End Try

		If response IsNot Nothing Then response.Close()

	End Sub

#Region "Buchungsanalyse"

	Public Property BedarfDatum As Date
	Public Property BedarfArt As Stammdaten.StammdatenMaster.StammdatenElement

	''' <summary>
	''' The dialog binds to BedarfDatum and BedarfArt, which start as copies of the selected result;
	''' the result is changed and saved only when the dialog returns True.
	''' </summary>
	Public Sub OnDungBedarfEdit()
		If AkutelleBedarf Is Nothing Then Exit Sub

		BedarfDatum = AkutelleBedarf.Datum
		BedarfArt = AkutelleBedarf.BedarfsArt
		Dim Dlg As New fwpDungBedEdit
		Dlg.DataContext = Me
		If Dlg.ShowDialog Then
			AkutelleBedarf.Datum = BedarfDatum
			AkutelleBedarf.BedarfsArt = BedarfArt
			AkutelleBedarf.Speichern(True, True, Nothing)
		End If
	End Sub

	Public Property BuchungsAnsicht As DatenAnsichtModi
		Get
			Return _BuchungsAnsicht
		End Get
		Set(value As DatenAnsichtModi)
			' Switching the data view creates the timeline if needed and hands it the current
			' year.
			_BuchungsAnsicht = value
			ZeitStrahl.AktuellesJahr = AktuellesJahr
			OnPropertyChanged("BuchungsAnsicht")
		End Set
	End Property

#End Region

	Private _BuchungsAnsicht As DatenAnsichtModi = DatenAnsichtModi.SchlagListe
	Private _ZeitStrahl As VmZeitStrahl

	Public ReadOnly Property ZeitStrahl As VmZeitStrahl
		Get
			' Created on first access with this view model as its owner.
			If _ZeitStrahl Is Nothing Then
				_ZeitStrahl = New VmZeitStrahl(Me)
			End If
			Return _ZeitStrahl
		End Get
	End Property

	Private _AktuelleFilterKultur As FilterKultur

	Public Property AktuelleFilterKultur As FilterKultur
		Get
			Return _AktuelleFilterKultur
		End Get
		Set(value As FilterKultur)
			_AktuelleFilterKultur = value
			' The timeline receives the culture only if it already exists.
			If _ZeitStrahl IsNot Nothing Then _ZeitStrahl.SetFilterKultur(_AktuelleFilterKultur)
		End Set
	End Property

	Public Sub OnFilterKulturCommand(value As FilterCommandTyp)
		' Ignored until the timeline exists. AlleAnzeigen shows every culture; NurKulturAnzeigen
		' hides all of them, shows only AktuelleFilterKultur, then refilters and works out the
		' fruit varieties again.
		If _ZeitStrahl Is Nothing Then Exit Sub

		Select Case value
			Case FilterCommandTyp.AlleAnzeigen
				For Each x In _ZeitStrahl.FilterKulturen
					x.Anzeigen = True
				Next
				_ZeitStrahl.OnFiltereSchläge()

			Case FilterCommandTyp.NurKulturAnzeigen
				For Each x In _ZeitStrahl.FilterKulturen
					x.Anzeigen = False
				Next
				AktuelleFilterKultur.Anzeigen = True
				_ZeitStrahl.OnFiltereSchläge()
				_ZeitStrahl.ObstSortenErmittlen()

		End Select
	End Sub


	Private Sub _DuengeBedarf_RechenErgebnis(sender As Object, value As Datenmodel.GrundDaten.DungBedarfswerte.DuengeBedarf) Handles _DuengeBedarf.RechenErgebnis

	End Sub
	Private Sub _DuengeBedarf_ShwoErtragswerte() Handles _DuengeBedarf.ShwoErtragswerte


	End Sub
	Private Sub _DuengeBedarf_Fertig(sender As Object, result As DatenVerwaltung.Duengebedarf.Ergebnis) Handles _DuengeBedarf.Fertig
		' As with the manure warning, the result window must open on the UI dispatcher, here the
		' one of the first Daten instance.
		Dim UIDispatcher = Datenmodel.Daten.Instance(0).Dispatcher
		If UIDispatcher Is Nothing OrElse UIDispatcher.CheckAccess Then
			ShowResultDungbedarf(result)
		Else
			UIDispatcher.Invoke(New Action(Of Object)(AddressOf ShowResultDungbedarf), result)
		End If
	End Sub
	''' <summary>
	''' Shown modeless, owned by the main window, bound to the result.
	''' </summary>
	Private Sub ShowResultDungbedarf(result As DatenVerwaltung.Duengebedarf.Ergebnis)
		Dim Summary As New DatenVerwaltung.fwpDungbedarfSummery
		Summary.Owner = DModell.MainWindow
		Summary.DataContext = result
		Summary.Show()
	End Sub

	''' <summary>
	''' Alle Kulturen welche für das Aktuelle Jahr auf dem Betrieb angebaut wurden.
	''' </summary>
	Public Property AktuelleKulturen As ObjectModel.ObservableCollection(Of Datenmodel.GrundDaten.Kulturen.Kultur)

	Public Sub OnAuftragPrint(value As Datenmodel.Buchen.Sammelbuchung)
		RaiseEvent AuftragPDF(value)
	End Sub
	Private Sub _DModell_MandantGeladen() Handles _DModell.MandantGeladen
		' A newly loaded client brings its own farm collection, so the picker view is rebuilt over
		' it.
		BetriebsView = New ListCollectionView(DModell.BetriebsCollection)
	End Sub
	Private Sub Buchen_DatenVerwalten(Bereich As Datenmodel.Buchen.BuchungsBereich) Handles Buchen.DatenVerwalten
		RaiseEvent DatenVerwalten(Bereich)
	End Sub
	''' <summary>
	''' Map-data changes can alter which fields pass the filter and what the overview map shows.
	''' </summary>
	Private Sub DModellSchlagliste_MapObjectChanged(ID As Guid) Handles DModellSchlagliste.MapObjectChanged
		FiltereSchläge()
	End Sub
	Private Sub Buchen_IsoXMLGebucht(Datei As String) Handles Buchen.IsoXMLGebucht
		RaiseEvent IsoXMLGebucht(Datei)
	End Sub
	Friend Sub OnISOxmlVerarbeiten(Datei As String)
		RaiseEvent ISOxmlVerarbeiten(Datei)
	End Sub
	Private Sub Buchen_AuftragDrucken(SB As Datenmodel.Buchen.Sammelbuchung) Handles Buchen.AuftragDrucken
		OnAuftragPrint(SB)
	End Sub


#Region "Valnonia"

	Public ReadOnly Property UngebuchteTSK As VmUngebuchteTSK
		Get
			' Created on first access with this view model as its owner.
			If _UngebuchteTSK Is Nothing Then _UngebuchteTSK = New VmUngebuchteTSK(Me)
			Return _UngebuchteTSK
		End Get
	End Property
	Private _UngebuchteTSK As VmUngebuchteTSK

#End Region

#Region "Export"
	''' <summary>
	''' Liste der Export Optionen
	''' </summary>
	''' <returns></returns>
	Public Property ExportOptionenListe As New ObjectModel.ObservableCollection(Of ExportOption)

	''' <summary>
	''' Aus Kontexmenue aktivierter Command
	''' </summary>
	''' <param name="value"></param>
	Public Sub OnExportOption(value As SchlagEventTyp)
		' Dispatches the export chosen from the menu built in ExportListeErstellen.
		Select Case value
			Case SchlagEventTyp.ExportBiogasPower
				RaiseEvent ExportBGPower()
			Case SchlagEventTyp.ExportValnonia
				OnValnoniaExport()

			Case SchlagEventTyp.ExportISOschlag
				OnKonturXMLExport()
			Case SchlagEventTyp.ExportKML
				OnKMLExport()
		End Select
	End Sub
	''' <summary>
	''' Aufstellung anhand einer Ladenliste
	''' </summary>
	Private Sub ExportListeErstellen()
		' Rebuilt from scratch each time: KML and ISOXML field contours are always offered, while
		' the two other entries appear only when the configuration or the current farm allows
		' them.
		ExportOptionenListe.Clear()
		'KML
		ExportOptionenListe.Add(New ExportOption With {.Name = "KML-Datei", .EventTyp = SchlagEventTyp.ExportKML})
		'Kontur-XML
		ExportOptionenListe.Add(New ExportOption With {.Name = "ISOXML-Schlagkonturen", .EventTyp = SchlagEventTyp.ExportISOschlag})
		'Biogas-Power jobs
		If DModell.ProgrammConfig.BGPower Then ExportOptionenListe.Add(New ExportOption With {.Name = "Biogas Power", .EventTyp = SchlagEventTyp.ExportBiogasPower})
		'Valnonia Probe
		If DModell.AktuellerBetrieb?.IstValnoniaKunde Then ExportOptionenListe.Add(New ExportOption With {.Name = "Valnonia-Probe", .EventTyp = SchlagEventTyp.ExportValnonia})
		OnPropertyChanged("ExportOptionenListe")
	End Sub

	Public Class ExportOption
		Public Property Name As String
		Public Property EventTyp As SchlagEventTyp
	End Class

	''' <summary>
	''' Exports the ranked selection in ZuordnungsListe order.
	''' </summary>
	Public Sub OnKMLExport()
		Dim KMLtool As New ImExport.Export.SchlagToKML
		KMLtool.KMLData(ZuordnungsListe())
	End Sub

	''' <summary>
	''' Orders samples for the ranked selection or, when nothing is selected, for one new assignment
	''' of the current field; with neither, nothing is ordered.
	''' </summary>
	Public Sub OnValnoniaExport()
		Dim BL = ZuordnungsListe()
		If BL.Count = 0 Then
			If AktuellerSchlag IsNot Nothing Then
				BL.Add(New Datenmodel.Buchen.BuchungsZuordnung(DModell.Buchungen.BuchungsZuordnungen) With {.Schlag = AktuellerSchlag})
			End If
		End If
		If BL.Count > 0 Then
			Dim Valnonia As New ImExport.Valnonia.BOLAPerstellen
			Valnonia.ProbeBestellen(BL)
		End If

	End Sub


	Public Sub OnKonturXMLExport()
		' The collective booking only bundles the ranked assignments for TaskWriter; the terminal
		' is looked up by the fixed key value 1 and the ISOXML version comes from the settings.
		Dim Sammel As New Datenmodel.Buchen.Sammelbuchung(DModell.Buchungen.Sammelbuchungen)

		For Each ZO In ZuordnungsListe()
			Sammel.Zuordnungen.Add(ZO)
		Next

		Dim Terminal As DatenElemetMaster = DModell.Grunddaten.Terminal.GetElement(Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.Terminal, 1, Nothing))

		Dim task As New ImExport.ISOXML.TaskWriter()
		task.AuftragToTask(Sammel, Terminal, DModell.AktuelleSettings.ISOXMLVersion, True)
	End Sub


#End Region

#End Region

#Region "Verschieben Markierte Betrieb"

	Public Sub OnSchlagVerschieben(ZielId As Guid)
		' Needs a current field and a known target even for a bulk move. With a selection, every
		' selected field is moved and saved through one batched query and the view is refiltered;
		' otherwise only the current field is moved and saved.
		Dim Ziel As Betriebe.Betrieb = DModell.Grunddaten.Betriebe.GetElement(ZielId)

		If AktuellerSchlag Is Nothing OrElse Ziel Is Nothing Then Exit Sub
		If MsgBox("In Betrieb" & vbNewLine & Ziel.Name & vbNewLine & "verschieben?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "ProFlura") = MsgBoxResult.Yes Then

			If GewaehlteSchlaege.Count > 0 Then
				'Sammelverschiebung
				Dim QL As New List(Of Datenbank.Query)
				For Each S In GewaehlteSchlaege
					S.Betrieb = Ziel
					QL.AddRange(S.Speichern(False, True, Nothing))
				Next
				DModell.Query(QL, False, False)
				FiltereSchläge()
			Else
				AktuellerSchlag.Betrieb = Ziel
				AktuellerSchlag.Speichern(True, True, Nothing)
			End If

		End If
	End Sub

#End Region

#Region "Buchung"

	''' <summary>
	''' Buchungsvorgänge aus Kontextmenue aufrufen. (Anzeigen, Editieren, etc)
	''' </summary>
	Public WithEvents Buchen As MassnahmenBuchen = New MassnahmenBuchen With {.DModell = DModell}

	''' <summary>
	''' Set by any change to comment, description or their print flags; cleared when the
	''' AktuellerSchlag setter saves the old field or loads a new one.
	''' </summary>
	Private KommentarGeaendert As Boolean
	''' <summary>
	''' An den Quelltext Behaftet, zur ShitzEinbindung muss ein CBC in der UI erzeugt werden
	''' </summary>
	Public Sub OnTextChangedRTF()
		' Called by the rich-text box so edits made there are saved on the next field switch.
		KommentarGeaendert = True
	End Sub

#Region "Schläge gewählt für Datenzuweisung"

	''' <summary>
	''' Selection for batch work; its change handler keeps GereihteSchläge, the per-culture summary
	''' and the totals in step.
	''' </summary>
	Private WithEvents _GewaehlteSchlaege As New ObjectModel.ObservableCollection(Of Datenmodel.GrundDaten.Schlaege.Schlag)


	Private Sub _GewaehlteSchlaege_CollectionChanged(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs) Handles _GewaehlteSchlaege.CollectionChanged
		' Each new field gets a fresh assignment and the next rank: with two ranked entries, the
		' added one gets rank 3.
		If e.Action = Specialized.NotifyCollectionChangedAction.Add Then
			For Each NS In e.NewItems
				GereihteSchläge.Add(New SchlagReihung With {.Schlag = NS,
					.ZuOrdnung = New Datenmodel.Buchen.BuchungsZuordnung(DModell.Buchungen.BuchungsZuordnungen) With {.Schlag = NS},
					.Reihung = GereihteSchläge.Count + 1})
			Next
		ElseIf e.Action = Specialized.NotifyCollectionChangedAction.Remove Then
			' The walk goes over ReihungsView, which ReihungsNummerToMap sorts by rank, and from
			' the removed entry on each rank drops by one. For ranks 1, 2 and 3 with the second
			' removed, the entry ranked 3 becomes 2, so ranks stay gapless.
			For Each OS As Schlaege.Schlag In e.OldItems
				'Reihunsgfolge anpassen
				Dim Eintrag As SchlagReihung = Nothing
				For Each G As SchlagReihung In ReihungsView
					If G.Schlag Is OS Then Eintrag = G
					If Eintrag IsNot Nothing Then G.Reihung -= 1
				Next
				GereihteSchläge.Remove(Eintrag)
			Next

		End If

		ReihungsNummerToMap()
		OnPropertyChanged("AktuellerIndex")

		' Groups the selection by main culture with summed area and field count per culture.
		Dim gruppiert = From Slg In GewaehlteSchlaege Group By Hauptkultur = Slg.Hauptkultur Into Group, Fläche = Sum(Slg.Flaeche), Anzahl = Count()

		AuswahlUmfang.Clear()
		For Each k In gruppiert
			AuswahlUmfang.Add(New AuftragUmfang With {.Kultur = k.Hauptkultur, .Anzahl = k.Anzahl, .Fläche = k.Fläche})
		Next

		GesamtAnzahl = 0
		GesamtFlaeche = 0
		' Totals appear only for more than one culture: two fields of one culture with areas 3.0
		' and 2.5 plus one of another culture with 4.0 give GesamtAnzahl 3 and GesamtFlaeche 9.5.
		If AuswahlUmfang.Count > 1 Then
			For Each k In AuswahlUmfang
				GesamtAnzahl += k.Anzahl
				GesamtFlaeche += k.Fläche
			Next
			ZeigeGesmtWerte = True
		Else
			ZeigeGesmtWerte = False
		End If

		OnPropertyChanged("GesamtFlaeche")
		OnPropertyChanged("GesamtAnzahl")
		OnPropertyChanged("ZeigeGesmtWerte")


	End Sub

	''' <summary>
	''' Returns the assignments in rank order; bookings and exports take this order.
	''' </summary>
	Public Function ZuordnungsListe() As List(Of Datenmodel.Buchen.BuchungsZuordnung)
		Dim Liste As New List(Of Datenmodel.Buchen.BuchungsZuordnung)
		For Each rz In ReihungsView
			Liste.Add(rz.ZuOrdnung)
		Next
		Return Liste
	End Function

	''' <summary>
	''' Liste der Schläge welchen gebucht werden shcklen.
	''' </summary>
	''' <returns></returns>
	Public ReadOnly Property GewaehlteSchlaege As ObjectModel.ObservableCollection(Of Datenmodel.GrundDaten.Schlaege.Schlag)
		Get
			Return _GewaehlteSchlaege
		End Get
	End Property

	Public Property GesamtFlaeche As Double
	Public Property GesamtAnzahl As Integer

	Public Property ZeigeGesmtWerte As Boolean

	Public Class AuftragUmfang
		Public Property Kultur As Datenmodel.GrundDaten.Kulturen.Kultur
		Public Property Fläche As Double
		Public Property Anzahl As Integer
	End Class


	Public Property AuswahlUmfang As New ObjectModel.ObservableCollection(Of AuftragUmfang)


	Private _AktuellerIndex As Integer
	''' <summary>
	'''  Gibt an ob Fertig Button Enabled is
	''' </summary>
	Public Property AktuellerIndex As Integer
		Get
			Return _AktuellerIndex
		End Get
		Set(value As Integer)
			' The move buttons follow the position: with three entries, index 0 disables down,
			' index 2 disables up and index 1 enables both.
			_AktuellerIndex = value
			DownEnable = True
			UpEnable = True
			If _AktuellerIndex = 0 Then DownEnable = False
			If _AktuellerIndex = GereihteSchläge.Count - 1 Then UpEnable = False

			OnPropertyChanged("UpEnable")
			OnPropertyChanged("DownEnable")
		End Set
	End Property

	''' <summary>
	''' Swaps ranks with the following entry, so up moves the entry later in the order: ranks 2 and
	''' 3 become 3 and 2, and ReihungsNummerToMap resorts them. The index must not be the last one.
	''' </summary>
	Public Sub OnUp()
		Dim Eintrag As SchlagReihung = ReihungsView(AktuellerIndex)
		Dim Nächster As SchlagReihung = ReihungsView(AktuellerIndex + 1)
		Nächster.Reihung -= 1
		Eintrag.Reihung += 1
		ReihungsNummerToMap()
	End Sub

	''' <summary>
	''' Mirror of OnUp with the preceding entry; the index must not be 0.
	''' </summary>
	Public Sub OnDown()
		Dim Eintrag As SchlagReihung = ReihungsView(AktuellerIndex)
		Dim Vorheriger As SchlagReihung = ReihungsView(AktuellerIndex - 1)
		Vorheriger.Reihung += 1
		Eintrag.Reihung -= 1
		ReihungsNummerToMap()
	End Sub

	''' <summary>
	'''  Gibt an ob Runtrer Button Enabled is
	''' </summary>
	Public Property DownEnable As Boolean = False

	''' <summary>
	'''  Gibt an ob Fertig Button Enabled is
	''' </summary>
	Public Property UpEnable As Boolean = False

	''' <summary>
	''' Reapplies the rank sort so the view, ZuordnungsListe and the move buttons see the new order,
	''' and in map mode redraws the rank numbers on the overview map.
	''' </summary>
	Private Sub ReihungsNummerToMap()
		ReihungsView.SortDescriptions.Clear()
		ReihungsView.SortDescriptions.Add(New SortDescription("Reihung", ListSortDirection.Ascending))

		If AktuellerModus = SchlagAnzeige.Karte Then
			SchlagMAP.NummernClear()
			For Each S In GereihteSchläge
				SchlagMAP.ReihungsNummer(S.Schlag, S.Reihung)
			Next
		End If
	End Sub

	''' <summary>
	''' One ranked entry; setting Reihung writes through to the assignment, so ZuOrdnung must be set
	''' before Reihung, as the initializer in the change handler does.
	''' </summary>
	Public Class SchlagReihung
		Inherits ViewModelMaster
		Public Property Schlag As Datenmodel.GrundDaten.Schlaege.Schlag
		Public Property ZuOrdnung As Datenmodel.Buchen.BuchungsZuordnung
		Public Property Reihung As Integer
			Get
				Return _Reihung
			End Get
			Set(value As Integer)
				_Reihung = value
				ZuOrdnung.Reihung = value
				OnPropertyChanged("Reihung")
			End Set
		End Property
		Private _Reihung As Integer
	End Class

	''' <summary>
	''' Hat das Date des Schlagkörpers und die Reihugnsnummer
	''' </summary>
	Friend GereihteSchläge As New ObjectModel.ObservableCollection(Of SchlagReihung)


	''' <summary>
	''' Sorted by Reihung once ReihungsNummerToMap has run.
	''' </summary>
	Public Property ReihungsView As New ListCollectionView(GereihteSchläge)

	''' <summary>
	''' Flag welches gesetzt wird bevor der aktuelle Satz geändert werden darf (ViewerSatz hat dann einen änderas Event).
	''' </summary>
	Public Property MultiSelection As Boolean
		Get
			Return _MultiSelection
		End Get
		Set(value As Boolean)
			_MultiSelection = value

			' Turning multi-selection on hands the live selection to AuswahlInfo; turning it off
			' clears it there.
			If value Then
				AnzeigeModus = AnzeigeModi.MultiWahl
				AuswahlInfo.MultiSchläge(GewaehlteSchlaege)
			Else
				AuswahlInfo.MultiSchläge(Nothing)
				' If map multi-selection still holds the MultiWahl mode, it is kept. Otherwise
				' the box of the overview map, where OnAddSchlagMAP made one, is turned off.
				If AnzeigeModus = AnzeigeModi.MultiWahl AndAlso SkizzenMehrfachwahl Then
				Else
					If SchlagMAP IsNot Nothing Then SchlagMAP.CheckWählen(False)
					If AktuellerSchlag Is Nothing Then
						AnzeigeModus = AnzeigeModi.KeinSchlag
					Else
						AnzeigeModus = AnzeigeModi.Schlagkarte
					End If
				End If

			End If

			OnPropertyChanged("AuswahlInfo")
		End Set
	End Property
	Private _MultiSelection As Boolean


#End Region

#End Region

#Region "Behandlung aktueller Satz"


	Public Property AuswahlInfo As New AuswahlInfoS

	''' <summary>
	''' Builds a view over the current field's sets, filtered by SatzFilter, when the field is grown
	''' in sets and has a set list, and then clears the set choice; otherwise SatzView is Nothing.
	''' </summary>
	Private Sub SatzlisteAnpassen()
		If _AktuellerSchlag IsNot Nothing AndAlso _AktuellerSchlag.Satzanbau AndAlso _AktuellerSchlag.SatzListe IsNot Nothing Then
			SatzView = New ListCollectionView(_AktuellerSchlag.SatzListe)
			SatzView.Filter = AddressOf mySatzFilter.Filter
			AktuellerSatz = Nothing
		Else
			SatzView = Nothing
		End If
	End Sub

#Region "Komentar/Beschreibung"

	''' <summary>
	''' When another part of the program updates an element, the remembered field or set is rebound
	''' to the updated object through its setter, and the matching view binding is refreshed.
	''' </summary>
	Private Sub _DModell_ElementUpdated(o As Object) Handles _DModell.ElementUpdated
		If TypeOf o Is Datenmodel.GrundDaten.Schlaege.Schlag Then
			If LetzteSchlagId.HasValue AndAlso LetzteSchlagId = CType(o.Id, Guid?) Then
				AktuellerSchlag = CType(o, Schlaege.Schlag)
			End If
			OnPropertyChanged("SchlagView")
		ElseIf TypeOf o Is Datenmodel.GrundDaten.Saetze.Satz Then
			If LetzteSatzID.HasValue AndAlso LetzteSatzID = CType(o.Id, Guid?) Then
				AktuellerSatz = CType(o, Saetze.Satz)
			End If
			OnPropertyChanged("SatzView")
		End If

	End Sub

	Public Property Jahreskommentar As String
		Get
			Return _Jahreskommentar
		End Get
		Set(value As String)
			' Kept only in this view model until the AktuellerSchlag setter writes it to the
			' field.
			_Jahreskommentar = value
			KommentarGeaendert = True
		End Set
	End Property

	Public Property DauerKommentar As String
		Get
			Return _DauerKommentar
		End Get
		Set(value As String)
			' Same handling as Jahreskommentar, written to the field's Beschreibung.
			_DauerKommentar = value
			KommentarGeaendert = True
		End Set
	End Property

	Private _Jahreskommentar As String
	Private _DauerKommentar As String
#End Region

	''' <summary>
	''' Aktuell gewählter Sschlag
	''' </summary>
	Public Property SelectedSchlag As Schlaege.Schlag
		Get
			Return AktuellerSchlag
		End Get
		Set(value As Schlaege.Schlag)
			' Nothing from the list is ignored, so a list losing its selection does not clear the
			' current field.
			If value IsNot Nothing Then AktuellerSchlag = value
		End Set
	End Property
	Public Property SatzView As ListCollectionView

#End Region

#Region "Schlagfilter"

	Public Sub OnListeAnmelden(o As Object)
		' Keeps the list box so that ClearList can empty its selection.
		lstSchlaege = o
	End Sub

	Private ErstmalsSchlagAngezeigt As Boolean
	Private LetzteSchlagId As Guid?
	Private LetzteSatzID As Guid?
	Private _KommentarDrucken As Boolean
	Private _BeschreibungDrucken As Boolean


	''' <summary>
	''' Liste der Schläge
	''' </summary>
	Public Property FilterText As String
		Get
			Return _FilterText
		End Get
		Set(value As String)
			_FilterText = value
			' Hands a lower-cased copy to the field filter and refilters at once.
			SchlagFilter.FreiTextFilter = value.ToLower
			FiltereSchläge()
			OnPropertyChanged("FilterText")
			OnPropertyChanged("HatFiltertext")
		End Set
	End Property
	Private _FilterText As String

	Public ReadOnly Property HatFiltertext As Boolean
		Get
			Return Not String.IsNullOrEmpty(FilterText)
		End Get
	End Property

	''' <summary>
	''' Flag wird vom View gesetzt wenn Excel vorhanden ist.
	''' </summary>
	Public Property HatExcel As Boolean

	''' <summary>
	''' ListenModus
	''' </summary>
	Public Property ListenModus As Boolean

		Get
			Return _AktuellerModus = SchlagAnzeige.Liste
		End Get
		Set(value As Boolean)
			' Either mode property switches AktuellerModus to its own mode whatever value is
			' passed.
			AktuellerModus = SchlagAnzeige.Liste
		End Set
	End Property
	''' <summary>
	''' Modus aktuelle Anzaigte Schläge auf der Original UserControl Karte, nicht jene der SkizzeKarte
	''' </summary>
	Public Property KartenModus As Boolean
		Get
			Return _AktuellerModus = SchlagAnzeige.Karte
		End Get
		Set(value As Boolean)
			AktuellerModus = SchlagAnzeige.Karte
		End Set
	End Property
	''' <summary>
	''' Modus aktuelle Anzaigte Schläge auf der Original UserControl Karte, nicht jene der SkizzeKarte
	''' </summary>
	Public Property AktuellerModus As SchlagAnzeige Implements ISchlagFilter.AktuellerModus
		Get
			Return _AktuellerModus
		End Get
		Set(value As SchlagAnzeige)
			_AktuellerModus = value
			OnPropertyChanged("AktuellerModus")

			' Entering map mode reloads the current year's fields on the overview map, ticks the
			' selected fields that have geometry and redraws the rank numbers.
			If value = SchlagAnzeige.Karte Then
				If SchlagMAP IsNot Nothing Then SchlagMAP.AddAlleSchläge(AktuellesJahr)

				If GewaehlteSchlaege.Count > 0 Then
					SchlagMAP.CheckWählen(True)
					For Each S In GewaehlteSchlaege
						If S.GeoDaten IsNot Nothing Then SchlagMAP.AddRemoveSchlag(S, True, False)
					Next
				End If
				ReihungsNummerToMap()
			End If
		End Set
	End Property
	''' <summary>
	''' Modus aktuelle Anzaigte Schläge auf der Original UserControl Karte, nicht jene der SkizzeKarte
	''' </summary>
	Private _AktuellerModus As SchlagAnzeige = SchlagAnzeige.Liste
	Public Sub OnFilterChanged() Implements ISchlagFilter.OnFilterChanged
		' Interface hook: hands the current extended filter values to the field filter and
		' refilters.
		SchlagFilter.SFilter = ExtendedSchlagFilter
		FiltereSchläge()
	End Sub

	''' <summary>
	''' Nach pfülen des Filters erfolgt hier die Filterabfrage von der Filterklasse. Muss ersetzt werden durch ein Query, momentan Tabellen übergreifen aufwändig
	''' </summary>
	Private Sub FiltereSchläge()
		' Reassigning Filter makes the view reevaluate every field; the visible fields then feed
		' AuswahlInfo and, in map mode, the overview map.
		SchlagView.Filter = AddressOf SchlagFilter.Filter
		AuswahlAuswerten()

		If AktuellerModus = SchlagAnzeige.Karte Then
			Dim Sichtbare As New List(Of Schlaege.Schlag)
			For Each S As Schlaege.Schlag In SchlagView
				Sichtbare.Add(S)
			Next
			SchlagMAP.AddAlleSchläge(Sichtbare, True, True)
		End If

	End Sub

	''' <summary>
	''' Evaluates only the fields that currently pass the view filter.
	''' </summary>
	Public Sub AuswahlAuswerten()
		'AuswahlInfo
		Dim ZList As New List(Of Schlaege.Schlag)
		For Each S As Schlaege.Schlag In SchlagView
			ZList.Add(S)
		Next
		AuswahlInfo.Auswerten(ZList)
	End Sub

	''' <summary>
	''' Nach pfülen einer Sortieroption erfolgt hier die Sortierung
	''' </summary>
	Private Sub SortiereSchläge()
		' Up to four sort keys, all in the chosen direction; Kultur sorts by category key, culture
		' name, field number and use number in that order. A mode without a case leaves the view
		' unsorted.
		SchlagView.SortDescriptions.Clear()
		Dim Richtung As ComponentModel.ListSortDirection
		If SortiereAufAb = False Then Richtung = ListSortDirection.Ascending Else Richtung = ListSortDirection.Descending
		Dim Pfad1 = "", Pfad2 = "", Pfad3 = "", Pfad4 = ""
		Select Case SortierModus

			Case SchlagSortierung.Fläche
				Pfad1 = "Flaeche"
			Case SchlagSortierung.Nummer
				Pfad1 = "SchlagNr"
				Pfad2 = "NutzNummer"
			Case SchlagSortierung.Name
				Pfad1 = "Name"
			Case SchlagSortierung.Kultur
				Pfad1 = "Hauptkultur.Kulturgruppe.KulturKategorie.Key"
				Pfad2 = "Hauptkultur.Name"
				Pfad3 = "SchlagNr"
				Pfad4 = "NutzNummer"
			Case SchlagSortierung.Aussaat
				Pfad1 = "BestellBeginn"
				Pfad2 = "SchlagNr"
			Case SchlagSortierung.Erntebeginn
				Pfad1 = "ErnteBeginn"
				Pfad2 = "SchlagNr"
			Case SchlagSortierung.Wartezeit
				Pfad1 = "PSInfo.Wartezeit"
				Pfad2 = "SchlagNr"
			Case SchlagSortierung.Bemerkung
				Pfad1 = "LetzteBemerkung"
				Pfad2 = "SchlagNr"
			Case SchlagSortierung.Bewässerung
				Pfad1 = "BewaesserungLetzmals"
				Pfad2 = "SchlagNr"
			Case SchlagSortierung.Letzte
				Pfad1 = "LetzteAktivitaet"
				Pfad2 = "SchlagNr"
			Case SchlagSortierung.Nmin
				Pfad1 = " LetzteNmin"
				Pfad2 = "SchlagNr"
		End Select

		If Pfad1 <> "" Then SchlagView.SortDescriptions.Add(New SortDescription(Pfad1, Richtung))
		If Pfad2 <> "" Then SchlagView.SortDescriptions.Add(New SortDescription(Pfad2, Richtung))
		If Pfad3 <> "" Then SchlagView.SortDescriptions.Add(New SortDescription(Pfad3, Richtung))
		If Pfad4 <> "" Then SchlagView.SortDescriptions.Add(New SortDescription(Pfad4, Richtung))
	End Sub

	''' <summary>
	''' Alle Kulturgruppen für die Kulturauswahl müssen in dieser Jahresansicht angebaut worden sein.
	''' </summary>
	Private Sub SchlagFilterAnbauAnpassen()

		' Choices come from fields with a main culture in the current year: one culture group per
		' category key, the cultures by name and the sowing years in ascending order, all limited
		' to the current farm.
		ExtendedSchlagFilter.KulturGruppenListe.Clear()
		For Each S In (From Schlag In DModell.Grunddaten.Schlaege.SchlagListe.Values Where Schlag.Hauptkultur IsNot Nothing AndAlso Schlag.Betrieb Is DModell.AktuellerBetrieb And Schlag.Erntejahr = AktuellesJahr Group Schlag By Key = Schlag.Hauptkultur.Kulturgruppe.KulturKategorie.Key Into KGruppe = Group)
			ExtendedSchlagFilter.KulturGruppenListe.Add(DModell.Stammdaten.KulturKategorie.GetElement(S.Key))
		Next

		'Kulturenliste sortiert
		ExtendedSchlagFilter.KulturListe.Clear()

		Dim _KList
		' During map multi-selection the culture list takes fields of every farm in the current
		' year.
		If SkizzenMehrfachwahl Then
			_KList = (From Schlag In DModell.Grunddaten.Schlaege.SchlagListe.Values Where Schlag.Hauptkultur IsNot Nothing AndAlso Schlag.Erntejahr = AktuellesJahr Group Schlag By Hauptkultur = Schlag.Hauptkultur Into Jahr = Group).OrderBy(Function(d) d.Hauptkultur.Name)
		Else
			_KList = (From Schlag In DModell.Grunddaten.Schlaege.SchlagListe.Values Where Schlag.Hauptkultur IsNot Nothing AndAlso Schlag.Betrieb Is DModell.AktuellerBetrieb AndAlso Schlag.Erntejahr = AktuellesJahr Group Schlag By Hauptkultur = Schlag.Hauptkultur Into Jahr = Group).OrderBy(Function(d) d.Hauptkultur.Name)
		End If
		For Each SlgG In _KList
			ExtendedSchlagFilter.KulturListe.Add(SlgG.Hauptkultur)
		Next

		'Liste der Ansaatjahre
		ExtendedSchlagFilter.AnsaatjahrListe.Clear()
		For Each AJ In (From Schlag In DModell.Grunddaten.Schlaege.SchlagListe.Values Where Schlag.Hauptkultur IsNot Nothing AndAlso Schlag.Betrieb Is DModell.AktuellerBetrieb And Schlag.Erntejahr = AktuellesJahr And Schlag.Ansaatjahr IsNot Nothing Group Schlag By Ansaatjahr = Schlag.Ansaatjahr Into Jahr = Group).OrderBy(Function(d) d.Ansaatjahr)
			ExtendedSchlagFilter.AnsaatjahrListe.Add(AJ.Ansaatjahr.Value)
		Next

		'Saisonale Filter
		ExtendedSchlagFilter.XSchläge = DModell.AktuelleSettings.XSchlaege
		ExtendedSchlagFilter.OhneAnbau = DModell.AktuelleSettings.SchlaegeOhneKultur
	End Sub


#End Region

#Region "Kopfbereich"
	Public Property SchlagKopf As New SchlagHeader(Me)

#End Region

#Region "Tagebuch"

	Public Property TagebuchAnsicht As New VmTagebuchansicht(Me)

#End Region


#Region "Kopf-Werte"


	Private lstSchlaege As ListBox

#End Region

#Region "Kopfwerte Schlag"
	''' <summary>
	''' Sortierkriterum
	''' </summary>
	''' <returns></returns>
	Public Property SortierModus As SchlagSortierung
		Get
			' Persisted in the settings and applied to the view at once.
			Return DModell.AktuelleSettings.SortierModus
		End Get
		Set(value As SchlagSortierung)
			DModell.AktuelleSettings.SortierModus = value
			DModell.AktuelleSettings.Speichern(True, True, Nothing)
			SortiereSchläge()
		End Set
	End Property

	''' <summary>
	''' Sortierrichtung
	''' </summary>
	''' <returns></returns>
	Public Property SortiereAufAb As Boolean
		Get
			Return DModell.AktuelleSettings.SortierungAufAb
		End Get
		Set(value As Boolean)
			' Persisted and applied at once, like SortierModus.
			DModell.AktuelleSettings.SortierungAufAb = value
			DModell.AktuelleSettings.Speichern(True, True, Nothing)
			SortiereSchläge()
			OnPropertyChanged("SortiereAufAb")
		End Set
	End Property

#End Region

#Region "Kontextmenue"

	''' <summary>
	''' Aus Kontexmenue aktivierter Command
	''' </summary>
	''' <param name="Befehl"></param>
	Public Sub OnMultiwahlEvent(Befehl As SchlagEventTyp)

		' Works on the ranked selection: booking commands from BuchenMM to BuchenWeide and
		' BuchenKO hand clones of the ranked assignments to the editor, so the ranked entries stay
		' untouched by it.
		Select Case Befehl
			Case SchlagEventTyp.BuchenMM To SchlagEventTyp.BuchenWeide, SchlagEventTyp.BuchenKO
				'Bis auf weiteres wird überall mit einer Liste aus Zuordnungen gearbeitet
				Buchen.Jahr = AktuellesJahr
				Dim KopierteZuordnungen As New List(Of Datenmodel.Buchen.BuchungsZuordnung)
				For Each ZO In ZuordnungsListe()
					KopierteZuordnungen.Add(ZO.Clone(Nothing))
				Next
				Buchen.OnBuchungEdit(Nothing, Befehl, Nothing, Nothing, KopierteZuordnungen, Nothing, Nothing)
			Case SchlagEventTyp.DüngebedarfAuswahl
				OnSammelDungebedarf()
			Case SchlagEventTyp.ClearList
				' Walks backwards because each removal from GewaehlteSchlaege also removes the
				' ranked entry through the change handler, which would shift forward indices.
				For i = GereihteSchläge.Count - 1 To 0 Step -1
					SchlagMAP.AddRemoveSchlag(GereihteSchläge(i).Schlag, False, False)
					GewaehlteSchlaege.Remove(GereihteSchläge(i).Schlag)
				Next
				lstSchlaege.SelectedItems.Clear()
			Case SchlagEventTyp.ExportBiogasPower
				RaiseEvent ExportBGPower()
			Case Else
				' Commands without a case show their numeric value.
				MsgBox("Noch nicht programmiert" & vbNewLine & CInt(Befehl))
		End Select
	End Sub

	''' <summary>
	''' Vom Kontextmenü der OpenStreet aktivierter Befehl .
	''' </summary>
	''' <param name="Eintrag"></param>
	Public Sub OnContexMenu(Eintrag As SchlagEventTyp)
		' Commands for the current field from the map's context menu.
		Select Case Eintrag
			Case SchlagEventTyp.BuchenMM To SchlagEventTyp.BuchenER, SchlagEventTyp.BuchenKO
				If AktuellerSchlag IsNot Nothing Then
					Buchen.Jahr = AktuellesJahr
					' Without a ranked selection only the current field is booked; otherwise the
					' ranked assignments are passed directly rather than as clones.
					If ZuordnungsListe().Count = 0 Then
						Dim SL As New ObjectModel.ObservableCollection(Of Schlaege.Schlag) From {_AktuellerSchlag}
						Buchen.OnBuchungEdit(Nothing, Eintrag, SL, Nothing, Nothing, Nothing, Nothing)
					Else
						Buchen.OnBuchungEdit(Nothing, Eintrag, Nothing, Nothing, ZuordnungsListe(), Nothing, Nothing)
					End If
				End If
			Case SchlagEventTyp.BuchenArtenreich
				Dim AV As New VmArtenreich(Me)
				AV.EditArtenreichtum(Nothing, AktuellerSchlag)
			Case SchlagEventTyp.BuchenWeide
				Dim Vmw As New vmWeide(Me)
				Vmw.EditBeweidung(Nothing, AktuellerSchlag)
			Case SchlagEventTyp.Teilen
				Dim sT As New DatenVerwaltung.Anbauplan.SchlagTeilen
				sT.OnSchlagTeilen(_AktuellerSchlag)
				' Splitting changes the fields on show, so the selection info is evaluated again.
				AuswahlAuswerten()
			Case SchlagEventTyp.WeiterNutzung
				Dim AV As New DatenVerwaltung.Anbauplan.AnbauVW With {.ErnteJahr = AktuellesJahr}
				' In multi-selection the follow-up use is created for all selected fields;
				' otherwise a copy of the current field gets the next use number (0 becomes 2, 2
				' becomes 3), no bookings, the culture with the fixed key value 219 and no sets,
				' and opens in the cultivation editor.
				If AV.WeiterNutzungFrage() Then
					If MultiSelection Then
						AV.OnWeitereNutzungSammeleingabe(GewaehlteSchlaege.ToList)
					Else

						Dim f = _AktuellerSchlag.FolgeKopie(False)
						If f.NutzNummer = 0 Then
							f.NutzNummer = 2
						Else
							f.NutzNummer += 1
						End If
						f.BuchungsZuordnungen.Clear()
						f.Hauptkultur = DModell.Grunddaten.Kulturen.GetElement(Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.Kultur, 219, Nothing))
						If f.SatzListe IsNot Nothing Then f.SatzListe.Clear()
						AV.OnAnbauEdit(f, True)
					End If
				End If
			Case SchlagEventTyp.MakeInNextYear
				' Same kind of copy, but with use number 0 and the following harvest year, edited
				' with the editor set to that year.
				Dim f = _AktuellerSchlag.FolgeKopie(False)
				f.NutzNummer = 0
				f.BuchungsZuordnungen.Clear()
				f.Hauptkultur = DModell.Grunddaten.Kulturen.GetElement(Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.Kultur, 219, Nothing))
				If f.SatzListe IsNot Nothing Then f.SatzListe.Clear()
				f.Erntejahr = AktuellesJahr + 1
				Dim AV As New DatenVerwaltung.Anbauplan.AnbauVW With {.ErnteJahr = AktuellesJahr + 1}
				AV.OnAnbauEdit(f, True)
			Case SchlagEventTyp.Anbauplan
			Case SchlagEventTyp.KarteDrucken
				RaiseEvent SchlagKarteDrucken()
			Case SchlagEventTyp.Edit
				Dim AV As New DatenVerwaltung.Anbauplan.AnbauVW With {.ErnteJahr = AktuellesJahr, .Betrieb = DModell.AktuellerBetrieb}
				' The editor returns the saved field, which becomes current; Nothing keeps the old
				' one.
				Dim sc = AV.OnAnbauEdit(_AktuellerSchlag, True)
				If sc IsNot Nothing Then AktuellerSchlag = sc
				AuswahlAuswerten()
			Case SchlagEventTyp.Varianten
			Case SchlagEventTyp.Düngebedarf, SchlagEventTyp.DüngebedarfAuswahl
				If MultiSelection Then
					OnSammelDungebedarf()
				Else
					OnEinzelDungBedarf()
				End If
			Case SchlagEventTyp.ExakteKosten
				RaiseEvent ExakteKosten()
			Case SchlagEventTyp.Zusammenlegen
				Dim AV As New DatenVerwaltung.Anbauplan.SchlagZusammenlegen
				AV.OnSchlagZusammenlegen(DModell.AktuellerBetrieb, AktuellesJahr, GewaehlteSchlaege)

			Case SchlagEventTyp.RestSchlagTeilen
				'Not Used
			Case SchlagEventTyp.VerschiebenSchlagkartei
				'Not Used
			Case SchlagEventTyp.SchlagZuKill
				'Not Used
			Case SchlagEventTyp.ListeDrucken
				Dim vl As New List(Of Schlaege.Schlag)
				For Each s As Datenmodel.GrundDaten.Schlaege.Schlag In SchlagView
					vl.Add(s)
				Next
				RaiseEvent SchlagListeToExcel(vl)
			Case SchlagEventTyp.ElementDaten
				'Not Used
			Case SchlagEventTyp.EintragEntfernen
				'Not Used
			Case SchlagEventTyp.GelieligkeitszeitenSperren
				'Not Used
			Case SchlagEventTyp.ListenOptionen
				' The options dialog edits the shared display options, which are seeded from the
				' settings and written back and saved afterwards, whatever the dialog result.
				Dim S As New fwpListedarstellung
				S.Owner = DModell.MainWindow
				DModell.Grunddaten.SchlagAnzeigeOptionen.OhneAnbau = DModell.AktuelleSettings.SchlaegeOhneKultur
				DModell.Grunddaten.SchlagAnzeigeOptionen.XSchläge = DModell.AktuelleSettings.XSchlaege
				S.DataContext = DModell.Grunddaten.SchlagAnzeigeOptionen
				S.ShowDialog()
				'Vom ViewMondell in die Settings verfrachten und speichern
				DModell.AktuelleSettings.AnzeigeWert = DModell.Grunddaten.SchlagAnzeigeOptionen.Anzeigewert
				DModell.AktuelleSettings.XSchlaege = DModell.Grunddaten.SchlagAnzeigeOptionen.XSchläge
				DModell.AktuelleSettings.SchlaegeOhneKultur = DModell.Grunddaten.SchlagAnzeigeOptionen.OhneAnbau

				DModell.AktuelleSettings.Speichern(True, True, Nothing)

			Case SchlagEventTyp.KulturFarben
				Dim kl As New List(Of Datenmodel.GrundDaten.Kulturen.Kultur)
				' Cultures of the current year across all farms are collected, each with a clone
				' as backup; confirming saves the edited colours, cancelling restores each colour
				' from the clone with the same Id.
				AktuelleKulturen = New ObjectModel.ObservableCollection(Of Datenmodel.GrundDaten.Kulturen.Kultur)
				Dim SchlgLst = From S In DModell.Grunddaten.Schlaege.SchlagListe.Values Where S.Hauptkultur IsNot Nothing AndAlso S.Erntejahr = AktuellesJahr Group S By Hauptkultur = S.Hauptkultur Into Group
				For Each Gp In SchlgLst
					AktuelleKulturen.Add(Gp.Hauptkultur)
					kl.Add(Gp.Hauptkultur.Clone(Nothing))
				Next

				Dim CLR As New fwpKulturFarben()
				CLR.Owner = DModell.MainWindow
				CLR.DataContext = Me
				If CLR.ShowDialog() Then
					For Each AK In AktuelleKulturen
						AK.Speichern(True, True, Nothing)
					Next
				Else
					'Alte Farben zurückweisen
					For Each K In kl
						Dim AqK = AktuelleKulturen.First(Function(KA) KA.Id = K.Id)
						AqK.Farbe = K.Farbe
					Next
				End If

				' Cleared so the dialog list no longer holds the cultures afterwards.
				AktuelleKulturen = Nothing
			Case SchlagEventTyp.ExportValnonia
				Dim B As New ImExport.Valnonia.BOLAPerstellen
				B.ProbeBestellen(AktuellerSchlag)
			Case Else
				MsgBox("Unbehandeltes ContexmenuEvent")
		End Select
	End Sub
	''' <summary>
	''' Vom Kontextmenü aufgerufene Befehle für den Satz
	''' </summary>
	''' <param name="EventTyp"></param>
	Public Sub OnContextSatz(EventTyp As SatzEventTyp)
		' Edit and sample order need a chosen set; delete checks that itself.
		Select Case EventTyp
			Case SatzEventTyp.Bearbeiten
				If AktuellerSatz Is Nothing Then Exit Sub
				OnSatzEdit(False, AktuellerSchlag)
			Case SatzEventTyp.Löschen
				OnSatzDelete()
			Case SatzEventTyp.Valnonia
				If AktuellerSatz Is Nothing Then Exit Sub
				Dim B As New ImExport.Valnonia.BOLAPerstellen
				B.ProbeBestellen(AktuellerSatz)
			Case Else
				MsgBox("Unbehandelt Satzevent: " & EventTyp.ToString)
		End Select
	End Sub
#Region "Sätze"
	''' <summary>
	''' Ob um den Satz noch irgendwas anderewirt ergänzt werden soll
	''' </summary>
	''' <param name="RefSchlag"></param>
	Public Sub OnNeuSatzAnbau(RefSchlag As Schlaege.Schlag)
		' The new set takes culture, Drainage, Saumstruktur, Hangneigung and Wasserfuehrung from
		' the field, and the sowing booking is opened with one assignment linking field and set.
		Dim Satz As New Saetze.Satz(DModell.Grunddaten.SatzDaten)
		Satz.Schlag = RefSchlag
		Satz.Kultur = RefSchlag.Hauptkultur
		Satz.Drainage = RefSchlag.Drainage
		Satz.Saumstruktur = RefSchlag.Saumstruktur
		Satz.Hangneigung = RefSchlag.Hangneigung
		Satz.Wasserfuehrung = RefSchlag.Wasserfuehrung

		Dim ObVM As New VmNeuerSatz(Satz)
		Buchen.OnBuchungEdit(Nothing, Datenmodel.Buchen.BuchungsBereich.Bestellung, Nothing, RefSchlag.AngebauteKultur(), New List(Of Datenmodel.Buchen.BuchungsZuordnung) From {New Datenmodel.Buchen.BuchungsZuordnung(DModell.Buchungen.BuchungsZuordnungen) With {.Schlag = RefSchlag, .Satz = Satz}}, Nothing, ObVM)
		OnPropertyChanged("SatzView")
	End Sub
	Public Sub OnSatzEdit(Neu As Boolean, RefSchlag As Schlaege.Schlag)
		' For a new set, culture, yield, Hangneigung and Wasserfuehrung come from the field; an
		' existing set is edited as a clone. On confirmation the new set joins the field's list,
		' or the clone replaces the old set in SatzListe, and SatzView is rebuilt.
		Dim Satz As New DatenVerwaltung.vmGemueseSatz
		If Neu Then
			Satz.Daten = New Datenmodel.GrundDaten.Saetze.Satz(DModell.Grunddaten.SatzDaten)
			Satz.Daten.Schlag = RefSchlag
			Satz.Daten.Kultur = RefSchlag.Hauptkultur
			Satz.Daten.Ertrag = CInt(RefSchlag.Hauptkultur.Ertrag)

			'Einstellungenübernehmen
			Satz.Daten.Hangneigung = RefSchlag.Hangneigung
			Satz.Daten.Wasserfuehrung = RefSchlag.Wasserfuehrung


			' A previous crop is set only for a later use with a known previous field: for
			' category key "G" always, otherwise only when the previous culture's group has the
			' fixed key value 67.
			If RefSchlag.NutzNummer > 0 AndAlso RefSchlag.Vorschlag IsNot Nothing Then
				If RefSchlag.Vorschlag.Hauptkultur.Kulturgruppe.KulturKategorie.Key <> "G" Then
					If RefSchlag.Vorschlag.Hauptkultur.Kulturgruppe.Id = Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.KulturGruppe, 67, Nothing) Then
						Satz.Daten.Vorkultur = RefSchlag.Vorschlag.Hauptkultur
					End If
				Else
					Satz.Daten.Vorkultur = RefSchlag.Vorschlag.Hauptkultur
				End If
			End If
		Else
			Satz.Daten = AktuellerSatz.Clone(Nothing)
		End If

		Satz.Daten.ViewModell = Satz
		If Satz.ShowSatzEdit Then
			If Neu Then
				If RefSchlag IsNot Nothing Then
					If RefSchlag.SatzListe Is Nothing Then RefSchlag.SatzListe = New ObjectModel.ObservableCollection(Of Datenmodel.GrundDaten.Saetze.Satz)
					RefSchlag.SatzListe.Add(Satz.Daten)
				End If
			Else
				If SatzListe IsNot Nothing Then SatzListe.Remove(AktuellerSatz)
			End If
			If SatzListe Is Nothing Then SatzListe = New ObjectModel.ObservableCollection(Of Datenmodel.GrundDaten.Saetze.Satz)
			SatzListe.Add(Satz.Daten)
			SatzlisteAnpassen()
			If Neu Then
				OnPropertyChanged("SatzView")
			End If
		End If

	End Sub

	Public Sub OnSatzDelete()
		' After confirmation the set is flagged deleted and saved; SatzView hides it through
		' SatzFilter.
		If AktuellerSatz Is Nothing OrElse Not Prüfen.Rückfrage(Nothing) Then Exit Sub
		AktuellerSatz.geloescht = True
		AktuellerSatz.Speichern(True, True, Nothing)
		If SatzListe IsNot Nothing Then SatzListe.Remove(AktuellerSatz)
	End Sub

	Private SatzListe As ObjectModel.ObservableCollection(Of Datenmodel.GrundDaten.Saetze.Satz)


#End Region

#End Region

	''' <summary>
	''' Document list that follows the current field and set.
	''' </summary>
	Public Property Dokumente As New VmDokumente(False)

	Public ReadOnly Property ZeigeObstSorten As Boolean = False

	Public Property ObstSortenListe As Object

	Public Property FilterKulturen As Object

End Class
