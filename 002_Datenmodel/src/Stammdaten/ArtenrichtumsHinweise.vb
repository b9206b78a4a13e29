' Holds the explanatory notes that ArtenreichtumsWerte attaches to its entries, keyed by note id.
' Every nonzero note id that ArtenreichtumsWerte passes to Add has an entry here, and an instance
' must exist before that catalogue is built.
Namespace Stammdaten
	Public Class ArtenrichtumsHinweise
		Inherits StammdatenMaster

		''' <summary>
		''' Adds no members to StammdatenElement.
		''' </summary>
		Public Class ArtenrichtumsHinweis
			Inherits StammdatenElement

		End Class

		Public Sub New()
			' Empty note under id 0; ArtenreichtumsWerte skips the lookup for 0, so this element
			' is never attached.
			Add(0, "")
			Add(1, "kommen auf einem Abschnitt mehrere Arten einer Kennartengruppe vor (z.B. Wiesen- Sauerampfer und Kleiner Sauerampfer), so ergeben diese nur einen Eintrag in der Liste")
			Add(2, "nur Arten mit Rosetten ohne Stängelblätter (ohne Gewöhnlicher Löwenzahn)")
			Add(3, "ohne Kriechender Hahnenfuß")
			Add(4, "ohne Kletten-Labkraut")
			Add(5, "nur Wiesen- ,Wald-, Sumpf-Storchschnabel")

			' Numbered like the Land 8 catalogue entries they explain, e.g. entry 110 uses note
			' 110 and entry 119 uses note 119.
			Add(101, "Wiesen- und Steifer Augentrost")
			Add(110, "Gew.-, Sumpf-Horn-, Hopfen-, Gew. Wund-, Gew. Hufeisenk.")
			Add(112, "Zottiger, Kleiner und Schmalblättriger Klappertopf")
			Add(113, "Kleines-, Öhrchen-Habichtskraut")
			Add(114, "Steifhaariges-, Herbst-Milchkraut, Gew. Ferkelkraut")
			Add(115, "Grüner, Sumpf-, Wiesen- und Weichhaariger Pippau")
			Add(116, "Große und Arznei-Schlüsselblume")
			Add(119, "Berg-, Perücken-, Wiesen-, Schwarze Flockenblume")
			Add(122, "Tag-, Kuckuckslichtnelke")
			Add(124, "Wiesen-, Wald-, Sumpf-, Blut- Storchschnabel")
			Add(126, "Feld-, Sandthymian")
			Add(128, "Kleiner-, Großer Wiesenknopf")
			Add(129, "Knäuel-, Rapunzel-, Wiesen-, Rundblättrige-Glockenblume")
			Add(130, "Sumpf-, Gewöhnliche und Schopfige Kreuzblume")
			Add(132, "Schwarze,Ährige und Kugel-Teuferlskralle")

			' Used only by the Land 6 catalogue block: note 302 for ids 322 and 327, note 301 for
			' the other grouped entries.
			Add(301, "Kennartengruppe")
			Add(302, "(ohne Kriechenden Hahnenfuß) (Kennartgruppe)")
		End Sub

	End Class
End Namespace
