' Loads, normalises and saves collective bookings (Sammelbuchung) for the data model. The
' inherited DatenMaster machinery does the actual reading and writing, guided by the table mapping
' built in the constructor. createElement adds a path for the old Access layout, where several
' rows with the same SammelID are merged into one booking and each row adds a BuchungsZuordnung.
' ElementIsCreated repairs ids and status after creation, and UpdateElement links auto-documented
' bookings to their tracking sequence. writeAllToDatabase saves the bookings first, then recreates
' the detail tables and fills them in one batch.
Imports Datenmodel.Datenbank
Imports Datenmodel.Stuff
Namespace Buchen
	Public Class SammelBuchungen
		Inherits DatenMaster

		Public Property SammelbuchungsListe As New ObservableDictionary(Of Guid, Sammelbuchung)
		''' <summary>
		''' Not assigned in this class; it must be set before createElement reads old Access rows,
		''' since every such row builds its Zuordnung through it.
		''' </summary>
		Public BuchungsZuordnungen As BuchungsZuordnungen


		Public Sub New(Datenmodel As Daten)
			MyBase.New(Datenmodel)
			HauptKlasse = True
			Variablenname = "SammelbuchungsListe"
			MyType = GetType(Sammelbuchung)
			_datenArt = KeyFunktionen.UUIDArt.Sammelbuchung


			' Maps each property name to a column: the Access column name, the data type and, for
			' keys, the UUID kind and the referenced property.
			Tabelle = New Tabelle(Me, "Sammelbuchung", "tblBasis", New Dictionary(Of String, Spalte) From {
							 {"Id", New Spalte("SammelID", DatenArt.UUID, KeyFunktionen.UUIDArt.Sammelbuchung, Nothing)},
							{"Name", New Spalte("", DatenArt.VARCHAR(50))},
							{"Mitarbeiter", New Spalte("MA", DatenArt.UUID, KeyFunktionen.UUIDArt.Mitarbeiter, "Id")},
			 {"MaschinenKombi", New Spalte("MaKb", DatenArt.UUID, KeyFunktionen.UUIDArt.MaschinenKombi, "Id")},
			{"Taetigkeit", New Spalte("Tätigkeit", DatenArt.UUID, KeyFunktionen.UUIDArt.Arbeitsgang, "Id")},
			 {"VorlageKulturgruppe", New Spalte("", DatenArt.UUID, KeyFunktionen.UUIDArt.KulturGruppe, "Id")},
			{"IsoXmlBuchungsInfo", New Spalte("", DatenArt.UUID, KeyFunktionen.UUIDArt.IsoXmlBuchungsInfo, "Id")},
			{"Status", New Spalte("Status", DatenArt.INT)},
			{"BuchungsHerkunft", New Spalte("", DatenArt.INT)},
				 {"Bereich", New Spalte("Breich", DatenArt.INT)},
			{"KostenZuordnung", New Spalte("Zuordnen", DatenArt.INT)},
			 {"EC", New Spalte("EC", DatenArt.VARCHAR(5))},
			{"KostenLU", New Spalte("Kosten", DatenArt.DOUBLE_)},
			{"Zweck", New Spalte("Zweck", DatenArt.INT)},
			{"HelferStunden", New Spalte("HelferStunden", DatenArt.DOUBLE_)},
			{"HelferLohn", New Spalte("HelferLohn", DatenArt.DOUBLE_)},
			{"GesamtDauer", New Spalte("", DatenArt.DOUBLE_)},
			{"Kommentar", New Spalte("", DatenArt.LONGTEXT)}
		 })
		End Sub

		Public Overrides Function Init() As Boolean
			If Not MyBase.Init() Then Return False

			' Old Access databases also need the Kommentare loader initialised, and only after the
			' base Init has succeeded.
			If Tabelle.DatenbankArt = DatenbankArt.AccessAlt Then
				Dim kk As New Kommentare(Datenmodel)
				kk.Init()
			End If
			Return True

		End Function



		Public Overrides Function createElement(o As Object, row As DataRow) As Object

			' When an element with this id is already known, its VerbundBuchungen are carried over
			' to the incoming object before it is rebuilt.
			If SammelbuchungsListe.ContainsKey(o.Id) Then
				Dim s = SammelbuchungsListe(o.ID)
				o.VerbundBuchungen = s.VerbundBuchungen

			End If

			' Every layout except old Access is handled entirely by the base class; the rest of
			' the method deals with one row per Zuordnung.
			If Not Tabelle.AccessAlt Then
				Return MyBase.createElement(o, row)
			End If
			Dim status = getDBItem(row, "Status")

			Dim geloescht As Boolean
			If IsNumeric(status) AndAlso status = -1 Then
				o.geloescht = True
			Else : geloescht = True
			End If

			Dim BasisID = getDBItem(row, "BasisID")
			' Rows whose BasisID is above 90000000 are marked as Autodokumentation bookings.
			If BasisID > 90000000 Then
				o.BuchungsHerkunft = Buchungsherkuenfte.Autodokumentation
			End If

			Dim id = KeyFunktionen.GetUUIDfromValue(Tabelle.spalten("Id").UUIDArt, getDBItem(row, Tabelle.spalten("Id").AccessName, Tabelle.spalten("Id").type))

			' The first row with a given SammelID creates the booking, and later rows with the
			' same id reuse it. Three rows sharing one SammelID therefore give one Sammelbuchung
			' holding three Zuordnungen.
			If Not SammelbuchungsListe.ContainsKey(id) Then

				o = MyBase.createElement(o, row)
			Else
				o = SammelbuchungsListe(id)
				If geloescht Then o.geloescht = False
			End If

			If getDBItem(row, "MaKB") = 3 Then
				o.MaschinenKombi = Datenmodel.Grunddaten.MaschinenKombinationen(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.MaschinenKombi, 2))
			End If

			Dim b = New BuchungsZuordnung(BuchungsZuordnungen)

			b = BuchungsZuordnungen.createElement(b, row)
			' If the Zuordnung cannot be built from the row, the caller gets Nothing for the whole
			' row.
			If b Is Nothing Then Return Nothing

			o.Zuordnungen.Add(b)
			b.Sammelbuchung = o

			If Not o.IsoXmlBuchungsInfo Is Nothing Then
				o.IsoXmlBuchungsInfo.SammelBuchungsListe.Add(o)

			End If

			Return o

		End Function
		Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object
			' An id equal to the key made from value 1, an empty key or no id at all is replaced
			' by a fresh id, and Insert is cleared.
			If o.Id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Sammelbuchung, 1) Then
				o.CreateNewId()
				o.Insert = False
			End If

			If o.Id = KeyFunktionen.GetEMPTYUUID(KeyFunktionen.UUIDArt.Sammelbuchung) Or o.Id Is Nothing Then
				o.CreateNewId()
				o.Insert = False
			End If
			' A status of -1 is stored as 0.
			If o.Status = -1 Then o.Status = 0
			Return o
		End Function


		Public Overrides Sub writeAllToDatabase(DatenbankArt As Datenbank.DatenbankArt)
			MyBase.writeAllToDatabase(DatenbankArt)

			Dim t As Datenbank.Tabelle

			' Each detail table takes this table's database kind before createOrDrop, so the
			' tables exist before the inserts below run.
			t = BEDetails.Instance(Datenmodel).Tabelle
			t.DatenbankArt = Tabelle.DatenbankArt
			t.createOrDrop()

			t = ArtenGLDetails.Instance(Datenmodel).Tabelle
			t.DatenbankArt = Tabelle.DatenbankArt
			t.createOrDrop()

			t = BeratungsDetails.Instance(Datenmodel).Tabelle
			t.DatenbankArt = Tabelle.DatenbankArt
			t.createOrDrop()

			t = ERDetails.Instance(Datenmodel).Tabelle
			t.DatenbankArt = Tabelle.DatenbankArt
			t.createOrDrop()

			t = KoDetails.Instance(Datenmodel).Tabelle
			t.DatenbankArt = Tabelle.DatenbankArt
			t.createOrDrop()

			t = MDDetails.Instance(Datenmodel).Tabelle
			t.DatenbankArt = Tabelle.DatenbankArt
			t.createOrDrop()

			t = NminDetails.Instance(Datenmodel).Tabelle
			t.DatenbankArt = Tabelle.DatenbankArt
			t.createOrDrop()

			t = PSDetails.Instance(Datenmodel).Tabelle
			t.DatenbankArt = Tabelle.DatenbankArt
			t.createOrDrop()

			t = PSRahmenDetails.Instance(Datenmodel).Tabelle
			t.DatenbankArt = Tabelle.DatenbankArt
			t.createOrDrop()

			t = WADetails.Instance(Datenmodel).Tabelle
			t.DatenbankArt = Tabelle.DatenbankArt
			t.createOrDrop()

			t = WDDetails.Instance(Datenmodel).Tabelle
			t.DatenbankArt = Tabelle.DatenbankArt
			t.createOrDrop()

			t = WeideDetails.Instance(Datenmodel).Tabelle
			t.DatenbankArt = Tabelle.DatenbankArt
			t.createOrDrop()

			t = SonstigeDetails.Instance(Datenmodel).Tabelle
			t.DatenbankArt = Tabelle.DatenbankArt
			t.createOrDrop()

			Dim q As New List(Of Query)


			' Insert queries for every detail of every loaded booking are gathered into a single
			' list and sent in one Query call.
			For Each a In MapObject.values
				For i = 0 To a.Details.count - 1
					q.Add(a.Details(i).InsertQuery)
				Next
			Next

			Datenmodel.Query(q, True)

		End Sub

		Friend Overrides Sub UpdateElement(o As Object)

			Dim s As Sammelbuchung = o
			If s.BuchungsHerkunft = Buchungsherkuenfte.Autodokumentation Then

				' Only the first sequence whose Sammelbuchung id matches is linked. Sequences
				' without a Sammelbuchung give Nothing through ?. and never match.
				For Each ts As TrackingSequenzen.TrackingSequenz In Datenmodel.Buchungen.TrackingSequenzen.SequenzListe.Values
					If ts.Sammelbuchung?.Id = s.Id Then s.TrackingSequenz = ts : Exit For
				Next

			End If

		End Sub
	End Class


End Namespace
