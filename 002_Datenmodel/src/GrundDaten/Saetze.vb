' Maps Satz records to the tblSatz table and builds each Satz as its row loads. Loading adjusts
' rows from the older table layout (Tabelle.AccessAlt), fills in a missing Sorte, and attaches
' each non-deleted Satz to its Schlag's SatzListe. Satz then derives views from the Schlag's
' booking assignments and demand calculations: a plant protection summary (PSInfo), nutrient
' totals (GetDungInfos), the current demand calculation and its colour-coded display. PSInfo and
' DuengeInfo are cached on first read and rebuilt only after OnBuchungszuordnungenChanged or
' RefreshDungInfo clears them, so booking changes must go through those methods.
Imports Datenmodel.Datenbank
Imports Datenmodel.Stuff.KeyFunktionen
Imports System.Collections.ObjectModel

Namespace GrundDaten

	Public Class Saetze
		Inherits DatenMaster

		Public Property SatzListe As New ObservableDictionary(Of Guid, Satz)

		Public Sub New(Datenmodel As Daten)
			MyBase.New(Datenmodel)
			HauptKlasse = True
			Variablenname = "SatzListe"
			MyType = GetType(Satz)
			_datenArt = UUIDArt.Satz
			' Each key is a Satz property name and each Spalte gives its column name, data type
			' and, for references, the UUIDArt of the target. Property and column names can
			' differ: Name is read from SatzNr, Ertrag from EEW and Vornummer from BasiertAuf.
			Tabelle = New Tabelle(Me, "Satz", "tblSatz", New Dictionary(Of String, Spalte) From _
				{
				{"Id", New Spalte("SatzID", DatenArt.UUID, UUIDArt.Satz)},
				{"Vornummer", New Spalte("BasiertAuf", DatenArt.UUID, UUIDArt.Satz)},
				{"Schlag", New Spalte("SchlagID", DatenArt.UUID, UUIDArt.Schlag, "Id")},
				{"geloescht", New Spalte("", DatenArt.BOOL)},
				{"Name", New Spalte("SatzNr", DatenArt.VARCHAR(50))},
				{"Lage", New Spalte("Lage", DatenArt.VARCHAR(50))},
				{"KW", New Spalte("KW", DatenArt.VARCHAR(5))},
				{"Baumform", New Spalte("Baumform", DatenArt.VARCHAR(10), UUIDArt.Stammdaten)},
				{"SmartKey", New Spalte("", DatenArt.UUID, UUIDArt.SmartSprayKey)},
				{"NutzCode", New Spalte("NutzCode", DatenArt.VARCHAR(10))},
				{"Flaeche", New Spalte("Fläche", DatenArt.DOUBLE_)},
				{"Kronenhoehe", New Spalte("Kronenhöhe", DatenArt.DOUBLE_)},
				{"PflHa", New Spalte("PflHa", DatenArt.INT)},
				{"Pflanzabstand", New Spalte("Pflanzabstand", DatenArt.DOUBLE_)},
				{"Reihenabstand", New Spalte("Reihenabstand", DatenArt.DOUBLE_)},
				{"Faktor", New Spalte("Faktor", DatenArt.DOUBLE_)},
				{"Breite", New Spalte("Breite", DatenArt.DOUBLE_)},
				{"Gasse", New Spalte("Gasse", DatenArt.DOUBLE_)},
				{"AbstandMFR", New Spalte("AbstandMFR", DatenArt.DOUBLE_)},
				{"OffenBoden", New Spalte("OffenBoden", DatenArt.DOUBLE_)},
				{"Wasserfuehrung", New Spalte("Gewässerabstand", DatenArt.INT, UUIDArt.Stammdaten)},
				{"Hoehenlage", New Spalte("Höhenlage", DatenArt.INT)},
				{"Hangneigung", New Spalte("Hangneigung", DatenArt.INT, UUIDArt.Stammdaten)},
				{"Ertrag", New Spalte("EEW", DatenArt.INT)},
				{"AnzahlMFR", New Spalte("AnzahlMFR", DatenArt.INT)},
				{"Art", New Spalte("Art", DatenArt.INT)},
				{"Pflanzjahr", New Spalte("Pflanzjahr", DatenArt.INT)},
				{"QSNummer", New Spalte("", DatenArt.INT)},
				{"Kultur", New Spalte("KulturID", DatenArt.UUID, UUIDArt.Kultur, "Id")},
				{"Vorkultur", New Spalte("Vorkultur", DatenArt.UUID, UUIDArt.Kultur, "Id")},
				{"Sorte", New Spalte("SortenID", DatenArt.UUID, UUIDArt.Sorte, "Id")},
				{"Mutant", New Spalte("MuntantID", DatenArt.UUID, UUIDArt.Klone, "Id")},
				{"Unterlage", New Spalte("UnterlagenID", DatenArt.UUID, UUIDArt.ObstUnterlage, "Id")},
				{"Drainage", New Spalte("Drainage", DatenArt.BOOL)},
				{"Saumstruktur", New Spalte("Saumstruktur", DatenArt.BOOL)},
				{"Aktiv", New Spalte("Aktiv", DatenArt.BOOL)},
				{"Eingenetzt", New Spalte("", DatenArt.BOOL)},
				{"versetzt", New Spalte("", DatenArt.BOOL)},
				{"Verfrueht", New Spalte("Verfrüht", DatenArt.INT, UUIDArt.Stammdaten)},
				{"Zwischenveredelung", New Spalte("", DatenArt.INT, UUIDArt.Stammdaten)},
				{"KulturPause", New Spalte("", DatenArt.INT, UUIDArt.Stammdaten)},
				{"PflanzSystem", New Spalte("", DatenArt.INT, UUIDArt.Stammdaten)},
				{"PflanzgutTyp", New Spalte("", DatenArt.INT, UUIDArt.Stammdaten)},
				{"PflanzgutHerkunft", New Spalte("", DatenArt.INT, UUIDArt.Stammdaten)},
				{"Bewaesserungtechnik", New Spalte("", DatenArt.INT, UUIDArt.Stammdaten)},
				{"Lueftung", New Spalte("", DatenArt.INT, UUIDArt.Stammdaten)},
				{"BeetAbdeckung", New Spalte("", DatenArt.INT, UUIDArt.Stammdaten)},
				{"ZwischenzeilenAbdeckung", New Spalte("", DatenArt.INT, UUIDArt.Stammdaten)},
				{"Vogelschutz", New Spalte("", DatenArt.INT, UUIDArt.Stammdaten)},
				{"PoseidonAuschluss", New Spalte("", DatenArt.BOOL)},
				{"Pflanzenpass", New Spalte("Pflanzenpass", DatenArt.BOOL)},
				{"Unterglas", New Spalte("", DatenArt.BOOL)},
				{"GeoDaten", New Spalte("GeoID", DatenArt.UUID, UUIDArt.GeoDaten, "Id")},
				{"ObstanlagenDaten", New Spalte("", DatenArt.UUID, UUIDArt.ObstanlagenDaten, "Id")}}, False)
		End Sub


		''' <summary>
		''' Runs for each loaded row after the Satz is filled from it. Registering the Satz with its
		''' Schlag here is what makes it visible through Schlag.SatzListe.
		''' </summary>
		Protected Overrides Function ElementIsCreated(o2 As Object, row As DataRow) As Object
			Dim s As Satz = CType(o2, Satz)
			' The older layout needs three fixes. OffenBoden is divided by 100, SmartKey is parsed
			' from text, and a missing Sorte is looked up by name.
			If Tabelle.AccessAlt Then
				s.OffenBoden /= 100
				Dim tmp As String = getDBItem(row, "SmartKey")
				If Not String.IsNullOrWhiteSpace(tmp) Then s.SmartKey = Guid.Parse(tmp)
				If s.Sorte Is Nothing Then
					Dim satzNr As String = getDBItem(row, "SatzNr")
					' The Sorte fallback uses the text before the first "/" of SatzNr; "Gala/2"
					' matches a Sorte named "Gala". The first Sorte with that exact name wins, and
					' if none matches, Sorte stays Nothing.
					Dim teile() As String = satzNr.Split("/")

					For Each Sorte In Datenmodel.Betriebsmittel.Saatgut.SortenListe.Values
						If Sorte.Name = teile(0) Then
							s.Sorte = Sorte
							Exit For
						End If
					Next

				End If
			End If
			' Deleted blocks and blocks without a Schlag are never attached, and they get no
			' default Hangneigung or Wasserfuehrung.
			If s.Schlag IsNot Nothing AndAlso Not s.geloescht Then
				Dim sc As Schlaege.Schlag = CType(Datenmodel.Grunddaten.Schlaege(s.Schlag.Id.Value), Schlaege.Schlag)
				' The first Satz attached to a Schlag creates its list and marks the Schlag as
				' Satzanbau.
				If sc.SatzListe Is Nothing Then
					sc.SatzListe = New ObservableCollection(Of Satz)
					sc.Satzanbau = True
				End If
				' Any entry with the same Id is replaced rather than kept, so loading the same
				' Satz again leaves one entry per Id.
				Dim vorhandenerSatz As Satz = sc.SatzListe.FirstOrDefault(Function(s1) s1.Id = s.Id)

				If vorhandenerSatz IsNot Nothing Then sc.SatzListe.Remove(vorhandenerSatz)
				sc.SatzListe.Add(s)
				' Missing slope and water classes default to the element that GetElement(0)
				' returns from the Stammdaten.
				If s.Hangneigung Is Nothing Then s.Hangneigung = Datenmodel.Stammdaten.Hangneigung.GetElement(0)
				If s.Wasserfuehrung Is Nothing Then s.Wasserfuehrung = Datenmodel.Stammdaten.Wasserfuehrung.GetElement(0)
			End If
			' The GeoDaten polygon is updated for every loaded Satz with GeoDaten, whether or not
			' it is deleted or attached.
			If s.GeoDaten IsNot Nothing Then s.GeoDaten.SetSatzPolypgon()

			Return s
		End Function

		''' <summary>
		''' A block within a Schlag. Most derived values read the parent Schlag's
		''' BuchungsZuordnungen and Duegebedarfsrechnugen and filter them down to this block.
		''' </summary>
		Public Class Satz
			Inherits SchlagSatzMaster


			Public Sub New(P As DatenMaster)
				parent = P
			End Sub
			Protected Overrides Function speichernOverride() As List(Of Query)
				' Saving contributes only the ObstanlagenDaten queries; without ObstanlagenDaten
				' the result is Nothing.
				Return Me.ObstanlagenDaten?.Speichern(False)
			End Function

			Public Property Kultur As Kulturen.Kultur

			Public Overrides Function AngebauteKultur() As Kulturen.Kultur
				Return Kultur
			End Function


			Public Event InfoChanged()

			Public Property Schlag As Schlaege.Schlag

			Public Property Flaeche As Double

			Public Property Aktiv As Boolean = True

			Public Property KW As String

			Public Property Unterlage As Betriebsmittel.ObstUnterlagen.ObstUnterlage

			Public Property Mutant As Betriebsmittel.SortenKlone.SortenKlon

			Public Property Sorte As Betriebsmittel.Sorten.Sorte


			Public Property Kronenhoehe As Double?

			Public Property Pflanzjahr As Integer?

			Public Property PflHa As Integer?


			Public Property Pflanzabstand As Double?

			Public Property Reihenabstand As Double?


			Public Property NutzCode As String

			Public Property Art As Integer

			''' <summary>
			''' Declared without a type, so it holds Object. The BasiertAuf column itself is loaded
			''' into Vornummer.
			''' </summary>
			Public Property BasiertAuf

			Public Property Schutznetz As Integer

			Public Property Geruest As Integer

			Public Property Hoehenlage As Integer?

			Public Property Baumform As Stammdaten.StammdatenMasterString.StammdatenElementString

			Public Property AnzahlMFR As Integer

			Public Property AbstandMFR As Double?

			Public Property Pflanzenpass As Boolean

			Public Property Eingenetzt As Boolean

			Public Property versetzt As Boolean

			Public Property Baumzahl As Integer?

			Public Property SatzCode As String

			Public Property OffenBoden As Double = 0.3

			Public Property Faktor As Double = 1.0

			Public Property Lage As String


			Public Property Hangneigung As Stammdaten.StammdatenMaster.StammdatenElement

			Public Property Wasserfuehrung As Stammdaten.Wasserfuehrungen.Wassserfuehrung


			Public Property KulturPause As Stammdaten.KulturPause.KulturPauseItem

			Public Property Zwischenveredelung As Stammdaten.StammdatenMaster.StammdatenElement


			Public Property PflanzSystem As Stammdaten.StammdatenMaster.StammdatenElement

			Public Property PflanzgutTyp As Stammdaten.StammdatenMaster.StammdatenElement

			Public Property PflanzgutHerkunft As Stammdaten.StammdatenMaster.StammdatenElement


			Public Property Bewaesserungtechnik As Stammdaten.StammdatenMaster.StammdatenElement

			Public Property Lueftung As Stammdaten.StammdatenMaster.StammdatenElement

			Public Property BeetAbdeckung As Stammdaten.StammdatenMaster.StammdatenElement

			Public Property ZwischenzeilenAbdeckung As Stammdaten.StammdatenMaster.StammdatenElement

			Public Property Vogelschutz As Stammdaten.StammdatenMaster.StammdatenElement

			Public Property Saumstruktur As Boolean

			Public Property Drainage As Boolean

			Public Property Breite As Double?

			Public Property Gasse As Double?

			Public Property Vorkultur As Kulturen.Kultur

			Public ReadOnly Property IstVerfrueht As Boolean
				Get
					' A Verfrueht element with Id 0 or below counts as not early.
					Return Verfrueht IsNot Nothing AndAlso Verfrueht.Id > 0
				End Get
			End Property
			Public Property Verfrueht As Stammdaten.StammdatenMaster.StammdatenElement


			Public Property Ertrag As Integer

			Public Property SmartKey As Guid?

			Public Property ErnteRestVKweg As Boolean

			Public Property NminSpät As Boolean

			Public Property Vornummer As Guid?

			Public Property ObstanlagenDaten As ObstanlagenDaten.ObstAnlageData


			''' <summary>
			''' Divides the area per plant (row spacing times plant spacing) into Flaeche times
			''' 10000 and rounds to a whole number. For example, Flaeche 0.5, Reihenabstand 3.5 and
			''' Pflanzabstand 1.0 give 5000 / 3.5 = 1428.57, which becomes 1429. Without both
			''' spacings the result is Nothing.
			''' </summary>
			Public Function AnzahlBäume() As Integer?
				If Reihenabstand.HasValue AndAlso Pflanzabstand.HasValue Then
					Return CInt(Math.Round(Flaeche * 10000 / Reihenabstand.Value / Pflanzabstand.Value, 0))
				Else
					Return Nothing
				End If
			End Function

			''' <summary>
			''' Call this whenever the Schlag's booking assignments change. Clearing both caches
			''' makes the next PSInfo or DuengeInfo read recompute from the bookings, and bound
			''' views are notified through PropertyChanged and InfoChanged.
			''' </summary>
			Friend Sub OnBuchungszuordnungenChanged()
				_PSInfo = Nothing
				_DuengeInfo = Nothing
				OnPropertyChanged("PSInfo")
				OnPropertyChanged("DuengeInfo")
				RaiseEvent InfoChanged()
			End Sub

			Public Overrides ReadOnly Property Löschbar As Boolean
				Get
					' Only displayed bookings assigned to this exact block prevent deletion;
					' Schlag-wide bookings (Satz Nothing) do not count.
					Return Schlag.BuchungsZuordnungen.Values.Where(Function(Z) Z.Satz IsNot Nothing AndAlso Z.Satz.Id = Id AndAlso Z.Anzeigen).Count = 0
				End Get
			End Property

			Public ReadOnly Property MutantSorte As String
				Get
					If Me.Mutant Is Nothing Then
						If Me.Sorte Is Nothing Then
							Return Me.Name
						Else
							Return Me.Sorte.Name
						End If
					Else
						' With a Mutant the text is "Mutant(Sorte)", such as "M1(S1)", or "M1()"
						' when Sorte is missing. Without a Mutant it is the Sorte name, or the
						' block's own Name when Sorte is missing too.
						Return String.Format("{0}({1})", Me.Mutant.Name, Me.Sorte?.Name)
					End If
				End Get
			End Property

			''' <summary>
			''' Caches for PSInfo and DuengeInfo. Nothing means the value is rebuilt on the next
			''' read.
			''' </summary>
			Private _PSinfo As PSInformationen
			Private _DuengeInfo As DuengeInformationen

			Public ReadOnly Property PSInfo As PSInformationen

				Get
					' Built once and then reused until OnBuchungszuordnungenChanged clears it. If
					' an exception shows the message box, the partly filled object stays cached.
					If _PSinfo Is Nothing Then
						_PSinfo = New PSInformationen

						Try
							' The waiting periods are the latest across displayed plant protection
							' bookings for this block or for the whole Schlag.
							_PSinfo.Wartezeit = Schlag.BuchungsZuordnungen.DataCollection.Where(Function(B) (B.Satz Is Nothing OrElse B.Satz.Id = Id) AndAlso B.Anzeigen AndAlso B.Sammelbuchung.Bereich = Buchen.BuchungsBereich.Pflanzenschutz).Max(Function(B) B.Sammelbuchung.WarteZeit)
							_PSinfo.WartezeitF = Schlag.BuchungsZuordnungen.DataCollection.Where(Function(B) (B.Satz Is Nothing OrElse B.Satz.Id = Id) AndAlso B.Anzeigen AndAlso B.Sammelbuchung.Bereich = Buchen.BuchungsBereich.Pflanzenschutz).Max(Function(B) B.Sammelbuchung.WarteZeitF)

							If _PSinfo.Wartezeit.HasValue Then
								' WartezeitAktiv compares against the current time, so a cached
								' value can go stale without any booking change.
								_PSinfo.WartezeitAktiv = _PSinfo.Wartezeit.Value > DateAndTime.Now
							End If


							' Copper is summed per unit of applied area over displayed bookings
							' with Kupfer > 0. KupferMenge starts at 0 only when such a booking
							' exists and otherwise stays without a value.
							For Each B In Schlag.BuchungsZuordnungen.DataCollection.Where(Function(X) (X.Satz Is Nothing OrElse X.Satz.Id = Id) AndAlso X.Anzeigen AndAlso X.Sammelbuchung.Anzeigen AndAlso X.Kupfer > 0)
								If B.Satz Is Nothing Then
									If Not _PSinfo.KupferMenge.HasValue Then _PSinfo.KupferMenge = 0
									If B.Anzeigen Then _PSinfo.KupferMenge += (B.Kupfer / B.Einsatzflaeche)
								Else
									If Not _PSinfo.KupferMenge.HasValue Then _PSinfo.KupferMenge = 0
									If B.Anzeigen Then _PSinfo.KupferMenge += (B.Kupfer / B.Einsatzflaeche)
								End If
							Next

							' Builds one BehandlungsWert per PsMittel across all displayed,
							' non-deleted PsDetail lines of bookings for this block or the whole
							' Schlag.
							For Each Z In Schlag.BuchungsZuordnungen.DataCollection
								If Z.Anzeigen AndAlso Z.Sammelbuchung.Anzeigen AndAlso (Z.Satz Is Nothing OrElse Z.Satz.Id = Id) Then
									For Each D In Z.Sammelbuchung.Details
										If D.geloescht Then Continue For
										Dim PSDetail As Buchen.PsDetail = TryCast(D, Buchen.PsDetail)
										If PSDetail IsNot Nothing Then
											Dim PSMittel = TryCast(D.Mittel, Betriebsmittel.PsMittel)

											If PSMittel IsNot Nothing Then

												If Not _PSinfo.Behandlungen.ContainsKey(PSMittel) Then
													'Erkennung Sprühfenster
													Try
														' The first detail seen for a Mittel sets the
														' maximum number of applications from Ind1. The
														' Mittel's own spray-window (IstSFAuflage)
														' restrictions are collected once, and HatAuflagen
														' is set when any are added.
														Dim max As Integer? = PSDetail?.Ind1?.MaxAnwendung
														Dim B As New PSInformationen.BehandlungsWert With {.Mittel = PSMittel, .MaximalZahl = max}
														_PSinfo.Behandlungen.Add(PSMittel, B)
														For Each A In PSMittel.Auflagen
															If A.PSAuflage.IstSFAuflage AndAlso Not B.Auflagen.Contains(A.PSAuflage) Then
																B.Auflagen.Add(A.PSAuflage)
																_PSinfo.HatAuflagen = True
															End If
														Next
													Catch ex As Exception

													End Try

												End If

												Dim Behandlung As PSInformationen.BehandlungsWert = _PSinfo.Behandlungen(PSMittel)

												If Z.Satz Is Nothing Then
													' Each application counts as the treated share of
													' the area, rounded to two decimals. Treating 1.5 of
													' a 3 ha Schlag adds 0.5; block bookings divide by
													' the Satz area instead.
													Behandlung.Behandlungen += Math.Round(Z.Einsatzflaeche / Z.Schlag.Flaeche, 2)
												Else
													Behandlung.Behandlungen += Math.Round(Z.Einsatzflaeche / Z.Satz.Flaeche, 2)
												End If

												' Datum ends up as the latest application date for
												' the Mittel.
												If Z.Datum > Behandlung.Datum Then Behandlung.Datum = Z.Datum

												' Spray-window restrictions from both indications
												' are merged without duplicates.
												If PSDetail.Ind1 IsNot Nothing Then
													For Each Auflage In PSDetail.Ind1.Auflagen
														If Auflage.PSAuflage.IstSFAuflage AndAlso Not Behandlung.Auflagen.Contains(Auflage.PSAuflage) Then
															Behandlung.Auflagen.Add(Auflage.PSAuflage)
															_PSinfo.HatAuflagen = True
														End If
													Next
												End If
												If PSDetail.Ind2 IsNot Nothing Then
													For Each Auflage In PSDetail.Ind2.Auflagen
														If Auflage.PSAuflage.IstSFAuflage AndAlso Not Behandlung.Auflagen.Contains(Auflage.PSAuflage) Then
															Behandlung.Auflagen.Add(Auflage.PSAuflage)
															_PSinfo.HatAuflagen = True
														End If
													Next
												End If


											End If
										End If
									Next
								End If
							Next

						Catch ex As Exception
							MsgBox(ex.ToString)
						End Try


					End If
					Return _PSinfo
				End Get

			End Property

			Public ReadOnly Property ZeigeBedarf As Boolean
				Get
					If Kultur Is Nothing Then Return False
					' Kultur.Kulturgruppe must be set here, since it is dereferenced for every
					' non-null Kultur.
					If Kultur.Kulturgruppe.KulturKategorie.Key = "O" AndAlso Kultur.Dauerkultur Then
						'Verkaufsobstanlage
						Return False
					Else
						Return True
					End If
				End Get
			End Property

			Public Overrides Sub RefreshDungInfo()
				' Clears only the fertilizer cache and notifies the three dependent bindings.
				' PSInfo is left as it is.
				_DuengeInfo = Nothing
				OnPropertyChanged("AktuelleRechnung")
				OnPropertyChanged("DuengeInfo")
				OnPropertyChanged("DuengeBedarf")
			End Sub


			Public ReadOnly Property BackColor As Windows.Media.SolidColorBrush
				Get
					Return Nothing
				End Get
			End Property

			Public ReadOnly Property AktuelleRechnung As DungBedarfswerte.DuengeBedarf
				Get
					Return GetAktuelleRechnung()
				End Get
			End Property

			''' <summary>
			''' Without Kultur, it counts as a single demand value. With several demand values,
			''' every displayed calculation for this block with BedarfsArt Id above 0 is summed, and
			''' the current calculation is added once more only if it was not already part of that
			''' sum.
			''' </summary>
			Public Function GetAktuelleRechnung() As DungBedarfswerte.DuengeBedarf
				If Schlag Is Nothing Then Return Nothing

				If Kultur?.MehrereBedarfswerte Then

					Dim Query = Schlag.Duegebedarfsrechnugen.Where(Function(R) R.Satz IsNot Nothing AndAlso R.Satz.Id = Id AndAlso R.Anzeigen).OrderByDescending(Function(R) R.Datum)
					Dim aktuelle As DungBedarfswerte.DuengeBedarf = Query.FirstOrDefault
					If aktuelle Is Nothing Then aktuelle = Schlag.Duegebedarfsrechnugen.Where(Function(R) R.Anzeigen).OrderByDescending(Function(R) R.Datum).FirstOrDefault
					Dim aktuelleEnthalten As Boolean
					' The nutrient sums start at 0 so nullable additions give numbers. NBedarf100
					' and Datum start at their type defaults.
					Dim erg As New DungBedarfswerte.DuengeBedarf(Nothing) With {.Schlag = Schlag, .Satz = Me, .PBedarf = 0, .KBedarf = 0, .MgBedarf = 0, .AbfuhrK = 0, .AbfuhrP = 0, .AbfuhrMg = 0}
					With erg

						For Each R In Schlag.Duegebedarfsrechnugen.Where(Function(B) B.Satz IsNot Nothing AndAlso B.Satz.Id = Id AndAlso B.Anzeigen AndAlso B.BedarfsArt IsNot Nothing AndAlso B.BedarfsArt.Id > 0)
							If R Is aktuelle Then
								aktuelleEnthalten = True
							End If
							.NBedarf100 += R.NBedarf100
							If R.PBedarf.HasValue Then .PBedarf += R.PBedarf
							If R.KBedarf.HasValue Then .KBedarf += R.KBedarf
							If R.MgBedarf.HasValue Then .MgBedarf += R.MgBedarf

							If R.AbfuhrP.HasValue Then .AbfuhrP += R.AbfuhrP
							If R.AbfuhrK.HasValue Then .AbfuhrK += R.AbfuhrK
							If R.AbfuhrMg.HasValue Then .AbfuhrMg += R.AbfuhrMg

							' Reduzierung is taken from the last calculation iterated, while Nmin
							' comes from the newest one.
							.Reduzierung = R.Reduzierung
							If R.Datum > .Datum Then
								.Datum = R.Datum
								.Nmin = R.Nmin
							End If


						Next
						If Not aktuelleEnthalten AndAlso aktuelle IsNot Nothing Then
							.NBedarf100 += aktuelle.NBedarf100
							If aktuelle.PBedarf.HasValue Then .PBedarf += aktuelle.PBedarf
							If aktuelle.KBedarf.HasValue Then .KBedarf += aktuelle.KBedarf
							If aktuelle.MgBedarf.HasValue Then .MgBedarf += aktuelle.MgBedarf

							If aktuelle.AbfuhrP.HasValue Then .AbfuhrP += aktuelle.AbfuhrP
							If aktuelle.AbfuhrK.HasValue Then .AbfuhrK += aktuelle.AbfuhrK
							If aktuelle.AbfuhrMg.HasValue Then .AbfuhrMg += aktuelle.AbfuhrMg

							.Reduzierung = aktuelle.Reduzierung

							.Nmin = aktuelle.Nmin

							.Datum = aktuelle.Datum
						End If
					End With
					' If any absolute sum of N, P or K exceeds 1000, no calculation is returned at
					' all.
					If Math.Abs(erg.NBedarf100) > 1000 OrElse (erg.PBedarf IsNot Nothing AndAlso Math.Abs(erg.PBedarf.Value) > 1000) OrElse (erg.KBedarf IsNot Nothing AndAlso Math.Abs(erg.KBedarf.Value) > 1000) Then
						Return Nothing
					Else
						' The sum must be positive. With N 0, P 0 and K 0 the result is Nothing,
						' which DuengeBedarf shows as "?".
						If erg.NBedarf100 + erg.PBedarf + erg.KBedarf > 0 Then
							Return erg
						Else
							Return Nothing
						End If
					End If
				Else
					' This branch returns the newest displayed calculation assigned to this block,
					' with no fallback to Schlag-wide calculations.
					Dim Query = Schlag.Duegebedarfsrechnugen.Where(Function(R) R.Satz IsNot Nothing AndAlso R.Satz.Id = Id AndAlso R.Anzeigen).OrderByDescending(Function(R) R.Datum)
					Return Query.FirstOrDefault
				End If
			End Function

			''' <summary>
			''' Builds a new display value on every read. Yellow "?" means no calculation. Green
			''' shows NBedarf with an Nmin value and orange shows it without one. Red "??" means a
			''' calculation without NBedarf.
			''' </summary>
			Public ReadOnly Property DuengeBedarf As Schlaege.Schlag.DungeBedInfo
				Get

					Dim erg As New Schlaege.Schlag.DungeBedInfo
					Dim DuengeRechnung As DungBedarfswerte.DuengeBedarf = AktuelleRechnung
					If DuengeRechnung Is Nothing Then
						erg.Background = New Windows.Media.SolidColorBrush(Windows.Media.Colors.LightGoldenrodYellow)
						erg.Farbe = Windows.Media.Colors.LightGoldenrodYellow
						erg.Wert = "?"
					Else
						If DuengeRechnung.NBedarf.HasValue Then
							erg.Wert = DuengeRechnung.NBedarf
							If DuengeRechnung.Nmin.HasValue Then
								erg.Background = New Windows.Media.SolidColorBrush(Windows.Media.Colors.LightGreen)
								erg.Farbe = Windows.Media.Colors.LightGreen
							Else
								erg.Background = New Windows.Media.SolidColorBrush(Windows.Media.Colors.Orange)
								erg.Farbe = Windows.Media.Colors.Orange
							End If
						Else
							erg.Background = New Windows.Media.SolidColorBrush(Windows.Media.Colors.Red)
							erg.Farbe = Windows.Media.Colors.Red
							erg.Wert = "??"
						End If
					End If
					Return erg
				End Get
			End Property

			Public ReadOnly Property DuengeInfo As DuengeInformationen
				Get
					' Only the nutrient totals are cached, and they are limited to booked entries
					' (Ebene 0). The supply classes are refreshed from Schlag.BUwerte on every
					' read.
					If _DuengeInfo Is Nothing Then _DuengeInfo = GetDungInfos(0)
					If Schlag.BUwerte IsNot Nothing AndAlso Schlag.BUwerte.PKlasseAusgabe IsNot Nothing AndAlso Schlag.BUwerte.KKlasseAusgabe IsNot Nothing Then
						_DuengeInfo.VersorgungK = Schlag.BUwerte.KKlasseAusgabe.Id
						_DuengeInfo.VersorgungP = Schlag.BUwerte.PKlasseAusgabe.Id
						' Without an Mg class, VersorgungMg keeps whatever value it already had.
						If Schlag.BUwerte.MgKlasseAusgabe IsNot Nothing Then _DuengeInfo.VersorgungMg = Schlag.BUwerte.MgKlasseAusgabe.Id
					Else
						' Without both P and K classes, all three supply values show "(-)".
						_DuengeInfo.VersorgungK = "(-)"
						_DuengeInfo.VersorgungMg = "(-)"
						_DuengeInfo.VersorgungP = "(-)"
					End If
					Return _DuengeInfo
				End Get
			End Property

			''' <summary>
			''' Ebene 0 counts booked entries, Ebene 1 booked or ordered (Auftrag) ones, and Ebene 2
			''' only planned ones. Any other Ebene leaves both status filters at 0.
			''' </summary>
			Public Function GetDungInfos(Ebene As Integer) As DuengeInformationen
				Dim ersterStatus, zweiterStatus As Integer
				If Ebene = 0 Then
					ersterStatus = Buchen.BuchungsStatus.Gebucht
					zweiterStatus = Buchen.BuchungsStatus.Gebucht
				ElseIf Ebene = 1 Then
					ersterStatus = Buchen.BuchungsStatus.Gebucht
					zweiterStatus = Buchen.BuchungsStatus.Auftrag
				ElseIf Ebene = 2 Then
					ersterStatus = Buchen.BuchungsStatus.Planung
					zweiterStatus = Buchen.BuchungsStatus.Planung
				End If
				Dim erg As New DuengeInformationen
				erg.BedarfsWert = AktuelleRechnung

				Dim Flaeche As Double

				Dim WZ As Date?

				' The first pass sets WZ to the date of the last booking in collection order that
				' has a displayed non-catch-crop BeDetail. The second pass uses WZ to decide which
				' farm manure bookings belong to the catch crop.
				For Each Z In Schlag.BuchungsZuordnungen.DataCollection
					' Bookings for this block and Schlag-wide bookings (Satz Nothing) both count.
					If Z.Anzeigen AndAlso Z.Sammelbuchung.Anzeigen AndAlso (Z.Sammelbuchung.Status = ersterStatus Or Z.Sammelbuchung.Status = zweiterStatus) AndAlso (Z.Satz Is Me Or Z.Satz Is Nothing) Then
						For Each D In Z.Sammelbuchung.Details
							Dim BeDetail As Buchen.BeDetail = TryCast(D, Buchen.BeDetail)
							If BeDetail IsNot Nothing AndAlso BeDetail.Anzeigen Then
								If Not BeDetail.IstZwischenfrucht Then WZ = Z.Datum
							End If
						Next
					End If
				Next

				For Each Z In Schlag.BuchungsZuordnungen.DataCollection
					If Z.Anzeigen AndAlso Z.Sammelbuchung.Anzeigen AndAlso (Z.Sammelbuchung.Status = ersterStatus Or Z.Sammelbuchung.Status = zweiterStatus) AndAlso (Z.Satz Is Me Or Z.Satz Is Nothing) Then
						For Each D In Z.Sammelbuchung.Details
							' Schlag-wide bookings are spread over the whole Schlag area and block
							' bookings over the Satz area. This keeps the totals per unit of this
							' block's area.
							If Z.Satz Is Nothing Then
								Flaeche = Z.Schlag.Flaeche
							Else
								Flaeche = Me.Flaeche
							End If
							If D.Anzeigen Then
								Dim MD As Betriebsmittel.MineralDuenger = TryCast(D.Mittel, Betriebsmittel.MineralDuenger)
								If MD IsNot Nothing Then
									' Mineral fertilizer content times quantity is scaled by the
									' applied share of the area, divided by 100 and multiplied by
									' Z.Faktor. For example, NGehalt 27, GrundMenge 200,
									' Einsatzflaeche 2, Flaeche 4 and Faktor 1 give 27 × 200 × 2 /
									' 4 / 100 = 27.
									erg.MdN += MD.NGehalt * D.GrundMenge * Z.Einsatzflaeche / Flaeche / 100 * Z.Faktor
									erg.MdNwirk += MD.NGehalt * D.GrundMenge * MD.NWirksamkeit * Z.Einsatzflaeche / Flaeche / 100 * Z.Faktor
									erg.MdP += MD.PGehalt * D.GrundMenge * Z.Einsatzflaeche / Flaeche / 100 * Z.Faktor
									erg.MdK += MD.KGehalt * D.GrundMenge * Z.Einsatzflaeche / Flaeche / 100 * Z.Faktor
									erg.MdMg += MD.MgGehalt * D.GrundMenge * Z.Einsatzflaeche / Flaeche / 100 * Z.Faktor
								Else
									Dim WD As Betriebsmittel.WirtschaftsDuenger = TryCast(D.Mittel, Betriebsmittel.WirtschaftsDuenger)
									' ZuZwischenfrucht is reset and recomputed on the shared
									' booking object itself on every call, so it reflects the
									' status filter of the last call.
									Z.ZuZwischenfrucht = False
									' Applications before October of the year before harvest, on a
									' field with a catch crop, enter the totals only when a
									' non-catch-crop booking within 20 days clears the flag.
									If Z.Datum.Month < 10 AndAlso Z.Datum.Year = Schlag.Erntejahr - 1 AndAlso Schlag.ZwischenfruchtAnbau Then
										Z.ZuZwischenfrucht = True
										If WZ.HasValue Then
											If Math.Abs(DateAndTime.DateDiff(DateInterval.Day, Z.Datum, WZ.Value)) < 20 Then Z.ZuZwischenfrucht = False
										End If
									End If
									If Not Z.ZuZwischenfrucht Then
										If WD IsNot Nothing Then
											erg.WdNges += WD.NGehalt * D.GrundMenge * Z.Einsatzflaeche / Flaeche * Z.Faktor / 1000
											' Effective N depends on the crop category key and the
											' application year. Farm manure amounts are divided by
											' 1000 instead of 100.
											erg.WdNver += WD.Nwirksam(Kultur?.Kulturgruppe.KulturKategorie.Key, Z.Datum.Year) * D.GrundMenge * Z.Einsatzflaeche / Flaeche * Z.Faktor / 1000
											erg.WdP += WD.PGehalt * D.GrundMenge * Z.Einsatzflaeche / Flaeche * Z.Faktor / 1000
											erg.WdK += WD.KGehalt * D.GrundMenge * Z.Einsatzflaeche / Flaeche * Z.Faktor / 1000
											erg.WdMg += WD.MgGehalt * D.GrundMenge * Z.Einsatzflaeche / Flaeche * Z.Faktor / 1000
										End If
									End If
								End If
							End If
						Next
					End If
				Next
				Return erg
			End Function

			Public ReadOnly Property BestellBeginn As Date?
				Get
					' Only order (Bestellung) bookings assigned to exactly this Satz count; with
					' none, the Schlag's BestellBeginn is used. Otherwise the earliest booking
					' date is returned.
					If Schlag.BuchungsZuordnungen.Values.Where(Function(B) B.Anzeigen AndAlso B.Satz Is Me AndAlso B.Sammelbuchung.Bereich = Buchen.BuchungsBereich.Bestellung).Count = 0 Then
						Return Schlag.BestellBeginn
					Else
						Return Schlag.BuchungsZuordnungen.Values.Where(Function(B) B.Anzeigen AndAlso B.Satz Is Me AndAlso B.Sammelbuchung.Bereich = Buchen.BuchungsBereich.Bestellung).Min(Function(B) B.Datum)
					End If
				End Get
			End Property

			Public ReadOnly Property ErsteBodenbearbeitung As Date?
				Get
					' Uses the same rule as BestellBeginn, applied to mechanical bookings and the
					' Schlag's ErsteBodenbearbeitung.
					If Schlag.BuchungsZuordnungen.Values.Where(Function(B) B.Anzeigen AndAlso B.Satz Is Me AndAlso B.Sammelbuchung.Bereich = Buchen.BuchungsBereich.Mechanisch).Count = 0 Then
						Return Schlag.ErsteBodenbearbeitung
					Else
						Return Schlag.BuchungsZuordnungen.Values.Where(Function(B) B.Anzeigen AndAlso B.Satz Is Me AndAlso B.Sammelbuchung.Bereich = Buchen.BuchungsBereich.Mechanisch).Min(Function(B) B.Datum)
					End If
				End Get
			End Property

			Public Overrides Function IstHofstelle() As Boolean
				Return False
			End Function
		End Class

	End Class

End Namespace
