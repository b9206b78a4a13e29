' Builds a fixed lookup from legacy crop numbers to Valnonia catalogue numbers and resolves a
' legacy number to its catalogue entry on request. The constructor fills NummernMAP through Add,
' with one Mapping per legacy number. It also keeps the Stammdaten reference that
' GetValnoniaMapping later passes the catalogue number through. Because many legacy numbers share
' a catalogue number, the map cannot be reversed to a unique legacy number.
Imports Datenmodel.Stammdaten

''' <summary>
''' Maps legacy crop numbers (PfAltID) to entries of the Valnonia crop catalogue held in
''' Stammdaten.
''' </summary>
Public Class ValnoniaMapping

    ''' <summary>
    ''' Set by the constructor; GetValnoniaMapping reads the catalogue through it.
    ''' </summary>
    Private SDaten As Stammdaten.Stammdaten
    ''' <summary>
    ''' Key is the legacy number. Several legacy numbers may share one Valnonia number, e.g. 42, 43
    ''' and 281 all map to 90011.
    ''' </summary>
    Private NummernMAP As New Dictionary(Of Integer, Mapping)


    ''' <summary>
    ''' An unknown legacy number returns Nothing without touching the catalogue. A known one is
    ''' resolved through SDaten.ValnoniaKultur.GetElement using only the Valnonia number.
    ''' </summary>
    Function GetValnoniaMapping(Id As Integer) As Stammdaten.BolpapKulturen.ValnoniaKultur
        ' Checking ContainsKey first keeps an unknown number from raising KeyNotFoundException;
        ' e.g. 233 finds the Mapping built from Add(233, 11159, ...) and calls GetElement(11159).
        If NummernMAP.ContainsKey(Id) Then
            Return SDaten.ValnoniaKultur.GetElement(NummernMAP(Id).Valnonia)
        Else
            Return Nothing
        End If
    End Function

    Sub New(D As Stammdaten.Stammdaten)
        SDaten = D
        ' The name argument is only a readable label. It is stored in Mapping, but
        ' GetValnoniaMapping never uses it.
        Add(1, 11126, "Braugerste")
        Add(3, 11136, "Dinkel")
        Add(5, 11137, "Durum")
        Add(7, 11132, "Hafer")
        Add(9, 11128, "Sommergerste")
        Add(11, 11135, "Wintertriticale")
        Add(13, 11145, "C-Weizen")
        Add(15, 11144, "AB-Weizen")
        Add(17, 11146, "E-Weizen")
        Add(19, 11130, "W-Gerste")
        Add(21, 11134, "Roggen")
        ' Körnermais at 24 and Soja at 29 resolve to the same catalogue entry, 11156.
        Add(24, 11156, "Körnermais")
        Add(25, 90008, "CCM")
        Add(26, 90018, "Silomais")
        Add(27, 90006, "Ackerbohnen")
        Add(28, 90027, "Erbsen")
        Add(29, 11156, "Soja")
        Add(30, 11158, "Öllein")
        Add(31, 11160, "Winterraps")
        Add(32, 11162, "Sonenblumen")
        Add(33, 90031, "Gehaltsrüben")
        Add(35, 11150, "Kartoffeln")
        Add(36, 90031, "Masserüben")
        Add(38, 11154, "Zuckerrüben")
        Add(42, 90011, "Kleegras 50:50")
        ' Gehaltsrüben at 33 and Masserüben at 36 share 90031.
        Add(43, 90011, "Kleegras 70:30")
        Add(45, 90036, "Luzerne")
        Add(46, 90011, "Luzernegras 50:50")
        Add(47, 90011, "Luzernegras 70:30")
        Add(48, 90016, "Rotklee")
        Add(52, 11167, "Weidelgras")
        ' 53 shares 11104 with 277, 278 and 279 further down.
        Add(53, 11104, "GPS Weizen")
        Add(54, 11112, "Energimais")
        ' The grassland cut entries collapse onto five numbers: 55 to 90001, 56 and 57 to 90002,
        ' 58 to 60 to 90003, 61 and 62 to 90004, and 63 and 284 to 90005.
        Add(55, 90001, "1 Schnitt GL")
        Add(56, 90002, "2 Schniit GL")
        Add(57, 90002, "2 Schniit GL")
        Add(58, 90003, "2-3 Schniit GL")
        Add(59, 90003, "3 Schniit GL")
        Add(60, 90003, "3 Schniit GL")
        Add(61, 90004, "3-4 Schniit GL")
        Add(62, 90004, "4 Schniit GL")
        Add(63, 90005, "5 Schniit GL")
        ' 284 sits out of numeric order here, but call order does not affect lookups because the
        ' dictionary is keyed by the number itself.
        Add(284, 90005, "6 Schniit GL")
        Add(64, 11124, "Hanf")
        Add(66, 11106, "Miscanthus")
        Add(67, 11537, "Erdbeere")
        Add(68, 11540, "Himbeeren")
        Add(69, 11542, "Johannisbeere")
        Add(70, 11122, "Hopfen")
        Add(72, 11556, "Kernobst")
        Add(73, 11562, "Reben Trauben")
        Add(74, 11576, "Steinobst")
        Add(75, 11164, "Tabak burlry DLT")
        Add(78, 11265, "Aubergine")
        Add(79, 11367, "Blumenkohl")
        Add(80, 11368, "Brokkoli")
        Add(81, 11352, "Buschbohne")
        Add(82, 11352, "Buschbohne hand")
        Add(83, 11196, "Chicoree")
        Add(84, 11371, "Chinakohl")
        Add(85, 11396, "Dill")
        Add(86, 11226, "Sonstige Blatt")
        Add(87, 11267, "Essiggurken")
        Add(88, 11228, "Eissalat")
        Add(89, 11199, "Frisee")
        Add(90, 11202, "Feldsalat")
        Add(91, 11430, "Fenchel")
        Add(92, 11359, "Grünerbse")
        Add(93, 11357, "Markerbse")
        Add(94, 11375, "Grünkohl")
        Add(95, 11272, "Gurke")
        Add(96, 11377, "Kohlrabi")
        Add(97, 11231, "Kopfsalat")
        Add(98, 11227, "Lollo Rosso")
        Add(99, 11291, "Zuckermelone")
        Add(100, 11465, "Möhren Bund")
        Add(101, 11469, "Möhren Wasch")
        Add(102, 11302, "Pakrika")
        Add(103, 11524, "Peterle Schnitt")
        Add(104, 11433, "Porree")
        Add(105, 11200, "Radicchio")
        Add(106, 11473, "Radies")
        Add(107, 11474, "Rettich Bund")
        Add(108, 11475, "Rettich deutsch")
        Add(109, 11476, "Rettich Japan")
        Add(110, 11439, "Rhabarer 3. Jahr")
        Add(111, 11232, "Romana")
        Add(112, 11387, "Rosenkohl")
        Add(113, 11483, "Rote Rüben Bund")
        Add(114, 11428, "Rote Rüben rübe")
        Add(115, 11380, "Rotkohl")
        Add(116, 11213, "Ruccola 1 Schnitt")
        Add(117, 11530, "Schnittlauch 1 Schnitt")
        Add(118, 11486, "Schwarzwurzel")
        Add(119, 11487, "Sellerie Bund")
        Add(120, 11489, "Sellerie Knolle")
        Add(121, 11458, "Sellerie Stange")
        Add(122, 11449, "Spargel 16 2. Jahr")
        Add(123, 11261, "Spinat")
        Add(124, 11354, "Stangenbohnen")
        Add(125, 11346, "Tomaten")
        Add(126, 11383, "Weißkohl Frischmarkt")
        Add(127, 11385, "Wirsing")
        Add(128, 11348, "Zucchini")
        Add(129, 11201, "Zuckerhut")
        Add(130, 11425, "Zuckermais")
        Add(131, 11510, "Zwiebel Bund")
        ' Winterhafer at 220 reuses 11132 from Hafer at 7, and Sommertriticale at 224 reuses 11135
        ' from Wintertriticale at 11.
        Add(220, 11132, "Winterhafer")
        Add(224, 11135, "Sommertriticale")
        ' The three Sommerweizen variants 226, 228 and 230 all resolve to 11138.
        Add(226, 11138, "Sommerweizen 12")
        Add(228, 11138, "Sommerweizen 14")
        Add(230, 11138, "Sommerweizen 16")
        Add(232, 11134, "Sommerroggen")
        Add(233, 11159, "Sommerraps")
        Add(234, 11148, "Frühkartoffeln")
        Add(268, 90035, "Süßlupinen")
        Add(275, 11118, "Sudangras")
        Add(276, 11133, "Zuckerhirse")
        Add(277, 11104, "Grünroggen")
        Add(278, 11104, "GPS Tritikale")
        Add(279, 11104, "GPS Hafer")
        Add(280, 11116, "Sonnnenblumen GPS")
        Add(281, 90011, "Kleegras 30:70")
        Add(282, 90011, "Luzernegras 30:70")
        Add(285, 11167, "Feldgras")
        ' 290 and 291, two planting forms, share 11605.
        Add(290, 11605, "Erdbeere Pflanz grün")
        Add(291, 11605, "Erdbeere Pflanz frigo")
        ' This second "Hopfen" label maps 292 to 11155, while 70 maps to 11122; lookup goes only
        ' by legacy number, so identical labels do not imply identical entries.
        Add(292, 11155, "Hopfen")
        Add(293, 11165, "Tabak virgin")
        ' Artischocke shares 11428 with Rote Rüben rübe at 114.
        Add(294, 11428, "Artischocke")
        Add(295, 11389, "Basilikum")
        Add(296, 11214, "Batavia")
        Add(297, 11197, "Endivien")
        Add(298, 11492, "Mairüben")
        Add(299, 11205, "Mangold")
        Add(300, 11470, "Pastinake")
        Add(301, 11471, "Petersilienwurzel")
        Add(302, 11447, "Spargel 16 Pflanz")
        Add(303, 11451, "Spargel 16 3.Jahr")
        Add(304, 11453, "Spargel 16 ab 4. Jahr")
        Add(305, 11448, "Spargel 20 Pflanz")
        Add(306, 11450, "Spargel 20 2. Jahr")
        Add(307, 11452, "Spargel 20 3. Jahr")
        Add(308, 11454, "Spargel ab 4. Jahr")
        Add(309, 11276, "Speisekürbis")
        Add(310, 11384, "Weißkohl Industrie")
        Add(311, 11515, "Zwiebel trocken")
        Add(332, 11536, "Brombeere")
        Add(333, 11552, "Stachelbeere")
        Add(334, 11539, "Heidelbeere")
        Add(352, 11494, "Teltower Rübchen")
        Add(353, 11437, "Rhabarber 1. Jahr")
        Add(354, 11438, "Rhabarber 2. Jahr")
        Add(355, 11440, "Rhabarber 4. Jahr")
        Add(357, 90021, "Weide int")
        Add(358, 90020, "Weide ext")
        Add(359, 90013, "Weide 60")
        Add(360, 90015, "Weide 20")
        Add(362, 11604, "Erdbeere nach Ernte")
        ' Blattsalate at 366 shares 11226 with Sonstige Blatt at 86, and Lollo Bionda at 369 below
        ' reuses 11225 from 367.
        Add(366, 11226, "Blattsalate")
        Add(367, 11225, "Eichballt grün")
        ' Eichblatt rot at 368 shares 11227 with Lollo Rosso at 98.
        Add(368, 11227, "Eichblatt rot")
        Add(369, 11225, "Lollo Bionda")
        Add(401, 11554, "Apfel")
        Add(402, 11555, "Birne")
        Add(403, 11558, "Quitte")
        Add(411, 11568, "Süßkirsche")
        Add(412, 11567, "Sauerkirsche")
        Add(413, 11577, "Zwetschge")
        Add(414, 11569, "Mirabelle")
        Add(417, 11571, "Pfrisiche")
        Add(418, 11566, "Aprikose")

    End Sub

    Private Sub Add(PfAltID As Integer, Valnonia As Integer, name As String)
        ' Assigning through the indexer means a repeated legacy number replaces the earlier
        ' Mapping instead of throwing, so the last Add for a number wins.
        NummernMAP(PfAltID) = New Mapping(PfAltID, Valnonia, name)
    End Sub
    ''' <summary>
    ''' Record of one Add call: AltId and Valnonia hold the legacy and catalogue numbers, and Name
    ''' holds the label; lookups read only Valnonia, since the dictionary key already carries the
    ''' legacy number.
    ''' </summary>
    Public Class Mapping

        Sub New(a As Integer, b As Integer, n As String)
            AltId = a
            Valnonia = b
            Name = n
        End Sub
        Public AltId As Integer
        Public Valnonia As Integer
        Public Name As String

    End Class
End Class
