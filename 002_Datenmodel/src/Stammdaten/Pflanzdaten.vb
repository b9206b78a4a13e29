' Fixed lookup lists for planting and plant protection records, each held in a class whose
' constructor fills it with key and label pairs through the Add method inherited from its base.
' PflanzgutHerkunft, PflanzgutTyp, PflanzSystem and PSMEndeStatus take whole-number keys and
' derive from StammdatenMaster, while PSNutzCode takes short text codes and derives from
' StammdatenMasterString. Every pair shown is written directly into a constructor, so creating an
' instance is the only step before its entries exist, and changing a label or adding a key means
' editing the matching constructor here.
Imports MySql.Data.MySqlClient

Namespace Stammdaten
    ''' <summary>
    ''' Origin of planting material, kept as a two-entry list with whole-number keys.
    ''' </summary>
    Public Class PflanzgutHerkunft
        Inherits StammdatenMaster

        ''' <summary>
        ''' The key comes first and the label second in each call, so key 0 is paired with
        ''' konventionell and key 1 with bio; a third origin would need another call with key 2.
        ''' </summary>
        Public Sub New()
            Add(0, "konventionell")
            Add(1, "bio")
        End Sub

    End Class

    ''' <summary>
    ''' Form in which young plants are supplied, with four whole-number keys.
    ''' </summary>
    Public Class PflanzgutTyp
        Inherits StammdatenMaster

        ''' <summary>
        ''' Keys run without gaps from 0 to 3 in the order of the calls, for example key 2 pairs
        ''' with Frigo; a new type placed after Tray would continue with key 4.
        ''' </summary>
        Public Sub New()
            Add(0, "Grünpflanzen")
            Add(1, "Topfgrün")
            Add(2, "Frigo")
            Add(3, "Tray")
        End Sub

    End Class

    ''' <summary>
    ''' Layout of the planted field, with four whole-number keys.
    ''' </summary>
    Public Class PflanzSystem
        Inherits StammdatenMaster

        ''' <summary>
        ''' As in PflanzgutTyp, the keys run from 0 to 3; key 1 pairs with Einzeldamm and key 2 with
        ''' Doppeldamm, so the two ridge forms sit next to each other.
        ''' </summary>
        Public Sub New()
            Add(0, "ebenerdig")
            Add(1, "Einzeldamm")
            Add(2, "Doppeldamm")
            Add(3, "Beetkultur")
        End Sub

    End Class

    ''' <summary>
    ''' End-of-approval state for a plant protection product, with eight whole-number keys.
    ''' </summary>
    Public Class PSMEndeStatus
        Inherits StammdatenMaster

        ''' <summary>
        ''' Key 0 is added first and pairs with the empty label, while keys 1 to 7 each carry a
        ''' reason text, so 0 is the one entry with no wording of its own.
        ''' </summary>
        Public Sub New()
            Add(0, "")
            Add(1, "Zeitablauf; erneute Zulassung")
            Add(2, "Zulassungsende durch Zeitablauf")
            Add(3, "Antragsgemäß widerrufen")
            Add(4, "Zulassung von Amts wegen widerrufen")
            Add(5, "Vertriebserweiterung zurückgezogen")
            Add(6, "Zugelassen, ruht aber")
            ' Key 7 is the highest in this list; its label contains a fixed cut-off in its text,
            ' so the wording must be edited here if that text changes.
            Add(7, "Zulassung ausgelaufen vor 1.1.2023")
        End Sub

    End Class

    ''' <summary>
    ''' Usage codes for crops, keyed by short text codes instead of numbers, which is why the base
    ''' is StammdatenMasterString.
    ''' </summary>
    Public Class PSNutzCode
        Inherits StammdatenMasterString

        ''' <summary>
        ''' Each call pairs one text code with one German label; the codes are distinct throughout
        ''' the list, but some labels appear under more than one code, so a label cannot be used to
        ''' find its code uniquely.
        ''' </summary>
        Public Sub New()
            Add("NGFRI", "frisch")
            Add("NPNNF", "Nicht für die Erzeugung von Futtermitteln")
            Add("KO02331", "Verwendung der Samen")
            Add("NMSCH", "Nutzung mit Schote")
            Add("NOSCH", "Nutzung ohne Schote")
            Add("KO0172", "Verwendung mit Schale; auch bei Arten und Sorten mit normalerweise ungenießbarer Schale bei vorzeitiger Ernte")
            Add("KO0173", "Verwendung ohne Schale")
            Add("NRGTX", "Golfplätze: Tees")
            Add("NRGRX", "Golfplätze: Roughs")
            Add("NRGRS", "Golfplätze: Semi-Roughs")
            ' KO111 pairs with Körnerraps; the maize codes further down (KO001, KO002, KO005,
            ' KO003, KO004) are spread over the list, so entries are not grouped or sorted by
            ' their code.
            Add("KO111", "Körnerraps")
            Add("NPBKP", "zur Biokraftstoffproduktion")
            Add("NPAVZ", "Nutzung als Vorkultur zu Zierpflanzen zur Reduktion des Besatzes mit wandernden Wurzelnematoden")
            Add("NNANT", "Ausgenommen Nordmann-Tanne")
            Add("KO0250", "Vermehrungsgut")
            Add("KO0243", "Gründüngung")
            Add("NPATF", "Nutzung alsTierfutter, frisch")
            Add("NPATT", "Nutzung alsTierfutter, trocken")
            Add("NPIFB", "inklusive Flageolet-Bohnen")
            Add("NLXXX", "Lebensmittel")
            Add("NNRBZ", "Ausgenommen rot oder blau blühende Zierpflanzen")
            Add("NNRSX", "Ausgenommen Schnittrosen")
            Add("NNSXX", "Ausgenommen Saatgut")
            Add("NNWBK", "Ausgenommen Weihnachtsbaumkulturen")
            Add("NOHUE", "Nutzung ohne Hülse")
            Add("NPAAX", "Nutzung als Arzneipflanze")
            Add("NPABM", "Nutzung als Bundmöhre")
            Add("NPABU", "Nutzung als Bundsellerie")
            Add("NPABX", "Nutzung als Blattsellerie")
            Add("NNPXX", "Ausgenommen Pflanzgut")
            Add("ZVFXX", "Zum Frischverzehr")
            Add("PSWXX", "Erzeugung von Schnittware")
            Add("NPSXX", "Stängelnutzung")
            ' NMBMH pairs with Nutzung Bohnen mit Hülse, the same label that NBMHU receives later,
            ' so these two codes show identical text.
            Add("NMBMH", "Nutzung Bohnen mit Hülse")
            Add("KABXX", "Bulbenanzucht")
            Add("NEFSX", "In Beständen zur Futtererzeugung")
            Add("KCSCH", "Schnittchrysanthemen")
            Add("KWSXX", "Weihnachtsbaum- und Schmuckreisigkulturen")
            Add("KXSXX", "Schmuckreisigkulturen")
            Add("KXWXX", "Weihnachtsbaumkulturen")
            Add("NAFTX", "Feldanbau für Treiberei")
            Add("NEKXG", "In Beständen zur Kornerzeugung, ausgenommen Grünkern")
            Add("NEPEX", "zur Pflanzguterzeugung")
            Add("NEPNR", "In Beständen zur Pflanzguterzeugung; mit Nachbau entsprechend resistenter Sorten")
            Add("NEPXX", "In Beständen zur Pflanzguterzeugung")
            Add("NERRX", "Zur Erzeugung von Roll-/Fertigrasen")
            Add("NESAB", "In Beständen zur Saatguterzeugung; im Ansaatjahr als Blanksaat")
            Add("NESAU", "In Beständen zur Saatguterzeugung; im Ansaatjahr als Untersaat")
            Add("NGFXX", "Verwendung als Frischgemüse")
            Add("NESGX", "In Beständen zur Samengewinnung")
            Add("NESSX", "In Beständen zur Saatguterzeugung; im Samenjahr")
            Add("NESXX", "In Beständen zur Saatguterzeugung")
            Add("NESZS", "Zur Saatguterzeugung")
            Add("NGGTX", "getrocknet")
            Add("NGHFX", "Hülsengemüse (frisch)")
            Add("NGHTX", "Hülsenfrüchte trocken")
            Add("NGTXX", "Verwendung als Trockengemüse")
            Add("NMGSX", "Mit genießbarer Schale")
            Add("NMHUE", "Nutzung mit Hülse")
            Add("NMUSX", "Mit ungenießbarer Schale")
            Add("NNCLX", "Ausgenommen langtriebige Chrysanthemen")
            Add("NNEPX", "Ausgenommen zur Pflanzguterzeugung")
            Add("NNESB", "Ausgenommen zur Saatguterzeugung und zu Brauzwecken")
            Add("NPBSX", "Nutzung von Blättern und Stängel")
            Add("NBMHU", "Nutzung Bohnen mit Hülse")
            Add("NNGUR", "Ausgenommen Gewürzgurken")
            Add("NPFRH", "Nutzung der Früchte (Hagebutten)")
            Add("KO0043", "Jungpflanzen zur Aufforstung von Wäldern")
            Add("NNESK", "Ausgenommen zur Saatguterzeugung und zu Brauzwecken (Kornfeuchte < 25 %)")
            Add("NNESX", "Ausgenommen zur Saatguterzeugung")
            Add("KO014", "Blühpflanzen")
            Add("NPAKN", "Nutzung der Knolle")
            Add("NPWTR", "Wurzelnutzung für Treiberei")
            ' NPWXX pairs with Wurzelnutzung, and KO0235 further down pairs with the same word, so
            ' both codes carry identical text.
            Add("NPWXX", "Wurzelnutzung")
            Add("NPZBX", "Nutzung als Bundzwiebeln")
            Add("NPZTX", "Nutzung als Trockenzwiebel")
            Add("NPZZB", "Nutzung als Trocken- und Bundzwiebel")
            Add("NRAGT", "ausgenommen Golfplätze: Greens und Tees")
            Add("NRGFX", "Golfplätze: Fairways")
            Add("NRGGT", "Golfplätze: Greens und Tees")
            Add("NRGGX", "Golfplätze: Greens")
            Add("NRSXX", "Sportrasen")
            Add("NRZSX", "Zier- und Sportrasen")
            Add("NRZXX", "Zierrasen")
            Add("NPIKX", "zur Inulin- und Kaffeeersatzproduktion")
            ' KO001 covers grain and fodder maize together, while KO002 and KO005 further down
            ' cover each use on its own and KO003 covers silage maize.
            Add("KO001", "Körner- und Futtermais")
            Add("NNACT", "Ausgenommen Cherrytomaten")
            Add("NPAVR", "Nutzung als Vorkultur zu Zier-Rosaceen zur Reduktion des Besatzes mit wandernden Wurzelnematoden")
            Add("NPAVE", "Nutzung als Vorkultur zu Erdbeeren zur Reduktion des Besatzes mit wandernden Wurzelnematoden")
            Add("PASXX", "Schnittgärten")
            Add("SCHRO", "Schnittrosen")
            Add("SCHBL", "Schnittblumen")
            Add("GEGUR", "Gewürzgurke")
            Add("KO002", "Körnermais")
            Add("ZVAXX", "Zum Verzehr")
            Add("KO005", "Futtermais")
            Add("NNEXB", "Ausgenommen zu Brauzwecken")
            Add("NPAMB", "Nutzung als Babymöhre")
            Add("NPPVB", "Vorstufen- und Basispflanzgut")
            Add("NGOEL", "zur Gewinnung von Pflanzenöl")
            Add("NGFAS", "zur Gewinnung von Pflanzenfasern")
            Add("KO003", "Silomais")
            Add("KO004", "ausgenommen Futter- und Silomais")
            Add("KO0601", "einschließlich Grünkernerzeugung")
            Add("SE010", "Hybridsaatguterzeugung")
            Add("NAKUT", "Kurzumtriebsplantage")
            Add("NPAFX", "Nutzung als frisches Kraut")
            Add("NPAGT", "Nutzung als Gewürz und teeähnliches Erzeugnis")
            Add("NPAGX", "Nutzung als Gewürz")
            Add("NPAPK", "Ausgenommen Pflanzkartoffeln")
            Add("NPAPT", "Ausgenommen Pflanz- und Stärkekartoffel")
            Add("NPATK", "Nutzung als Teekraut")
            Add("NESXA", "Ausgenommen in Beständen zur Saatguterzeugung")
            Add("NPABS", "Nutzung als Baby-Leaf-Salat")
            ' APAXS and NPAXS on the next line pair with the same label, so both codes show
            ' identical text.
            Add("APAXS", "Keine Nutzung als Baby-Leaf-Salat")
            Add("NPAXS", "Keine Nutzung als Baby-Leaf-Salat")
            Add("NPSKX", "Saatgut (ausgenommen Kresse)")
            Add("NPSNP", "Speisekartoffeln, ausgenommen Pflanzkartoffeln")
            Add("NPSWI", "Speise-, Wirtschafts- und Industriekartoffeln")
            Add("NPSWP", "Speise-, Wirtschafts- und Industriekartoffeln ausg. Pflanzgut")
            Add("NPTKA", "Stärkekartoffel")
            Add("NPTRX", "Rohtabak")
            Add("NPVXX", "Versandmaterial")
            Add("NPATX", "Nutzung als teeähnliches Erzeugnis")
            ' The grape codes NPAWB, NPAWC and NPAWD differ only by the vine's year of standing in
            ' their labels: up to year 2, from year 3 and from year 4.
            Add("NPAWB", "Nutzung als Kelter- und Tafeltraube bis 2. Standjahr der Weinrebe")
            Add("NPGSX", "Zur Stärkegewinnung")
            Add("NPAWC", "Nutzung als Kelter- und Tafeltraube ab 3. Standjahr der Weinrebe")
            Add("NPAWD", "Nutzung als Kelter- und Tafeltraube ab 4. Standjahr der Weinrebe")
            Add("NPAWK", "Nutzung als Tafel- und Keltertraube")
            Add("NPAWT", "Nutzung als Tafeltrauben")
            Add("NPAWW", "Nutzung als Keltertraube")
            Add("NPAXB", "Keine Nutzung als Babymöhre und Bundmöhre")
            Add("NPAXM", "Keine Nutzung als Bundmöhre")
            Add("NPBBX", "Blatt- und Blütennutzung")
            Add("NPBXX", "Blattnutzung")
            Add("NPFVX", "Vogelfutter")
            Add("NPFXX", "Zum Zwecke der Verfütterung")
            ' From here the KO02xx codes pair with labels close to earlier N-codes, for example
            ' KO0236 Verwendung als Arzneipflanze beside NPAAX Nutzung als Arzneipflanze, and
            ' those labels are not the same text.
            Add("KO0235", "Wurzelnutzung")
            Add("KO0236", "Verwendung als Arzneipflanze")
            Add("KO0237", "Verwendung als teeähnliches Erzeugnis")
            Add("KO0239", "Verwendung als Teekraut")
            Add("KO0240", "Verwendung als Frischgemüse")
            Add("KO0241", "Rasenerneuerung")
            Add("KO0242", "Grünlanderneuerung")
            Add("KO0245", "zur Beweidung oder zum Schnitt")
            Add("KO0248", "Ertragsanlagen")
            Add("NPKXX", "Zur Herstellung von Kaffeeersatz")
            Add("NPLFX", "Faserlein")
            Add("NPLOX", "Öllein")
            Add("NPNNX", "Nicht für die Erzeugung von Nahrungsmitteln")
            Add("NPNRT", "Nutzung als nachwachsender Rohstoff für technische Zwecke")
            Add("NPPBS", "Basispflanzgut")
            Add("NPOBL", "Nutzung ohne Blatt")
            Add("NPPKA", "Pflanzkartoffel")
            Add("NPPXX", "Pflanzgut")
            Add("NPRIN", "Nutzung der Rinde")
            Add("NPRXX", "Rekultivierung")
            Add("NPSFX", "Samen- und Fruchtnutzung")
            Add("NPSKA", "Speisekartoffel")
            Add("AB018", "nicht im Ertrag stehende Anlagen")
            Add("KO0042", "Jungpflanzenanzucht")
            Add("KO0055", "zur Rodung vorgesehen")
            ' KO006 receives the label already given to KWSXX, and KO013 below receives the label
            ' of KXWXX, so each pair of codes shows identical text.
            Add("KO006", "Weihnachtsbaum- und Schmuckreisigkulturen")
            Add("KO0125", "Beet- und Topfkultur")
            Add("KO013", "Weihnachtsbaumkulturen")
            Add("KO016", "Nutzung als Tafel- und Keltertraube")
            Add("KO0160", "Nutzung als Keltertraube")
            Add("KO0161", "Nutzung als Gewürz")
            Add("KO0162", "Nutzung als Gewürz und teeähnliches Erzeugnis")
            ' KO0170 and KO0171 pair with lower-case forms of the labels given to NMGSX and NMUSX,
            ' so those labels differ only in their first letter.
            Add("KO0170", "mit genießbarer Schale")
            Add("KO0171", "mit ungenießbarer Schale")
            Add("KO022", "Erntegut zur Lagerung vorgesehen")
            Add("KO0231", "ausgenommen zur Saatguterzeugung")
            Add("KO0232", "Verwendung von Blättern und  Blüten")
            Add("KO0233", "Verwendung von Früchten und Samen")
            Add("KO0234", "nur Samenverwendung, keine Nutzung als Blattgemüse")
            ' KO02321 is the last pair added; its code extends KO0232, whose label covers leaves
            ' and flowers, while this label covers leaves alone.
            Add("KO02321", "Verwendung von Blättern")
        End Sub
    End Class

End Namespace
