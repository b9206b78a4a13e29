Namespace Stammdaten
    ''' <summary>
    ''' Growth-stage scales, one entry per crop group, keyed by integer id.
    ''' </summary>
    Public Class BBCHtyp
        Inherits StammdatenMaster

        ''' <summary>
        ''' Ids are not contiguous: they run 150–158, 160–164 and 170–178. Callers must look entries
        ''' up by id and never assume that every number from 150 to 178 exists.
        ''' </summary>
        Sub New()
            ' Entry 150 is the general scale for mono- and dicotyledonous plants as a whole, while
            ' every entry after it names a single crop or crop group, so 150 serves a plant with
            ' no dedicated scale here.
            Add(150, "Phänologische Entwicklungsstadien mono- und dikotyler Pflanzen")
            ' The block from 151 to 158 holds arable crops: cereals, maize, rape, faba bean,
            ' sunflower, beet, potato and hop.
            Add(151, "Phänologische Entwicklungsstadien des Getreides")
            Add(152, "Phänologische Entwicklungsstadien von Mais")
            Add(153, "Phänologische Entwicklungsstadien von Raps")
            Add(154, "Phänologische Entwicklungsstadien der Faba-Bohne")
            Add(155, "Phänologische Entwicklungsstadien der Sonnenblume")
            Add(156, "Phänologische Entwicklungsstadien der Beta-Rüben")
            Add(157, "Phänologische Entwicklungsstadien der Kartoffel")
            Add(158, "Phänologische Entwicklungsstadien des Hopfen")
            ' The block from 160 to 164 holds fruit and vine: pome fruit, stone fruit, currant,
            ' strawberry and grapevine.
            Add(160, "Phänologische Entwicklungsstadien des Kernobstes")
            Add(161, "Phänologische Entwicklungsstadien des Steinobstes (Prunus-Arten)")
            Add(162, "Phänologische Entwicklungsstadien der Johannisbeere (Ribes-Arten)")
            Add(163, "Phänologische Entwicklungsstadien der Erdbeere")
            Add(164, "Phänologische Entwicklungsstadien der Weinrebe")
            ' The block from 170 to 178 holds vegetables, running from pea and bean through bulb,
            ' root and leaf groups to brassicas, cucurbits and nightshades.
            Add(170, "Phänologische Entwicklungsstadien der Erbse")
            Add(171, "Phänologische Entwicklungsstadien der Bohne (Buschbohne und Stangenbohne)")
            Add(172, "Phänologische Entwicklungsstadien von Zwiebelgemüse (Zwiebel, Porree, Knoblauch, Schalotte)")
            Add(173, "Phänologische Entwicklungsstadien von Wurzel- und Knollengemüse")
            Add(174, "Phänologische Entwicklungsstadien von Blattgemüse (kopfbildend)")
            Add(175, "Phänologische Entwicklungsstadien von Blattgemüse (nicht kopfbildend; Spinat, Feldsalat, Grünkohl)")
            Add(176, "Phänologische Entwicklungsstadien sonstiger Kohlgemüsearten")
            Add(177, "Phänologische Entwicklungsstadien der Gurkengewächse")
            ' The calls run in ascending id order and add 23 entries in all, with 178 the highest
            ' id.
            Add(178, "Phänologische Entwicklungsstadien der Nachtschattengewächse")
        End Sub
    End Class
End Namespace
