''' <summary>
''' Builds a work-order PDF for one collective booking: create draws a header with worker, date,
''' activity and machines, then a box of booking details, then for crop protection a box of hazard
''' pictograms and restrictions, then a table of the assigned fields, and ends with speichern. Every
''' block draws at the inherited cursor Me.x/Me.y and advances it, so the blocks must run in this
''' order. Early loops gather area totals, the area-weighted factor, the carrier rate and the tank
''' split, and the later tables depend on them. GefahrenBild turns a hazard class into an image for
''' the pictogram row.
''' </summary>
Public Class AuftragsBlatt
	Inherits MasterPDF
	Public Sub New(Dateiname As String)
		MyBase.New
		Me.init(Dateiname, False)

	End Sub
	''' <summary>
	''' Booking being printed; it is set at the start of create and read throughout it.
	''' </summary>
	Private sammenbuchung As Datenmodel.Buchen.Sammelbuchung
	''' <summary>
	''' Farm of the first assignment; create stops early when it is Nothing.
	''' </summary>
	Private betrieb As Datenmodel.GrundDaten.Betriebe.Betrieb
	''' <summary>
	''' Returns whatever speichern returns; when the first assignment has no field or farm, only the
	''' freshly created empty page is saved.
	''' </summary>
	Public Function create(buchung As Datenmodel.Buchen.Sammelbuchung) As String
		Me.sammenbuchung = buchung

		Me.createPage()
		' The ?. operators guard only against Nothing; First throws when Zuordnungen exists but is
		' empty.
		Dim ersteZuordnung As Datenmodel.Buchen.BuchungsZuordnung = sammenbuchung?.Zuordnungen?.First
		betrieb = ersteZuordnung?.Schlag?.Betrieb
		If betrieb Is Nothing Then Return Me.speichern()
		Me.x = xStart
		Me.y += 20

		Me.drawString("Arbeitsauftrag:", H1)
		Me.drawString(buchung.Mitarbeiter?.Name, Me.x + 100, Me.y, H1)

		' The date is right-aligned 84 pt in from the page edge, on the same line as the worker
		' name.
		Me.drawDatum(ersteZuordnung?.Datum, False, Me.page.Width.Point - 20 - 64, Me.y, H1)

		Me.y += Me.H1.Height + 7
		' Activities of area "U" print no activity line.
		If buchung.Taetigkeit?.Bereich <> "U" Then Me.drawString(buchung.Taetigkeit?.Name, H1)
		' Own machines are listed one per line, right-aligned 20 pt from the edge; for service
		' providers, hand work or no combination, the else branch prints only the combination
		' name.
		If Not buchung.MaschinenKombi Is Nothing AndAlso Not buchung.MaschinenKombi.Dienstleister AndAlso Not buchung.MaschinenKombi.Handarbeit Then
			'hier kann es auch mal mehrere geben
			For Each cb As Datenmodel.GrundDaten.MaschinenEinsaetze.MaschinenEinsatz In buchung.MaschinenKombi.MaschinenEinsatzListe
				If cb.geloescht Then Continue For
				Dim mtxt As String = cb.Maschine?.Name
				Me.drawString(mtxt, page.Width.Point - 20 - getTextlaenge(mtxt, H1), Me.y, H1)
				If cb.Maschine?.DuesenListe IsNot Nothing AndAlso cb.Maschine.DuesenListe.Count > 0 Then
					Dim dt As Datenmodel.Buchen.PSRahmenDetail
					' Exit For stops after the first non-deleted PSRahmenDetail, even when its
					' nozzle is empty or not on this machine.
					For Each det As Datenmodel.Buchen.BuchungsDetailElementMaster In buchung.Details
						dt = TryCast(det, Datenmodel.Buchen.PSRahmenDetail)
						'die erste PSRahmenSpritzung steht für alle
						If Not dt Is Nothing AndAlso Not dt.geloescht Then
							If dt.Duesen <> Guid.Empty Then
								Dim duese As Datenmodel.GrundDaten.SpritzDuesen.SpritzDuese = cb.Maschine.DuesenListe.FirstOrDefault(Function(D) D.Id = dt.Duesen)
								If Not duese Is Nothing Then
									' The nozzle name sits 4 pt left of the machine name, 3 pt
									' lower in the smaller font.
									Me.drawString(duese.Name, page.Width.Point - 20 - getTextlaenge(mtxt, H1) - getTextlaenge(duese.Name, H2) - 4, Me.y + 3, H2)
								End If
							End If
							Exit For
						End If
					Next
				End If
				Me.y += H1.Height - 3
			Next
		Else
			Me.drawString(buchung.MaschinenKombi?.Name, page.Width.Point - 20 - getTextlaenge(buchung.MaschinenKombi?.Name, H1), Me.y, H1)
			Me.y += H1.Height
		End If
		Me.y += 20


		' These sums cover only non-deleted assignments; satz records whether any assignment has a
		' Satz, which adds a column to the field table.
		Dim anzS As Integer = 0		'für das Auftragsblatt
		Dim anzFM As Double = 0		'für das Auftragsblatt
		Dim menfm As Double = 0
		Dim max As Integer = 37
		Dim satz As Boolean = False
		For Each cb As Datenmodel.Buchen.BuchungsZuordnung In sammenbuchung.Zuordnungen
			If cb.geloescht Then Continue For
			anzS += 1
			anzFM += cb.Einsatzflaeche
			menfm += cb.Einsatzflaeche * cb.Faktor
			Dim tl As Double = getTextlaenge(If(cb.Schlag?.Name Is Nothing, "", cb.Schlag.Name), H2)
			If tl > max Then max = tl
			If Not cb.Satz Is Nothing Then satz = True
		Next
		max = max + 15

		' This is the area-weighted mean factor. Example: 2 ha at 1 and 3 ha at 0.5 give menfm
		' 3.5, anzFM 5 and faktor 0.7.
		Dim faktor As Double = menfm / anzFM

		Dim anzDetail As Integer
		Dim mengeRahmen As Double
		Dim menge10 As Double
		Dim anzMaxSpritz As Double
		Dim mengeLetzte As Double
		' When several non-deleted PSRahmen details exist, the last one's Menge becomes the
		' carrier rate.
		For Each det As Datenmodel.Buchen.BuchungsDetailElementMaster In buchung.Details
			If Not det.geloescht Then anzDetail += 1
			If det.Bereich = Datenmodel.Buchen.BuchungsBereich.PSRahmen AndAlso Not det.geloescht Then
				mengeRahmen = det.Menge
			End If
		Next

		Dim letzte As Double? = Nothing
		Dim anderemenge As Boolean = False
		Dim einhLetzte As String = ""
		Dim psRahmen As Boolean = sammenbuchung.Bereich = Datenmodel.Buchen.BuchungsBereich.Pflanzenschutz
		If psRahmen Then
			Dim behaelterinhalt As Double
			' The tank size comes from the first machine of type Id 6 with a positive capacity;
			' without such a machine the tank-split columns are dropped.
			For Each cb As Datenmodel.GrundDaten.MaschinenEinsaetze.MaschinenEinsatz In If(sammenbuchung.MaschinenKombi?.MaschinenEinsatzListe, New List(Of Datenmodel.GrundDaten.MaschinenEinsaetze.MaschinenEinsatz))
				If cb.Maschine IsNot Nothing AndAlso cb.Maschine?.MaschinenTyp.Id = 6 AndAlso cb.Maschine.Behaelterinhalt > 0 Then
					behaelterinhalt = cb.Maschine.Behaelterinhalt
					Exit For
				End If
			Next
			' If no PSRahmen detail exists, mengeRahmen is 0, so gesFL, anzMaxSpritz and
			' fmLetzte are all 0 and neither division below runs.
			If behaelterinhalt = 0 Then

				psRahmen = False

			Else
				'MaxSpritz Aufteilung
				Dim gesFL As Double = mengeRahmen * anzFM * faktor
				' The \ operator converts both operands to Long before dividing, so fractional
				' values are rounded first.
				anzMaxSpritz = gesFL \ behaelterinhalt

				Dim fmLetzte As Double = gesFL Mod behaelterinhalt


				If anzMaxSpritz > 0 Then menge10 = behaelterinhalt / mengeRahmen

				If fmLetzte > 0 Then mengeLetzte = fmLetzte / mengeRahmen

			End If

		End If

		If anzDetail > 0 Then

			' The box height fits the header row plus one row per non-deleted detail.
			Me.gfx.DrawRoundedRectangle(Me.penBlack, New PdfSharp.Drawing.XRect(Me.x, Me.y - 5, Me.page.Width.Point - 20 - Me.x, (anzDetail + 1) * H2.Height + 10), New PdfSharp.Drawing.XSize(5, 5))
			Me.drawString("Detail", Me.x + 7, Me.y, H2)
			' With the tank split, the rate column moves left from 400 to 300 to make room for the
			' full-tank and last-tank columns.
			Me.drawString("Menge", Me.x + If(psRahmen, 300, 400), Me.y, True, H2)
			If psRahmen Then
				If anzMaxSpritz > 0 Then
					Me.drawString(String.Format("{0} x volle Spritze", anzMaxSpritz), Me.x + 385, Me.y, True, H2)
				End If
				Me.drawString("Letzte Spritze", Me.x + 450, Me.y, True, H2)

			End If
			Me.drawString("Gesamtmenge", Me.x + 520, Me.y, True, H2)
			Me.y += H2.Height
			For Each bd As Datenmodel.Buchen.BuchungsDetailElementMaster In sammenbuchung.Details
				If bd.geloescht Then Continue For
				Dim det As New Schlagkarte.BuchungsDetail(ersteZuordnung, bd, Me)

				Me.drawString(det.bereich, Me.x + 7, Me.y, H2, det.brush)
				Me.drawString(bd.Mittel.Name, Me.x + 100, Me.y, 235, False, H2)
				Dim tx As String = If(bd.Mittel?.DosierEH?.Name Is Nothing, "?", bd.Mittel.DosierEH.Name)
				' Control details show their rate in %, all others in dosing unit per ha; the unit
				' falls back to "?" when the product has none.
				Dim p As String = " " & If(bd.Bereich = Datenmodel.Buchen.BuchungsBereich.Kontrolle, "%", tx & "/ha")
				Dim m As Double? = 1
				' Control details named "kc stadium…" get no rate. Other control rates are
				' shown in %.
				If bd.Bereich <> Datenmodel.Buchen.BuchungsBereich.Kontrolle OrElse Not bd.Mittel.Name.ToLower.StartsWith("kc stadium") Then
					Me.drawString(Global.Datenmodel.Stuff.Stuff.round(bd.Menge, 3) & p, Me.x + If(psRahmen, 300, 400), Me.y, True, H2)
				End If
				If psRahmen Then
					' Per-tank amounts scale the rate by the area one tank covers; in the example
					' above, a product at 2 per ha needs 4 per full tank and 2 for the last.
					If menge10 > 0 Then Me.drawString(Global.Datenmodel.Stuff.Stuff.round(bd.Menge * menge10, 3) & " " & tx, Me.x + 380, Me.y, True, H2)
					Me.drawString(Global.Datenmodel.Stuff.Stuff.round(bd.Menge * mengeLetzte, 3) & " " & tx, Me.x + 450, Me.y, True, H2)
				End If
				' The total is area × rate × mean factor. Controls have no total.
				If bd.Bereich <> Datenmodel.Buchen.BuchungsBereich.Kontrolle Then Me.drawString(Global.Datenmodel.Stuff.Stuff.round(anzFM * bd.Menge * faktor, 3) & " " & tx, Me.x + 520, Me.y, True, H2)

				Me.y += H2.Height
				' A detail whose area matches the booking's main area is the carrier, and its rate
				' drives the per-field amounts; a second match sets anderemenge.
				If (sammenbuchung.Bereich = Datenmodel.Buchen.BuchungsBereich.PSRahmendetail AndAlso bd.Bereich = Datenmodel.Buchen.BuchungsBereich.PSRahmendetail) OrElse
					(sammenbuchung.Bereich = Datenmodel.Buchen.BuchungsBereich.Pflanzenschutz AndAlso bd.Bereich = Datenmodel.Buchen.BuchungsBereich.PSRahmen) OrElse
					(sammenbuchung.Bereich = Datenmodel.Buchen.BuchungsBereich.Pflanznahrung AndAlso bd.Bereich = Datenmodel.Buchen.BuchungsBereich.Pflanznahrung) OrElse
					(sammenbuchung.Bereich = Datenmodel.Buchen.BuchungsBereich.Behälterspülung AndAlso bd.Bereich = Datenmodel.Buchen.BuchungsBereich.Behälterspülung) Then
					If letzte.HasValue Then anderemenge = True
					letzte = bd.Menge
					einhLetzte = tx
				End If
			Next

		End If

		If sammenbuchung.Bereich = Datenmodel.Buchen.BuchungsBereich.Pflanzenschutz Then
			' Hazard classes are gathered without duplicates. Restrictions are split by StartKey
			' into SF, NB and the rest, and keyed by IDkurz, so a restriction repeated across
			' products yields one entry.
			Dim gef As New List(Of Datenmodel.Stammdaten.GefahrenKlassen.GefahrenKlasse)
			Dim auflagenSF As New Dictionary(Of String, Datenmodel.Stammdaten.PSAuflagen.PSAuflage)
			Dim auflagen As New Dictionary(Of String, Datenmodel.Stammdaten.PSAuflagen.PSAuflage)
			Dim auflagenNB As New Dictionary(Of String, Datenmodel.Stammdaten.PSAuflagen.PSAuflage)
			For Each det As Datenmodel.Buchen.BuchungsDetailElementMaster In sammenbuchung.Details
				Dim ps As Datenmodel.Betriebsmittel.PsMittel = TryCast(det.Mittel, Datenmodel.Betriebsmittel.PsMittel)
				If Not ps Is Nothing AndAlso Not det.geloescht Then
					For Each gkl As Datenmodel.Stammdaten.GefahrenKlassen.GefahrenKlasse In ps.GefahrenSymbole
						If Not gef.Contains(gkl) Then gef.Add(gkl)
					Next
					For Each ak As Datenmodel.Betriebsmittel.PSAuflagenZuordnungen.PSAuflagenZuordnung In ps.Auflagen
						If ak.PSAuflage.StartKey = "SF" Then
							auflagenSF(ak.PSAuflage.IDkurz) = ak.PSAuflage
						ElseIf ak.PSAuflage.StartKey = "NB" Then
							auflagenNB(ak.PSAuflage.IDkurz) = ak.PSAuflage
						Else
							auflagen(ak.PSAuflage.IDkurz) = ak.PSAuflage
						End If
					Next
				End If

				Dim psd As Datenmodel.Buchen.PsDetail = TryCast(det, Datenmodel.Buchen.PsDetail)
				' Restrictions tied to the detail's Ind1 are merged into the same three groups.
				If psd?.Ind1 IsNot Nothing Then
					For Each ak As Datenmodel.Betriebsmittel.PSAuflagenZuordnungen.PSAuflagenZuordnung In psd.Ind1.Auflagen
						If ak.PSAuflage.StartKey = "SF" Then
							auflagenSF(ak.PSAuflage.IDkurz) = ak.PSAuflage
						ElseIf ak.PSAuflage.StartKey = "NB" Then
							auflagenNB(ak.PSAuflage.IDkurz) = ak.PSAuflage
						Else
							auflagen(ak.PSAuflage.IDkurz) = ak.PSAuflage
						End If
					Next

				End If
			Next

			'GefahrenKlassen
			Me.x = xStart
			Me.y += 14
			' A fixed 42 pt box holds one row of 32 pt pictograms spaced 35 pt apart, followed by
			' the restriction text.
			Me.gfx.DrawRoundedRectangle(Me.penBlack, New PdfSharp.Drawing.XRect(Me.x, Me.y - 5, Me.page.Width.Point - 20 - Me.x, 42), New PdfSharp.Drawing.XSize(5, 5))
			Me.x += 7
			For Each gkl As Datenmodel.Stammdaten.GefahrenKlassen.GefahrenKlasse In gef
				Dim xp As PdfSharp.Drawing.XImage = GefahrenBild(gkl)
				Me.gfx.DrawImage(xp, Me.x, Me.y, 32, 32)
				Me.x += 35
			Next

			Dim sb As New Text.StringBuilder
			' first becomes True once an ID has been written, so separators appear only between
			' IDs.
			Dim first As Boolean = False
			For Each pa As Datenmodel.Stammdaten.PSAuflagen.PSAuflage In auflagenSF.Values
				If first Then sb.Append(" - ")
				sb.Append(pa.IDkurz)
				first = True
			Next
			Me.x += 3
			' x2 keeps the label's column so the bee protection line aligns under it.
			Dim x2 As Integer = Me.x
			Me.drawStringPushX("Auflagen:", Me.H2)
			Me.drawString(sb.ToString, Me.x + 3, Me.y - 3, False, H1)

			first = False
			sb = New Text.StringBuilder
			For Each pa As Datenmodel.Stammdaten.PSAuflagen.PSAuflage In auflagen.Values
				If first Then sb.Append(", ")
				sb.Append(pa.IDkurz)
				first = True
			Next
			' The remaining restrictions go on a second line, comma separated, below the SF codes.
			Me.drawString(sb.ToString, Me.x + 3, Me.y + 13, False)

			If auflagenNB.Count > 0 Then
				Dim minB As Integer = 4
				For Each nb As Datenmodel.Stammdaten.PSAuflagen.PSAuflage In auflagenNB.Values
					' The fifth character of each NB Id is read as a number and the lowest is
					' printed; minB starts at 4, so higher values never show. Example: values 3
					' and 2 print B2.
					Dim nr As Integer = nb.Id.Substring(4, 1)
					If nr < minB Then minB = nr
				Next

				Me.drawString("Bienenschutz: B" & minB, x2, Me.y + 21, Me.H2)
			End If

			Me.y += 16

		End If

		Me.x = xStart
		Me.y += 30
		' With more than one carrier detail no single rate applies, so the per-field amounts print
		' as 0 with no unit.
		If anderemenge Then
			letzte = 0
			einhLetzte = ""
		End If


		If anzS > 0 Then
			Dim yA As Integer = Me.y
			Me.drawString("Nr.", Me.x + 7, Me.y, H2)
			Me.drawString("Schlag", Me.x + 30, Me.y, H2)
			If satz Then Me.drawString("Satz", Me.x + 30 + 400 / 3, Me.y, H2)
			Me.drawString("Betrieb", Me.x + 30 + 400 / If(satz, 1.5, 2), Me.y, H2)
			Me.drawString("Fläche", Me.x + 480, Me.y, True, H2)
			Me.drawString("Menge", Me.x + 520, Me.y, True, H2)

			' Rows are sorted by Reihung on a copy of the list.
			Dim list As List(Of Datenmodel.Buchen.BuchungsZuordnung) = sammenbuchung.Zuordnungen.ToList
			list.Sort(Function(x, y) x.Reihung.CompareTo(y.Reihung))

			Me.y += H2.Height
			Dim maxSchlag As Integer = 0
			Dim maxSatz As Integer = 0
			Dim maxBetrieb As Integer = 0
			For Each cb As Datenmodel.Buchen.BuchungsZuordnung In list
				If cb.geloescht Then Continue For
				' Within 50 pt of the page bottom, the box for this page is closed, a new page is
				' started and the box top restarts there.
				If Me.y > Me.page.Height.Point - 50 Then

					Me.gfx.DrawRoundedRectangle(Me.penBlack, New PdfSharp.Drawing.XRect(Me.x, yA - 5, Me.page.Width.Point - 20 - Me.x, Me.y - yA + 10), New PdfSharp.Drawing.XSize(5, 5))
					Me.createPage()
					Me.y += 10
					yA = Me.y
				End If
				Me.drawString(cb.Schlag?.SchlagNr, Me.x + 7, Me.y, H2)
				' Each wrapped cell returns the height it used; the row advances by the tallest of
				' field, Satz and farm.
				maxSchlag = Me.drawString(cb.Schlag?.Name, Me.x + 30, Me.y, 400 / If(satz, 3, 2), False, H2)
				' A Faktor other than 1 is appended as a percentage, so 0.5 shows " (50 %)".
				If satz Then maxSatz = Me.drawString(cb.Satz?.Name & If(cb.Faktor = 1, "", " (" & cb.Faktor * 100 & " %)"), Me.x + 30 + 400 / 3, Me.y, 133, False, H2)
				maxBetrieb = Me.drawString(cb.Schlag?.Betrieb?.Name, Me.x + 30 + 400 / If(satz, 1.5, 2), Me.y, 400 / If(satz, 3, 2), False, H2)
				Me.drawString(cb.Einsatzflaeche & " ha", Me.x + 480, Me.y, True, H2)

				' The per-field amount is carrier rate × area × Faktor, rounded to whole units;
				' 300 per ha on 2 ha at 0.5 gives 300.
				Me.drawString(Global.Datenmodel.Stuff.Stuff.round(letzte * cb.Einsatzflaeche * cb.Faktor, 0) & " " & einhLetzte, Me.x + 520, Me.y, True, H2)
				maxSchlag = If(maxSchlag > maxSatz, maxSchlag, maxSatz)
				maxSchlag = If(maxSchlag > maxBetrieb, maxSchlag, maxBetrieb)
				Me.y += maxSchlag
			Next
			Me.y += 2

			Me.gfx.DrawLine(Me.penBlack, Me.x + 420, Me.y, Me.x + 522, Me.y)
			Me.y += 3
			Me.drawString(Math.Round(anzFM, 3) & " ha", Me.x + 480, Me.y, True, H2)
			' anzFM × faktor equals menfm, so this total matches the sum of the unrounded row
			' amounts.
			Me.drawString(Global.Datenmodel.Stuff.Stuff.round(letzte * anzFM * faktor, 0) & " " & einhLetzte, Me.x + 520, Me.y, True, H2)
			Me.y += H2.Height


			' The closing box spans from yA, the table top on the current page.
			Me.gfx.DrawRoundedRectangle(Me.penBlack, New PdfSharp.Drawing.XRect(Me.x, yA - 5, Me.page.Width.Point - 20 - Me.x, Me.y - yA + 9), New PdfSharp.Drawing.XSize(5, 5))


		End If

		Me.y += 15

		If Not buchung.Kommentar = "" Then Me.drawWidgetKommentar(buchung.Kommentar, "")

		Return Me.speichern

	End Function

	''' <summary>
	''' Apart from create, so the WPF imaging types are loaded only when a hazard class is printed.
	''' </summary>
	Private Function GefahrenBild(gkl As Datenmodel.Stammdaten.GefahrenKlassen.GefahrenKlasse) As PdfSharp.Drawing.XImage
		' The GIF is chosen by the hazard class Name from the ProFluraRes resource assembly and
		' re-encoded to BMP in memory; that stream is handed to PDFsharp.
		Dim bitmapImage As New System.Windows.Media.Imaging.BitmapImage(New System.Uri(String.Format("pack://application:,,,/ProFluraRes;component/Gefahren/{0}.gif", gkl.Name)))
		Dim p1 As New System.Windows.Media.Imaging.BmpBitmapEncoder()
		p1.Frames.Add(System.Windows.Media.Imaging.BitmapFrame.Create(bitmapImage))
		Dim mp As New IO.MemoryStream
		p1.Save(mp)

		Dim drawingImage As New System.Drawing.Bitmap(mp)

		Return PdfSharp.Drawing.XImage.FromStream(mp)
	End Function
End Class
