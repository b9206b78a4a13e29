' Builds a fixed catalogue of plant species and species groups. Each one is stored in the
' inherited MapObject under its integer id, with a group number, an optional explanatory note, a
' Boolean flag and a Land code. The constructor receives an ArtenrichtumsHinweise table and must
' store it before the first Add, because Add turns each nonzero note id into an element of that
' table. Entries fall into four blocks by Land code: 14, 8, 16 and 6. Names such as "Bärwurz" or
' "Thymian" repeat across blocks, so entries must be looked up by id, not by name.
Namespace Stammdaten
	Public Class ArtenreichtumsWerte
		Inherits StammdatenMaster


		''' <summary>
		''' Note table from the constructor. Add reads it for every entry whose note id is above
		''' zero, so if a Nothing table is passed in, the first such Add fails with a
		''' NullReferenceException.
		''' </summary>
		Private ArtenHinweise As ArtenrichtumsHinweise

		''' <summary>
		''' One catalogue entry. Id and Name come from StammdatenElement, and the constructor sets
		''' the other properties once.
		''' </summary>
		Public Class ArtenreichtumsWert
			Inherits StammdatenMaster.StammdatenElement

			Public Property Gruppe As Integer
			''' <summary>
			''' Nothing when the entry was added with note id 0, otherwise the element fetched from
			''' the note table, so callers must check for Nothing before reading it.
			''' </summary>
			Public Property Hinweis As StammdatenMaster.StammdatenElement
			''' <summary>
			''' Land code copied unchanged; the entries added here use 14, 8, 16 or 6.
			''' </summary>
			Public Property Land As Integer
			''' <summary>
			''' True only for entries added with a K1 argument of exactly 1; in this data that
			''' happens only in the Land 16 block.
			''' </summary>
			Public Property K1 As Boolean

			''' <summary>
			''' The parameters K1 and Land hide the properties of the same names, which is why those
			''' two assignments need the Me qualifier.
			''' </summary>
			Public Sub New(id As Integer, name As String, gruppe As Integer, hinweis As StammdatenMaster.StammdatenElement, K1 As Integer, Land As Integer)
				Me.Id = id
				Me.Name = name
				Me.Gruppe = gruppe
				Me.Hinweis = hinweis
				Me.Land = Land
				' The right side is a comparison, not a second assignment: the Integer parameter
				' K1 is tested against 1, so 1 gives True while 0, 2 or -1 give False.
				Me.K1 = K1 = 1
			End Sub
		End Class

		''' <summary>
		''' The note table is stored first because every later Add with a note id such as 1 or 301
		''' looks it up.
		''' </summary>
		Public Sub New(AWerte As ArtenrichtumsHinweise)
			ArtenHinweise = AWerte

			' Land 14 block: ids are the group number times ten plus a running index, e.g. 11–19
			' for group 1 and 21–26 for group 2.
			Add(11, "Fingerkraut", 1, 1, 0, 14)

			Add(12, "Frauenmantel", 1, 1, 0, 14)

			Add(13, "Gelbe Korbblütler", 1, 2, 0, 14)

			Add(14, "Hahnenfuß", 1, 3, 0, 14)

			Add(15, "Hornklee", 1, 1, 0, 14)

			Add(16, "Johanniskraut", 1, 1, 0, 14)

			Add(17, "Klappertopf", 1, 1, 0, 14)

			Add(18, "Kohl-Kratzdistel", 1, 0, 0, 14)

			Add(19, "Sumpfdotterblume", 1, 0, 0, 14)


			Add(21, "Bärwurz", 2, 0, 0, 14)

			Add(22, "Labkraut", 2, 3, 0, 14)

			Add(23, "Mädesüß, Großes", 2, 0, 0, 14)

			Add(24, "Margarite", 2, 0, 0, 14)

			Add(25, "Schafgarbe, Gewöhnlich", 2, 0, 0, 14)

			Add(26, "Sumpf-Schafgarbe", 2, 0, 0, 14)


			Add(31, "Flockenblume", 3, 1, 0, 14)

			Add(32, "Hasen-Klee", 3, 0, 0, 14)

			Add(33, "Kuckucks-Lichtnelke", 3, 0, 0, 14)

			Add(34, "Schaumkraut, Wiesen-, Bitteres", 3, 1, 0, 14)

			Add(35, "Sumpf-Kratzdiestel", 3, 0, 0, 14)

			Add(36, "Thymian", 3, 1, 0, 14)

			Add(37, "Verschiedenblättrige Kratzdiestel", 3, 0, 0, 14)

			' Breaks that pattern: id 48 belongs to group 3, while 41–44 are group 4, so the group
			' must be read from Gruppe, never derived from the id.
			Add(48, "Wiesenknöterich", 3, 0, 0, 14)


			Add(41, "Heide-Nelke", 4, 0, 0, 14)

			Add(42, "Roter Klee", 4, 1, 0, 14)

			Add(43, "Sauerampfer", 4, 1, 0, 14)

			Add(44, "Wiesenknopf, Großer", 4, 0, 0, 14)


			Add(51, "Braunelle, Gewöhnliche", 5, 0, 0, 14)

			Add(52, "Gamander-Ehrenpreis", 5, 0, 0, 14)

			Add(53, "Glockenblume", 5, 1, 0, 14)

			Add(54, "Storchenschnabel", 5, 5, 0, 14)

			Add(55, "Vergissmeinnicht", 5, 0, 0, 14)

			Add(56, "Witwenblume, Skabiose", 5, 1, 0, 14)


			Add(61, "Hainsimse", 6, 1, 0, 14)

			Add(62, "Kleinsegge", 6, 1, 0, 14)

			Add(63, "Spitz-Wegerich", 6, 0, 0, 14)

			' Land 8 block, ids 101–133, with groups 1 to 6 as in the Land 14 block. Several
			' entries use their own id as note id, e.g. entry 110 links to note 110.
			Add(101, "Augentrost-Arten", 2, 101, 0, 8)

			Add(102, "Baldrian-Arten", 2, 0, 0, 8)

			Add(103, "Bärwurz", 2, 0, 0, 8)

			Add(104, "Gewöhnliches Zittergras", 6, 0, 0, 8)

			Add(105, "Kohl-Kratzdistel", 2, 0, 0, 8)

			Add(106, "Margeriten-Arten", 2, 0, 0, 8)


			Add(107, "Blutwurz", 1, 0, 0, 8)

			Add(108, "Echtes Labkraut", 1, 0, 0, 8)

			Add(109, "Flügelginster", 1, 0, 0, 8)

			Add(110, "Gelbblütige Kleearten", 1, 110, 0, 8)

			Add(111, "Wiesenbocksbart-Arten", 1, 0, 0, 8)

			Add(112, "Klappertopf-Arten", 1, 112, 0, 8)

			Add(113, "Kleine Habichtskräuter", 1, 0, 0, 8)

			Add(114, "Milch- und Ferkelkräuter", 1, 114, 0, 8)

			Add(115, "Pippau-Arten", 1, 115, 0, 8)

			Add(116, "Schlüsselblumen", 1, 116, 0, 8)

			Add(117, "Sumpfdotterblume", 1, 0, 0, 8)


			Add(118, "Bach-Nelkenwurz", 3, 0, 0, 8)


			Add(119, "Flockenblume", 3, 119, 0, 8)

			Add(120, "Futter-Esparsette", 3, 0, 0, 8)

			Add(121, "Karthäuser-Nelke", 3, 0, 0, 8)

			Add(122, "Lichtnelke", 3, 122, 0, 8)


			Add(123, "Rotklee", 4, 0, 0, 8)

			Add(124, "Storchschnabel-Arten", 4, 124, 0, 8)

			Add(125, "Tauben-Skabiose, Acker-Witwenblume", 4, 0, 0, 8)


			Add(126, "Thymian", 3, 126, 0, 8)

			Add(127, "Wiesen-Knöterich", 3, 0, 0, 8)

			Add(128, "Wiesenknopf-Arten", 6, 128, 0, 8)


			Add(129, "Glockenblumen", 5, 129, 0, 8)

			Add(130, "Kreuzblumen", 5, 130, 0, 8)

			Add(131, "Sumpf-Vergissmeinnicht", 5, 0, 0, 8)

			Add(132, "Teufelskrallen", 5, 132, 0, 8)

			Add(133, "Wiesen-Salbei", 5, 0, 0, 8)

			' Land 16 block, ids 201–242: group and note id are always 0, and the fifth argument
			' sets the flag, e.g. id 201 passes 1 and gets True, id 203 passes 0 and gets False.
			Add(201, "Kleiner Odermennig", 0, 0, 1, 16)
			Add(202, "Silber- und Golddistel", 0, 0, 1, 16)
			Add(203, "Gewöhnlicher Rotschwingel", 0, 0, 0, 16)
			Add(204, "Habichtskraut-Arten", 0, 0, 1, 16)
			Add(205, "Gelbblütige Klee-Arten", 0, 0, 1, 16)
			Add(206, "Feld-Hainsimse", 0, 0, 0, 16)
			Add(207, "Hohe und Wiesen-Schlüsselblume", 0, 0, 1, 16)
			Add(208, "Wiesen-Salbei", 0, 0, 1, 16)
			Add(209, "Wiesen-Bocksbart", 0, 0, 1, 16)
			Add(210, "Thymian-Arten", 0, 0, 1, 16)
			Add(211, "Schafgarbe-Arten", 0, 0, 1, 16)
			Add(212, "Frauenmantel-Arten", 0, 0, 1, 16)
			Add(213, "Glatthafer", 0, 0, 0, 16)
			Add(214, "Glockenblumen-Arten", 0, 0, 1, 16)
			Add(215, "Wiesen-Kümmel", 0, 0, 0, 16)
			Add(216, "Flockenblumen-Arten", 0, 0, 1, 16)
			Add(217, "Wiesen-Pippau", 0, 0, 0, 16)
			Add(218, "Wiesen-Labkraut", 0, 0, 1, 16)
			Add(219, "Wiesen- und Wald-Storchschnabel", 0, 0, 1, 16)
			Add(220, "Flaumiger Wiesenhafer", 0, 0, 0, 16)
			Add(221, "Johanniskraut-Arten", 0, 0, 1, 16)
			Add(222, "Gewöhnliches Ferkelkraut", 0, 0, 0, 16)
			Add(223, "Acker-Witwenblume", 0, 0, 1, 16)
			Add(224, "Platterbsen-Arten", 0, 0, 1, 16)
			Add(225, "Wiesen-Margerite", 0, 0, 1, 16)
			Add(226, "Bärwurz", 0, 0, 1, 16)
			Add(227, "Hahnenfuß-Arten", 0, 0, 1, 16)
			Add(228, "Klappertopf-Arten", 0, 0, 0, 16)
			Add(229, "Großer Sauerampfer", 0, 0, 1, 16)
			Add(230, "Gras-Sternmiere", 0, 0, 0, 16)
			Add(231, "Wiesen-Goldhafer", 0, 0, 0, 16)
			Add(232, "Gamander Ehrenpreis", 0, 0, 1, 16)
			Add(233, "Zaun- und Vogel-Wicke", 0, 0, 1, 16)
			Add(234, "Wiesen-Fuchsschwanz", 0, 0, 1, 16)
			Add(235, "Wiesen-Knöterich", 0, 0, 1, 16)
			Add(236, "Sumpf-Dotterblume", 0, 0, 1, 16)
			Add(237, "Wiesen-Schaumkraut", 0, 0, 1, 16)
			Add(238, "Kohl-Kratzdistel", 0, 0, 1, 16)
			Add(239, "Kuckucks-Lichtnelke", 0, 0, 1, 16)
			Add(240, "Großer Wiesenknopf", 0, 0, 1, 16)
			Add(241, "Wiesen-Silau", 0, 0, 0, 16)
			Add(242, "Trollblume", 0, 0, 1, 16)

			' Land 6 block: ids 301–315 carry no note, while ids 316–342 point to note 301, or to
			' note 302 for ids 322 and 327.
			Add(301, "Beinwell", 0, 0, 0, 6)
			Add(302, "Echtes Labkraut", 0, 0, 0, 6)
			Add(303, "Gilbweiderich", 0, 0, 0, 6)
			Add(304, "Heilziest", 0, 0, 0, 6)
			Add(305, "Kleine Pimpinelle", 0, 0, 0, 6)
			Add(306, "Knöllchen-Steinbrech", 0, 0, 0, 6)
			Add(307, "Kriechender Günsel", 0, 0, 0, 6)
			Add(308, "Schafgarbe", 0, 0, 0, 6)
			Add(309, "Sumpfdotterblume", 0, 0, 0, 6)
			Add(310, "Trollblume", 0, 0, 0, 6)
			Add(311, "Wiesen-Knöterich", 0, 0, 0, 6)
			Add(312, "Wiesen-Margerite", 0, 0, 0, 6)
			Add(313, "Wiesen-Salbei", 0, 0, 0, 6)
			Add(314, "Wiesen-Schaumkraut", 0, 0, 0, 6)
			Add(315, "Zittergras", 0, 0, 0, 6)

			Add(316, "Baldrian-Arten", 0, 301, 0, 6)
			Add(317, "Binsen", 0, 301, 0, 6)
			Add(318, "Flockenblumen", 0, 301, 0, 6)
			Add(319, "Frauenmantel", 0, 301, 0, 6)
			Add(320, "Gelbblühende Zwergginster", 0, 301, 0, 6)
			Add(321, "Glockenblumen", 0, 301, 0, 6)

			Add(322, "Hahnenfuß-Arten", 0, 302, 0, 6)
			Add(323, "Hochwüchsige gelbblühende Korbblüter mit großen Blüten (Ø > 2,5 cm)", 0, 301, 0, 6)
			Add(324, "Johanniskraut", 0, 301, 0, 6)
			Add(325, "Klappertopf", 0, 301, 0, 6)
			Add(326, "Kleine gelbblühende, unverholzte, kleeblättrige Schmetterlingsblüter", 0, 301, 0, 6)
			Add(327, "Kleine, niederliegende Gelbblühende mit kleinen Blüten (Ø < 2 cm)", 0, 302, 0, 6)

			Add(328, "Knautien, Skabiosen und Teufelsabbiss", 0, 301, 0, 6)
			Add(329, "Kreuzblumen", 0, 301, 0, 6)
			Add(330, "Mädesüß", 0, 301, 0, 6)
			Add(331, "Mausohr-Habichtskräuter mit 1 – 2 Blütenköpfchen", 0, 301, 0, 6)
			Add(332, "Orchideen", 0, 301, 0, 6)
			Add(333, "Oregano und Thymian", 0, 301, 0, 6)

			Add(334, "Primeln", 0, 301, 0, 6)
			Add(335, "Rotblühende Nelken", 0, 301, 0, 6)
			Add(336, "Sauergräser und Sauergrasartige", 0, 301, 0, 6)
			Add(337, "Storchschnabel-Arten (typisch für Grünland)", 0, 301, 0, 6)
			Add(338, "Teufelskralle", 0, 301, 0, 6)
			Add(339, "Veilchen", 0, 301, 0, 6)
			Add(340, "Vergissmeinnicht", 0, 301, 0, 6)
			Add(341, "Wiesenknopf", 0, 301, 0, 6)
			Add(342, "Wolfsmilch", 0, 301, 0, 6)


		End Sub

		''' <summary>
		''' Resolves the note id, wraps all values in an ArtenreichtumsWert and stores it in
		''' MapObject under the same id the element carries.
		''' </summary>
		Private Sub Add(id As Integer, name As String, gruppe As Integer, hinweis As Integer, K1 As Integer, Land As Integer)
			Dim h As StammdatenMaster.StammdatenElement = Nothing
			' Zero means no note and skips the lookup, so note 0 with its empty text is never
			' attached to an entry.
			If hinweis > 0 Then
				h = ArtenHinweise.GetElement(hinweis)
			End If
			' The id is both the map key and the element's Id; each id appears only once in the
			' constructor.
			MapObject.Add(id, New ArtenreichtumsWert(id, name, gruppe, h, K1, Land))
		End Sub
	End Class
End Namespace
