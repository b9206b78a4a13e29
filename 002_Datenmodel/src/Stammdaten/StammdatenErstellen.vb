' Fixed lookup tables of master data, one class per table, each filling the inherited MapObject
' with entries keyed by numeric id as it is constructed. Most tables call the base Add with an id
' and a text. NutzungsNummern and ObstArten use their own private Add, which also stores a
' grouping number in a nested element subclass. Ids only have to be distinct within one table, so
' several tables reuse 11 to 13 or 101 to 104 for unrelated entries.
Namespace Stammdaten
Public Class NutzungsNummern
	Inherits StammdatenMaster

	''' <summary>
	''' Cut entries all carry katalog 2, picks 3 and the three harvest kinds 73, so callers can
	''' filter by Katalog; the id ranges 1-6, 101-108 and 201-203 keep the groups apart as well.
	''' </summary>
	Sub New()
		Add(1, 2, "1. Schnitt")
		Add(2, 2, "2. Schnitt")
		Add(3, 2, "3. Schnitt")
		Add(4, 2, "4. Schnitt")
		Add(5, 2, "5. Schnitt")
		Add(6, 2, "6. Schnitt")
		Add(101, 3, "1. Pflücke")
		Add(102, 3, "2. Pflücke")
		Add(103, 3, "3. Pflücke")
		Add(104, 3, "4. Pflücke")
		Add(105, 3, "5. Pflücke")
		Add(106, 3, "6. Pflücke")
		Add(107, 3, "7. Pflücke")
		Add(108, 3, "8. Pflücke")

		Add(201, 73, "Hauptlese")
		Add(202, 73, "Vorlese")
		Add(203, 73, "Entlastungslese")
	End Sub

	''' <summary>
	''' Builds a NutzungsNr instead of a plain element so the katalog number is stored with each
	''' entry; only the constructor above calls it.
	''' </summary>
	Private Sub Add(id As Integer, katalog As Integer, name As String)
		MapObject.Add(id, New NutzungsNr(id, katalog, name))
	End Sub

	''' <summary>
	''' Adds Katalog to the Id and Name it inherits from StammdatenElement.
	''' </summary>
	Public Class NutzungsNr : Inherits StammdatenElement
		Property Katalog As Integer


		Public Sub New(id As Integer, katalog As Integer, name As String)
			Me.Id = id
			Me.Katalog = katalog
			Me.Name = name
		End Sub

	End Class
End Class

Public Class StuetzPfahl : Inherits StammdatenMaster
	Sub New()
		' Besides the id-0 entry, each construction table has its own block of tens: 10s here, 20s
		' for EinzelPfahl, 30s for Drahtgeruest, up to 60s for SeitenNetz.
		Add(0, "-")
		Add(10, "Weichholz ohne Imprägnierung")
		Add(11, "Weichholz mit Imprägnierung grün")
		Add(12, "Weichholz mit Imprägnierung grün/schwarz")
		Add(13, "Akazie/Robinie/Hartholz")
		Add(14, "Beton")
		Add(15, "verzinktes Metall")
	End Sub
End Class

Public Class EinzelPfahl : Inherits StammdatenMaster
	Sub New()
		Add(0, "-")
		Add(20, "Weichholz ohne Imprägnierung")
		Add(21, "Weichholz mit Imprägnierung grün")
		Add(22, "Weichholz mit Imprägnierung grün/schwarz")
		Add(23, "Akazie/Robinie/Hartholz")
		Add(24, "Bambus/Tonkin")
		Add(25, "Metall")
		Add(26, "Fieberglas")
		Add(27, "Kunststoff")
	End Sub
End Class

Public Class Drahtgeruest : Inherits StammdatenMaster
	Sub New()
		Add(0, "-")
		Add(30, "verzinkter Draht")
		Add(31, "Kunststoffdraht")
		Add(32, "Edelstahldraht")
	End Sub
End Class

Public Class Netzfarbe : Inherits StammdatenMaster
	Sub New()
		Add(0, "-")
		Add(40, "schwarz")
		Add(41, "weiss")
		Add(42, "grau")
		Add(43, "Zebra")
		Add(44, "rot")
	End Sub
End Class

Public Class AnlagenHoehe : Inherits StammdatenMaster
	Sub New()
		Add(0, "-")
		Add(50, "unter 3,5 m")
		Add(51, "3,5 - 3,75 m")
		Add(52, "3,75 - 4 m")
		Add(53, "über 4 m")
	End Sub
End Class

Public Class SeitenNetz : Inherits StammdatenMaster
	Sub New()
		Add(0, "-")
		Add(60, "bis zum Boden")
		Add(61, "bis 1 m über Boden")
		Add(62, "bis 2 m über Boden")
	End Sub
End Class

Public Class AnkerPflanzen : Inherits StammdatenMaster
	Sub New()
		' Unlike the construction tables, the id-0 entry here has an empty text instead of "-".
		Add(0, "")
		Add(11, "Liguster")
		Add(12, "Pfaffenhütchen")
		Add(13, "Gemeiner Schneeball")
	End Sub
End Class

Public Class AnkerPflanzePosition : Inherits StammdatenMaster
	Sub New()
		Add(0, "")
		Add(101, "Am Anfang und Ende jeder 2. Reihe")
		Add(102, "Am Anfang jeder 2. Reihe")
		Add(103, "Am Ende jeder 2. Reihe")
		Add(104, "Sporadisch")
	End Sub
End Class

Public Class SaumInfo : Inherits StammdatenMaster
	Sub New()
		Add(0, "")
		Add(601, "Mehrjähriger Blühstreifen mit regionalen Wildkräutern")
		Add(602, "Einjähriger Blühstreifen")
	End Sub
End Class

Public Class ObstArten : Inherits StammdatenMaster
	Sub New()
		' Gruppe 72 holds apple, pear and quince, and 74 the cherries, plums, peach and apricot;
		' ids 415 and 416 are not assigned.
		Add(401, 72, "Apfel")
		Add(402, 72, "Birne")
		Add(403, 72, "Quitte")

		Add(411, 74, "Süßkirsche")
		Add(412, 74, "Sauerkirsche")
		Add(413, 74, "Zwetschge")
		Add(414, 74, "Mirabelle")
		Add(417, 74, "Pfirsich")
		Add(418, 74, "Aprikose")
	End Sub
	''' <summary>
	''' Works like NutzungsNummern.Add but stores the number as Gruppe in an ObstArt.
	''' </summary>
	Private Sub Add(id As Integer, gruppe As Integer, name As String)
		MapObject.Add(id, New ObstArt(id, gruppe, name))
	End Sub

	Public Class ObstArt : Inherits StammdatenElement
		Property Gruppe As Integer

		Public Sub New(id As Integer, gruppe As Integer, name As String)
			Me.Id = id
			Me.Gruppe = gruppe
			Me.Name = name
		End Sub
	End Class

End Class

Public Class PSGruende : Inherits StammdatenMaster
	Sub New()
		Add(0, "")
		' Reason codes step by 5 from 10 to 30, after the id-0 entry with an empty text.
		Add(10, "Akuter Befall")
		Add(15, "Überschreitung Schadschwelle")
		Add(20, "Vorbeugende Behandlung")
		Add(25, "Stoppspritzung")
		Add(30, "Warndienst / Aufruf")
	End Sub
End Class

End Namespace
