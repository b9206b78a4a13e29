Imports MySql.Data
Imports System.Security.Cryptography
Imports System.Math

Namespace Stuff
Public Module KeyFunktionen

	''' <summary>
	''' Caches one empty UUID per kind. GetEMPTYUUID fills an entry the first time that kind is
	''' asked for and serves it from here afterwards.
	''' </summary>
	Private _EMPTYUUIDs As New Dictionary(Of UUIDArt, Guid)

	''' <summary>
	''' Der Arbeitsgang "unbekannt", den die Standardtätigkeit einer Maschinenkombination nicht überschreibt
	''' </summary>
	Public Const PS_Sonstige_ID As String = "AAAAAAAA-AAAA-AAAA-0025-000000000000"

#Region "Shared ENUM's"

	''' <summary>
	''' Each kind's number is written as four decimal digits into the fourth group of every encoded
	''' UUID, and GetUUIDArt reads it back from there. The alias names at the end reuse existing
	''' numbers, so they yield identical UUIDs.
	''' </summary>
	Public Enum UUIDArt
		Allgemein = 0
		Mineraldünger = 1
		Wirtschaftdünger = 2
		Pflanzenschutzmittel = 3
		Zwischenfrucht = 4
		Sorte = 5
		Wasser = 6
		Kultur = 7
		KulturGruppe = 8
		Betrieb = 9
		Sammelbuchung = 10
		Schlag = 11
		Satz = 12
		PSIndikation = 13
		Gemarkung = 14
		Flurstück = 15
		Maschine = 16
		Mitarbeiter = 17
		MaschinenKombi = 18
		Eigner = 19
		Klone = 20
		ObstUnterlage = 21
		SchlagFlurstück = 22
		GeoDaten = 23
		MaschinenEinsatz = 24
		Arbeitsgang = 25
		SpritzDüse = 26
		Betriebsmittel = 27
		BuchungsZuordnung = 28
		MdDetail = 29
		PsDetail = 30
		PsRahmen = 31
		KoDetail = 32
		WdDetail = 33
		BeDetail = 34
		WaDetail = 35
		ErDetail = 36
		Vorlage = 37
		Kontrolle = 38
		Kommentar = 39
		Stammdaten = 40
		Setting = 41
		BodenProbe = 42
		BodenProbeZuordnung = 43
		BUStufe = 44
		Düngebedarf = 45
		DüBedarfZuordnung = 46
		NminDetail = 47
		WeideDetail = 48
		BeratungDetail = 49
		BeratungBild = 50
		Tierbestand = 51
		Kontakt = 52
		KulturZO = 53
		ObstanlagenDaten = 54
		UserSetting = 55
		JahresWert = 56
		NaWaRo = 57
		PSVorlage = 58
		SpritzProgramm = 59
		SmartSprayKey = 60
		ObstPrognosseModell = 61
		Erfasssungvorlage = 62
		KulturJahresErtrag = 63
		JahresErtragsModell = 64
		PSWirkstoff = 65
		PSWirkstoffGehalt = 66
		PSAuflage = 67
		SonstigeKosten = 68
		Skizze = 69
		StoffstromEigenmaterial = 70
		StoffstromBuchung = 71
		Terminal = 72
		BioDiversitaet = 73
		CeresId = 74
		GeoDetailLinie = 75
		GeoDetailPunkt = 76
		MaschineISOxml = 77
		MaschineISOsolo = 78
		IsoXmlBuchungsInfo = 79
		ArtenGLDetail = 80
		JahreskostenMaschine = 81
		BetriebsNummer = 82
		KommunikationsLog = 83
		Verpackung = 84
		KulturVerpackung = 85
		KontaktPSmittel = 86
		PSMittelAuflage = 87

		''' <summary>
		''' Storage and tracking kinds start at 200; any number up to 9999 still fits the four-digit
		''' group.
		''' </summary>
		Umlagerung = 200	'Lagergeschichte
		LagerStandort = 201
		LagerZelle = 202
		LagerNutzung = 203
		Einlagerung = 204
		Auslagerung = 205
		LagerBelueftung = 206
		LagerKontrolle = 207
		LagerBehandlung = 208
		LagerTemperatur = 209
		LagerReinigung = 210
		LagerVorfall = 211
		LagerSchaedling = 212

		TrackingSequenz = 213
		TrackingPoint = 214
		BeaconZuordnung = 215
		TrackingSpur = 216

		' Namen, unter denen andere Teile dieselben Arten nennen
		Kulturen = Kultur
		Kulturart = Kultur
		KulturKey = Kultur
		KulturGruppen = KulturGruppe
		Kulturgrup = KulturGruppe
		Betriebe = Betrieb
		BetriebID = Betrieb
		SchlagID = Schlag
		Eigentuemer = Eigner
		Adresse = Eigner
		Flurstueck = Flurstück
		GeodatenMitID = GeoDaten
		MA = Mitarbeiter
		MitarbeiterID = Mitarbeiter
		Taetigkeit = Arbeitsgang
		Arbeitsgaenge = Arbeitsgang
		ArbeitsGänge_Allgemein = Arbeitsgang
		Indikation = PSIndikation
		KulturZuordnung = KulturZO
		Kontrollwerte = Kontrolle
		tUBoStufe = BUStufe
		Terminaltyp = Terminal
		WDTyp = NaWaRo
	End Enum

	''' <summary>
	''' Ids in Stammdaten.MitarbeiterFunktion
	''' </summary>
	Public Enum MitarbeiteFunktionsArt
		Dienstleister = 44
	End Enum

	''' <summary>
	''' Ids in Stammdaten.MitarbeiterQualifikation
	''' </summary>
	Public Enum MitarbeiterQualiArt
		ohne = 0
	End Enum

#End Region
#Region "UUID kodieren"


	''' <summary>
	''' Gibt je nach Art der ID den originalen Schlüssel zurück, wenn es zuvor aus einem Original Schlüssel oder aus dem originalen UUID Wert zurückgewandelt
	''' </summary>
	''' <param name="val"></param>
	''' <returns>Object als Integer , Zeichenfolge oder Guid</returns>
	Public Function GetValueFromUUID(val As Guid) As Object
		' Guid.ToString gives five lowercase groups. A purely numeric last group is taken as an
		' integer key, so Kultur 5 stored as ...-0007-000000000005 returns 5, and an encoded -5
		' comes back as 100000005. Otherwise a numeric kind group sends the Guid to
		' GetPSCodeFromUUID, and anything else returns the Guid itself. Any exception, such as a
		' last group too large for CInt, yields Nothing.
		Try
			Dim teile() As String = val.ToString.Split("-")
			If IsNumeric(teile(4)) Then
				Return CInt(teile(4))
			ElseIf IsNumeric(teile(3)) Then
				Return GetPSCodeFromUUID(val)
			Else
				Return val
			End If
		Catch ex As Exception
			Return Nothing
		End Try
	End Function

	''' <summary>
	''' Gibt eine leere UUID für eine UUIDArt
	''' </summary>
	''' <param name="art"></param>
	''' <returns>EMPTY Guid</returns>
	Public Function GetEMPTYUUID(art As UUIDArt) As Guid
		' The integer key 0 stands for empty, so Schlag gives
		' AAAAAAAA-AAAA-AAAA-0011-000000000000. Passing 0 rather than Nothing keeps
		' GetUUIDfromValue from calling back in here.
		If _EMPTYUUIDs.ContainsKey(art) Then Return _EMPTYUUIDs(art)
		_EMPTYUUIDs(art) = GetUUIDfromValue(art, 0)
		Return _EMPTYUUIDs(art)
	End Function

	Public Function GetUUIDArt(val As Guid) As UUIDArt
		' Assumes the fourth group holds only decimal digits, as the encoders here write it; hex
		' letters there make CInt throw.
		Return CInt(val.ToString.Split("-")(3))
	End Function

	''' <summary>
	''' Kodiert einen Integer Wert für die ID in eine UUID
	''' </summary>
	''' <param name="art">Art des Ids wichtig wegen der Deklaration in UUID</param>
	''' <param name="value">Eine Integer wert</param>
	''' <returns>Guid</returns>
	Private Function GetUUIDfromValueInt(art As UUIDArt, value As Integer?) As Guid?
		' Negative keys are shifted by 100000000, so -5 becomes 100000005. An Integer has at most
		' ten digits, so it always fits the twelve-digit group, and an empty nullable prints as an
		' empty string and pads to the same zeros as 0. Example: Schlag 42 gives
		' AAAAAAAA-AAAA-AAAA-0011-000000000042.
		If value < 0 Then value = 100000000 - value
		Dim artNr As Integer = CInt(art)
		Dim sart As String = artNr.ToString.PadLeft(4, "0")
		Dim svalue As String = value.ToString.PadLeft(12, "0")
		Dim sUUID As String = $"AAAAAAAA-AAAA-AAAA-{sart}-{svalue}"
		Return Guid.Parse(sUUID)
	End Function

	''' <summary>
	''' Kodiert einen variantem Wert mit der Art des Schlüssel und evntl einem zweiten Schlüssel in eine UUID
	''' </summary>
	''' <param name="art">Art des Ids wichtig wegen der Deklaration in UUID</param>
	''' <param name="value">Eine Wert , dieser wird als Integer oder Zeichenfolge behandelt</param>
	''' <param name="value2">Ein weiterer Wert der dann als zweiter Schlüssel mit kodiert , wie im Falle von Aufälligkeiten auf Prophylaxe Mitteln (Im Element2)</param>
	''' <returns>Guid</returns>
	Public Function GetUUIDfromValue(art As UUIDArt, value As Object, Optional value2 As Object = Nothing) As Guid?
		' Nothing maps to the kind's empty UUID, and Integer and String pick the numeric or text
		' encoding. Any other type, such as Long, gives Nothing, and value2 only matters for text
		' keys.
		If value Is Nothing Then Return GetEMPTYUUID(art)
		If TypeOf value Is Integer Then
			Return GetUUIDfromValueInt(art, CType(value, Integer?))
		ElseIf TypeOf value Is String Then
			Return GetUUIDfromValueString(art, CStr(value), value2)
		End If

		Return Nothing
	End Function

	''' <summary>
	''' Each part is padded into its slot: district 8, Flur 4, and parcel number 9 plus sub-number 3
	''' sharing the last group. District 1234, Flur 5, parcel 17 and sub 2 as Flurstück give
	''' AAAA1234-AAA5-AAAA-0015-000000017BB2. Padding never truncates, so a longer or non-hex part
	''' makes Guid.Parse throw.
	''' </summary>
	Public Function ImportGuid(Gemarkung As String, Flur As String, FSNummer As String, UnterNr As String, Art As UUIDArt) As Guid
		Dim s As String
		Dim gemkey As String = Gemarkung
		gemkey = gemkey.PadLeft(8, "A")
		Dim fluKey As String = Flur
		fluKey = fluKey.PadLeft(4, "A")
		Dim artKey As String = CInt(Art).ToString().PadLeft(4, "0")
		Dim fsKey As String = FSNummer
		fsKey = fsKey.PadLeft(9, "0")
		Dim Unterkey As String = UnterNr
		Unterkey = Unterkey.PadLeft(3, "B")

		s = $"{gemkey}-{fluKey}-AAAA-{artKey}-{fsKey}{Unterkey}"
		Debug.WriteLine(s)
		Return Guid.Parse(s)

	End Function
	''' <summary>
	''' Text keys must end up as hex digits in exactly the 8-4-4-4-12 layout. Anything Guid.Parse
	''' rejects is reported through Print.Fehler and returns Guid.Empty, while a blank value returns
	''' Nothing.
	''' </summary>
	Private Function GetUUIDfromValueString(art As UUIDArt, value As String, value2 As Object) As Guid?
		If String.IsNullOrWhiteSpace(value) Then Return Nothing
		Dim erster As String = ""
		Dim letzter As String

		Dim artNr As Integer = CInt(art)
		Dim sart As String = artNr.ToString.PadLeft(4, "0")
		Dim passtTeil As String = "-AAAA-AAAA-"
		' A plant-protection code containing E is split after its first E, which is itself a hex
		' digit and marks the split for GetPSCodeFromUUID: 12E345 gives
		' 12EAAAAA-AAAA-AAAA-0003-345AAAAAAAAA.
		If art = UUIDArt.Pflanzenschutzmittel Then
			If value.Contains("E") Then
				Dim pos As Integer = value.IndexOf("E")
				erster = value.Substring(0, (pos + 1))
				erster = erster.PadRight(8, "A")
				letzter = value.Substring(pos + 1)
				letzter = letzter.PadRight(12, "A")
			Else
				' Without an E the whole code goes to the last group and value2, if given, fills
				' the first, so 005678-60 gives the last group 005678B60AAA.
				If Not value2 Is Nothing Then
					erster = CStr(value2)
					erster = erster.PadRight(8, "A")
				Else
					erster = "AAAAAAAA"
				End If
				letzter = value
				letzter = letzter.PadRight(12, "A")
			End If
			' Padding runs before the slash is removed, so a code with one slash needs 13
			' characters to leave the 12 that the last group holds.
			letzter = letzter.Replace("-", "B")
			letzter = letzter.Replace("/", "")
		ElseIf art = UUIDArt.PSIndikation Or art = UUIDArt.KulturZO Or art = UUIDArt.PSAuflage Then
			If value.Contains("E") Then
				Dim pos As Integer = value.IndexOf("E")
				erster = value.Substring(0, (pos + 1))
				erster = erster.PadRight(8, "A")
				letzter = value.Substring(pos + 1)
				letzter = letzter.Replace("-", "C")
				letzter = letzter.PadRight(12, "A")
			Else
				If value.Contains("/") Then
					Dim Teile() As String = value.Split("/")
					erster = Teile(1).Replace("-", "B").PadRight(8, "A")
					letzter = Teile(0).Replace("-", "B").PadRight(12, "A")
				Else
					erster = "AAAAAAAA"
					letzter = value.Replace("-", "B").PadRight(12, "A")
				End If
				' value2 replaces the two fixed middle groups with the packed code from
				' CodeToHex_M, and this happens only on the branch without an E.
				If Not value2 Is Nothing Then passtTeil = CodeToHex_M(CStr(value2))
			End If
		ElseIf art = UUIDArt.PSMittelAuflage Then
			' The first two characters become their decimal character codes, so NT gives 7884 in
			' the first group; two codes give at most six digits and so fit eight. A value shorter
			' than two characters makes Substring throw outside the Try.
			Dim Nr As String = ""
			Dim Text As String = ""
			Dim sAuflage As String = ""
			Dim wert As Integer
			Dim i As Integer = 0
			Dim letz As String
			Do
				letz = value.Substring(i, 1)
				sAuflage &= Asc(letz).ToString
				i += 1
			Loop While i <= 1
			If value.Length >= 5 Then Nr = value.Substring(2, 3)
			If value.Length > 5 Then Text = value.Substring(5)

			' A non-numeric three-character number is moved back into the text. The text is folded
			' into one sum of alphabet positions plus 40 per index, so AB gives 11 + (12 + 40) =
			' 63, written as 3F after the number, and NT101AB ends in 1013FAAAAAAA.
			If Not IsNumeric(Nr) Then
				Text = Nr & Text
				Nr = ""
			End If
			wert = 0
			For i = 0 To Text.Length - 1
				Dim zeichen As String = Text.Substring(i, 1)
				wert += GetCodeValue(zeichen) + (i * 40)
			Next
			If wert > 0 Then
				Text = Hex(wert)
			Else
				Text = ""
			End If
			Nr &= Text
			erster = sAuflage.PadRight(8, "A")
			letzter = Nr.PadRight(12, "A")
		ElseIf art = UUIDArt.PSWirkstoffGehalt Then
			' value2, or nothing, fills the first group, then the same dash and slash handling as
			' plant-protection codes follows.
			If Not value2 Is Nothing Then erster = CStr(value2)
			erster = erster.PadRight(8, "A")
			letzter = value
			letzter = letzter.PadRight(12, "A")
			letzter = letzter.Replace("-", "B")
			letzter = letzter.Replace("/", "")
		Else
			' A numeric string pads like the integer path, so "42" and 42 give the same UUID,
			' while every non-numeric string of such a kind collapses to the all-A last group.
			erster = "AAAAAAAA"
			If IsNumeric(value) Then
				letzter = value.PadLeft(12, "0")
			Else
				letzter = "AAAAAAAAAAAA"
			End If

		End If
		Dim ret As Guid
		Try
			ret = Guid.Parse($"{erster}{passtTeil}{sart}-{letzter}")
		Catch ex As Exception
			Print.Fehler($"Fehler beim UUID erzeugen aus Wert {value}")
		End Try
		Return ret
	End Function

	''' <summary>
	''' Gives the 1-based position in a 40-character alphabet, so A is 11; lowercase or unlisted
	''' characters give 0.
	''' </summary>
	Private Function GetCodeValue(value As String) As Integer
		Dim s As String = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ .-/"
		Return s.IndexOf(value) + 1
	End Function

	''' <summary>
	''' Rückwandlung der Code aus dem UUID Wert
	''' </summary>
	''' <param name="val"></param>
	''' <returns>Schlüssel als Zeichenfolge</returns>
	Public Function GetPSCodeFromUUID(val As Guid) As String
		' Reverses only plant-protection and indication keys from the lowercase Guid text; every
		' other kind returns ??.
		Dim teile() As String = val.ToString.Split("-")
		Dim s1 As String = teile(0)
		Dim s3 As String = teile(4)
		Dim UUida As UUIDArt = CInt(teile(3))
		If UUida = UUIDArt.Pflanzenschutzmittel Then
			Dim htmlOk As Boolean
			Dim pflname As String = ""
			' An e in the first group means the code was split after its E: the prefix up to it is
			' kept and the last group is cut at its first padding a.
			If s1.Contains("e") Then
				htmlOk = True
				pflname = s1.Substring(0, s1.IndexOf("e") + 1)
			End If
			If htmlOk Then
				s3 = s3.Substring(0, s3.IndexOf("a"))
			Else
				' Otherwise an a at position 9 means a nine-character code, and anything else puts
				' a slash back at position 9; b turns back into a dash. Here the first group, and
				' so value2, is not read.
				If s3.Substring(9, 1) = "a" Then
					s3 = s3.Substring(0, 9)
				Else
					s3 = s3.Insert(9, "/")
				End If
				s3 = s3.Replace("b", "-")
			End If
			Return (pflname & s3).ToUpper
		ElseIf UUida = UUIDArt.PSIndikation Then
			Dim indikationOK As Boolean
			If s1.Contains("e") Then
				indikationOK = True
			End If
			' The first group holds the part after the slash, cut at its padding. The last group
			' is cut at the first a from position 7 on, so the code is taken to fill at least
			' seven characters: 789AAAAA with 1234B56AAAAA gives 1234-56/789.
			s1 = s1.Substring(0, s1.IndexOf("a"))
			s1 = s1.Replace("b", "-")
			s3 = s3.Replace("b", "-")
			s3 = s3.Substring(0, s3.IndexOf("a", 7))
			If indikationOK Then
				Return (s1 & s3).ToUpper
			Else
				Return (s3 & "/" & s1).ToUpper
			End If
		Else
			Return "??"
		End If
	End Function

	'uuid --> short + hex
	Public Function GetShortUUIDFromUUID(val As Guid?) As String
		' Gives the 32 hex digits without dashes, a form that GetUUIDfrom32String parses back.
		If Not val.HasValue Then Return ""
		Return val.ToString.Replace("-", "")
	End Function

	'short + hex --> uuid
	Public Function GetUUIDFromShortUUID(val As String) As Guid
		' Turns up to 16 characters into the 32 hex digits a Guid needs, two per character.
		Dim ret As New Guid(GetStringFromShortUUID(val))
		Return ret
	End Function

	'zeichenkette + 8 Bytes --> zeichenkette
	Public Function GetStringFromShortUUID(val As String) As String
		' Shorter text is padded with spaces, which encode as 20, and characters past the
		' sixteenth are ignored, so AB gives 4142 followed by fourteen 20 pairs.
		If val.Length < 16 Then
			val = val.PadRight(16, " ")
		End If
		Dim tmp() As Char = val.ToString.ToCharArray
		Dim ret As String = getStringFromChar(tmp(0)) & getStringFromChar(tmp(1)) & getStringFromChar(tmp(2)) & getStringFromChar(tmp(3))
		ret = ret & getStringFromChar(tmp(4)) & getStringFromChar(tmp(5)) & getStringFromChar(tmp(6)) & getStringFromChar(tmp(7))
		ret = ret & getStringFromChar(tmp(8)) & getStringFromChar(tmp(9)) & getStringFromChar(tmp(10)) & getStringFromChar(tmp(11))
		ret = ret & getStringFromChar(tmp(12)) & getStringFromChar(tmp(13)) & getStringFromChar(tmp(14)) & getStringFromChar(tmp(15))
		Return ret
	End Function

	Private Function getStringFromChar(c As Char) As String
		' Writes the high and low nibble of the character code as lowercase hex digits: A (65)
		' gives 41, z (122) gives 7a.
		Dim i As Short = Asc(c)
		Dim iL As Short = CShort(Floor(i / 16))
		Dim iR As Short = i Mod 16
		Return Chr(If(iL < 10, iL + 48, iL + 87)) & Chr(If(iR < 10, iR + 48, iR + 87))
	End Function

	Private Function getCharFromChars(a As Char, b As Char) As Char
		Dim iL As Short = Convert.ToInt16(a)
		Dim iR As Short = Convert.ToInt16(b)
		' Undoes getStringFromChar for one pair: digits lie below 95 and subtract 48, lowercase
		' letters subtract 87, so 4 and 1 give A.
		Return Chr((If(iL < 95, iL - 48, iL - 87) * 16) + If(iR < 95, iR - 48, iR - 87))
	End Function

	Public Function GetUUIDfrom32String(val As String) As Guid?
		' Only 32-character strings are tried. A failed parse leaves Guid.Empty, which returns
		' Nothing just like input that parses to Guid.Empty.
		If Not val Is Nothing AndAlso val.Length = 32 Then
			Dim u As Guid
			Guid.TryParse(val, u)
			If u = Guid.Empty Then Return Nothing
			Return u
		End If
		Return Nothing
	End Function

	Public Function CodeToHex_M(code As String) As String
		Dim res As ULong
		' Digits map to 1-10 and codes 65-132 to 11 and up, while other characters are skipped.
		' Each kept character shifts the sum by six bits, so A1 gives 11*64+2 = 706, hex 2C2.
		For i = 0 To code.Length - 1
			Dim s As Integer = Asc(code.Substring(i, 1))
			If s > 47 AndAlso s < 58 Then
				s -= 47
			ElseIf s > 64 AndAlso s < 133 Then
				s -= 54
			Else
				Continue For
			End If
			res <<= 6
			res += s
		Next
		Dim sRes = Hex(res)
		' The hex is left-padded with A and cut to its last eight digits, then shaped to replace
		' -AAAA-AAAA-, so A1 yields -AAAA-A2C2-.
		Dim ssRes = sRes.PadLeft(8, "A")
		If ssRes.Length > 8 Then ssRes = ssRes.Substring(ssRes.Length - 8)
		Return $"-{ssRes.Substring(0, 4)}-{ssRes.Substring(4, 4)}-"
	End Function


#End Region

End Module
End Namespace
