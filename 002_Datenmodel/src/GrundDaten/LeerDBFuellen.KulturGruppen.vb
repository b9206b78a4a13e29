' Fills the crop-group catalogue by calling AddKulturGruppe once per entry, in source order, from
' the single method KulturGruppen of the partial class LeerDBFuellen. Every call passes twelve
' positional arguments: a braced GUID-form id, an optional parent id, a display name, a code of up
' to five letters, a short code, an integer from 1 to 8, a flag, two integers, two more flags and
' a decimal. Entries refer to each other only through the second argument. In this list that
' argument names just two ids, Kernobst and Steinobst, and both of those rows are added earlier in
' the same method. The method keeps no state of its own, so whatever is done with each entry
' happens inside AddKulturGruppe.
Imports Datenmodel.GrundDaten

Namespace GrundDaten
    Partial Public Class LeerDBFuellen

        ''' <summary>
        ''' All arguments are literals, so the call sequence below is the whole behaviour. Ids do
        ''' not run in ascending order: the ids ending 366 to 369 sit among the salad rows, and
        ''' those ending 401 onward come last. Nothing here therefore relies on id order. Every
        ''' first-argument id in this list is distinct, while display names and codes repeat, so a
        ''' new row needs an id not yet used here.
        ''' </summary>
        Public Sub KulturGruppen()

            ' The cereal rows from here to Durum share one shape: sixth argument 1, eighth 151,
            ' ninth 0, tenth True and eleventh False. They differ only in names, codes and the
            ' closing decimal, which runs from 0.5 for Hafer up to 0.81 for Durum.
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000001}", "", "Winterweizen", "TRZAW", "WW", 1, False, 151, 0, True, False, 0.75)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000002}", "", "Roggen", "SECCW", "RW", 1, False, 151, 0, True, False, 0.72)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000003}", "", "Wintergerste", "HORVW", "GW", 1, False, 151, 0, True, False, 0.63)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000004}", "", "Wintertriticale", "TTLWI", "TIW", 1, False, 151, 0, True, False, 0.7)
            ' S.Futtergerste and Braugerste, two lines down, both pass code HORVS and an empty
            ' short code, so that code alone does not pick out one entry; only the id does.
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000005}", "", "S.Futtergerste", "HORVS", "", 1, False, 151, 0, True, False, 0.6)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000006}", "", "Hafer", "AVESA", "HA", 1, False, 151, 0, True, False, 0.5)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000007}", "", "Braugerste", "HORVS", "", 1, False, 151, 0, True, False, 0.7)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000008}", "", "Dinkel", "TRZSP", "", 1, False, 151, 0, True, False, 0.55)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000009}", "", "Durum", "TRZDW", "HWW", 1, False, 151, 0, True, False, 0.81)
            ' Mais leaves the cereal pattern in the eighth and ninth arguments, passing 152 and -1
            ' instead of 151 and 0, but keeps tenth True and a non-zero decimal of 0.77.
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000010}", "", "Mais", "ZEAMX", "M", 1, False, 152, -1, True, False, 0.77)
            ' The two beet rows pass 156, -1, False for the tenth flag and a decimal of 0. They
            ' are the first rows in the list whose tenth argument is False.
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000011}", "", "Gehaltsrüben", "BEAVC", "RU", 1, False, 156, -1, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000012}", "", "Zuckerrüben", "BEAVA", "ZR", 1, False, 156, -1, False, False, 0)
            ' Dauergrünland is the first row with 2 as sixth argument; the only other one is
            ' Magerrasen further down.
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000020}", "", "Dauergrünland", "NNNFW", "", 2, False, 152, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000022}", "", "Senf", "SINAL", "", 1, False, 153, 0, True, False, 0.6)

            ' Getreidestroh passes empty codes, sixth 8 and eighth 0, yet its tenth flag is True
            ' with a decimal of 0. Hopfen and Sommerroggen show the reverse: flag False with a
            ' non-zero decimal. The tenth flag and the decimal are therefore set independently in
            ' this list.
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000023}", "", "Getreidestroh", "", "", 8, False, 0, 0, True, False, 0)

            'nur mit T-Zahl
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000027}", "", "Ackerbohnen", "VICFM", "BA", 1, False, 154, 1, True, False, 0.8)
            ' Erbsen shares its eighth value 170 with Markerbse and Zuckererbse further down,
            ' although those pass 4 rather than 1 as sixth argument. The eighth value is not tied
            ' to the sixth.
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000028}", "", "Erbsen", "PIBSA", "EF", 1, False, 170, 1, True, False, 0.8)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000029}", "", "Soja", "GLXMA", "", 1, False, 150, 1, True, False, 0.7)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000030}", "", "Öllein", "LIUUT", "LN", 1, False, 150, 0, True, False, 0.55)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000031}", "", "Winterraps", "BRSNW", "RAW", 1, False, 153, 0, True, False, 0.6)
            'nur mit T-Zahl
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000032}", "", "Sonnenblumen", "HELAN", "SOL", 1, False, 155, 0, True, False, 0.35)

            'nur mit T-Zahl
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000035}", "", "Kartoffeln", "SOLTU", "K", 1, False, 157, 0, True, False, 0.75)

            ' The three rows with sixth argument 6, these two and the Begrünung row, all pass
            ' empty codes and eighth 0. They differ in the ninth argument: 1 for these two against
            ' 0 for the Begrünung row.
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000040}", "", "Futterzwischenfrüchte ohne Legum.", "", "", 6, False, 0, 1, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000041}", "", "Futterzwischenfrüchte mit Legum.", "", "", 6, False, 0, 1, False, False, 0)

            'Grassland
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000042}", "", "Kleegras", "NNKGS", "", 1, False, 150, 0, False, False, 0)

            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000044}", "", "Leguminosenzwischenfr. (Begrünung)", "", "", 6, False, 0, 0, False, False, 0)

            'Grassland
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000045}", "", "Luzerne", "MEDSA", "", 1, False, 154, 1, False, False, 0)
            ' Luzernegras has no code, while Luzerne above passes MEDSA. Wherever a code is
            ' missing, an empty string literal is passed rather than Nothing.
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000046}", "", "Luzernegras", "", "", 1, False, 150, 1, False, False, 0)

            'Grassland
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000048}", "", "Rotklee", "TRFPR", "", 1, False, 154, 1, False, False, 0)

            ' The three Stilllegung rows repeat every argument except id and display name,
            ' including code YSTIL, so they can only be told apart by id or name. The % and >
            ' characters in the names are plain text.
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000049}", "", "Stilllegung ohne Legum.", "YSTIL", "", 1, False, 150, 1, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000050}", "", "Stilllegung 31-70% Legum.", "YSTIL", "", 1, False, 150, 1, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000051}", "", "Stilllegung >70% Legum.", "YSTIL", "", 1, False, 150, 1, False, False, 0)

            'Grassland
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000052}", "", "Weidelgras", "LOLSS", "", 1, False, 152, 0, False, False, 0)

            ' The display name ends with a space, and that space is part of the string passed, so
            ' an exact name comparison has to include it. The same holds for Borretsch, Goldrute,
            ' Johanniskraut, Mutterkraut, Schöllkraut and Blattsalate.
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000055}", "", "Magerrasen 1 Nut. ", "", "", 2, False, 152, 0, False, False, 0)

            ' Hanf, Kenaf and Miscanthus begin the rows with sixth argument 5. That value is also
            ' passed by Hopfen, Topinambur, Tabak and Blumen further down, so these rows do not
            ' form one contiguous block.
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000064}", "", "Hanf", "CNISA", "", 5, False, 150, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000065}", "", "Kenaf", "HIBCA", "", 5, False, 150, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000066}", "", "Miscanthus", "MISSS", "", 5, False, 150, 0, False, False, 0)

            'Perennial Crop
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000067}", "", "Erdbeere", "FRAAN", "", 3, False, 163, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000068}", "", "Himbeere", "RUBID", "", 3, False, 162, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000069}", "", "Johannisbeere", "RIBRU", "", 3, False, 162, 0, False, False, 0)
            ' Hopfen is the only row with sixth argument 5 that passes a non-zero decimal. It uses
            ' 0.35, the same as Sonnenblumen, and does so with the tenth flag False.
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000070}", "", "Hopfen", "HUMLU", "", 5, False, 158, 0, False, False, 0.35)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000071}", "", "Topinambur", "HELTU", "", 5, False, 150, 0, False, False, 0)

            'Perennial Crop
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000072}", "", "Kernobst", "NNNOK", "", 3, False, 160, 0, True, True, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000073}", "", "Reben (Trauben)", "VITVI", "", 3, False, 164, 0, False, False, 0)
            ' Steinobst and Kernobst, two lines up, are the only rows passing True as eleventh
            ' argument, and they are the two ids that the child rows at the end name as parent.
            ' Kernobst passes True as tenth flag, Steinobst passes False.
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000074}", "", "Steinobst", "NNNOS", "", 3, False, 161, 0, False, True, 0)

            ' Tabak passes 178 as eighth argument, like Aubergine, Paprika and Tomaten, but uses
            ' sixth argument 5 where those use 4.
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000075}", "", "Tabak", "NIOTA", "", 5, False, 178, 1, False, False, 0)

            ' The vegetable rows start here with sixth argument 4, the same value the
            ' Gemüsekulturen grouping row passes. Their eighth values lie between 170 and 178,
            ' except Zuckermais at 152.
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000078}", "", "Aubergine", "SOLME", "", 4, False, 178, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000079}", "", "Blumenkohl", "BRSOB", "", 4, False, 176, 1, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000080}", "", "Brokkoli", "BRSOK", "", 4, False, 176, 1, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000081}", "", "Buschbohnen", "PHSVN", "", 4, False, 171, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000083}", "", "Chicoree", "CICSS", "", 4, False, 175, -1, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000084}", "", "Chinakohl", "BRSPK", "", 4, False, 174, 1, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000085}", "", "Dill", "AFEGR", "", 4, False, 175, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000086}", "", "Eichblatt", "LACSP", "", 4, False, 175, 0, False, False, 0)

            'Leerzeichen wegen Sortierreihenfolge
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000367}", "", "Eichblatt grün", "LACSP", "", 4, False, 175, 0, False, False, 0)
            ' Eichblatt grün, Eichblatt rot and Blattsalate below reuse code LACSP with identical
            ' numbers, so only id and name separate them. Their ids are listed in the order 367,
            ' 368, 366, which shows that list position, not id, sets the sequence of calls.
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000368}", "", "Eichblatt rot", "LACSP", "", 4, False, 175, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000366}", "", "Blattsalate ", "LACSP", "", 4, False, 175, 0, False, False, 0)

            ' Einlegegurke and Gurke share code CUMSA and every numeric argument; only id and name
            ' differ.
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000087}", "", "Einlegegurke", "CUMSA", "", 4, False, 177, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000088}", "", "Eissalat", "LACSA", "", 4, False, 174, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000089}", "", "Endivien", "CICEN", "", 4, False, 174, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000090}", "", "Feldsalat", "VLLLO", "", 4, False, 175, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000091}", "", "Fenchel", "FOEVA", "", 4, False, 175, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000092}", "", "Markerbse", "PIBSM", "", 4, False, 170, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000093}", "", "Zuckererbse", "PIBSZ", "", 4, False, 170, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000094}", "", "Grünkohl", "BRSOC", "", 4, False, 175, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000095}", "", "Gurke", "CUMSA", "", 4, False, 177, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000096}", "", "Kohlrabi", "BRSOG", "", 4, False, 175, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000097}", "", "Kopfsalat", "LACSC", "", 4, False, 174, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000098}", "", "Lollo Rosso", "LACSP", "", 4, False, 175, 0, False, False, 0)
            ' Lollo Bionda takes id ending 369 yet is placed next to Lollo Rosso rather than after
            ' the other high ids, in line with rows being grouped by name.
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000369}", "", "Lollo Bionda", "LACSP", "", 4, False, 175, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000099}", "", "Melone", "CUMME", "", 4, False, 177, -1, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000100}", "", "Möhren", "DAUCS", "", 4, False, 173, 0, False, False, 0)

            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000102}", "", "Paprika", "CPSAN", "", 4, False, 178, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000103}", "", "Petersilie", "PARCR", "", 4, False, 175, 0, False, False, 0)

            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000104}", "", "Porree", "ALLPO", "", 4, False, 172, -1, False, False, 0)

            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000105}", "", "Radicchio", "CICIF", "", 4, False, 174, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000106}", "", "Radies", "RAPSR", "", 4, False, 173, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000107}", "", "Rettich", "RAPSN", "", 4, False, 173, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000110}", "", "Rhabarber", "RHERH", "", 4, False, 175, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000111}", "", "Romana", "LACSO", "", 4, False, 174, 0, False, False, 0)

            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000112}", "", "Rosenkohl", "BRSOF", "", 4, False, 175, -1, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000113}", "", "Rote Rüben", "BEAVX", "", 4, False, 173, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000115}", "", "Rotkohl", "BRSOR", "", 4, False, 174, 1, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000116}", "", "Rucola", "NNNRA", "", 4, False, 175, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000117}", "", "Schnittlauch", "ALLSC", "", 4, False, 175, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000118}", "", "Schwarzwurzel", "SCVHI", "", 4, False, 173, -1, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000119}", "", "Sellerie (Knolle)", "APUGR", "", 4, False, 173, -1, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000121}", "", "Sellerie (Stangen)", "APUGD", "", 4, False, 175, -1, False, False, 0)

            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000122}", "", "Spargel", "ASPOF", "", 4, False, 175, 1, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000123}", "", "Spinat", "SPQOL", "", 4, False, 175, 0, False, False, 0)

            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000124}", "", "Stangenbohnen", "PHSVV", "", 4, False, 171, 0, False, False, 0)

            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000125}", "", "Tomaten", "LYPES", "", 4, False, 178, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000126}", "", "Weißkohl", "BRSOL", "", 4, False, 174, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000127}", "", "Wirsing", "BRSOS", "", 4, False, 174, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000128}", "", "Zucchini", "CUUPG", "", 4, False, 177, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000129}", "", "Zuckerhut", "CICIF", "", 4, False, 174, 0, False, False, 0)
            ' Zuckermais passes sixth 4 with eighth 152, the value Mais uses, and ninth 1 where
            ' Mais passes -1. Its code ZEAMS differs from the Mais code ZEAMX only in the last
            ' letter.
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000130}", "", "Zuckermais", "ZEAMS", "", 4, False, 152, 1, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000131}", "", "Zwiebel", "ALLCE", "", 4, False, 172, -1, False, False, 0)

            ' Rows with sixth argument 7 start here. They pass 0 as eighth argument except
            ' Basilikum, and 0 as ninth argument except Knoblauch and Basilikum, which pass -1.
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000132}", "", "Ackerschachtelhalm", "EQUSS", "", 7, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000133}", "", "Alant", "", "", 7, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000134}", "", "Arzneifenchel", "FOEVD", "", 7, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000135}", "", "Baldrian", "VALOF", "", 7, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000136}", "", "Bergarnika", "ARXMO", "", 7, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000137}", "", "Bergbohnenkraut", "STIHO", "", 7, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000138}", "", "Bibernelle", "PIMSA", "", 7, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000140}", "", "Bockshornklee", "TRKFG", "", 7, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000141}", "", "Bohnenkraut", "STIHO", "", 7, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000152}", "", "Borretsch ", "BOROF", "", 7, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000154}", "", "Brennessel", "URTSS", "", 7, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000157}", "", "Dost", "ORISS", "", 7, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000158}", "", "Drachenkopf", "", "", 7, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000160}", "", "Eibisch", "ALGOF", "", 7, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000162}", "", "Engelwurz", "", "", 7, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000164}", "", "Estragon", "ARTDR", "", 7, False, 0, 0, False, False, 0)
            ' This second Fenchel row repeats the display name and code FOEVA of the vegetable
            ' Fenchel row. It passes 7 instead of 4 and 0 instead of 175, so a match on name or
            ' code alone hits two entries with different values.
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000166}", "", "Fenchel", "FOEVA", "", 7, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000167}", "", "Goldrute ", "SOOVI", "", 7, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000168}", "", "Johanniskraut ", "HYPSS", "", 7, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000170}", "", "Kamille", "MATSS", "", 7, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000172}", "", "Knoblauch", "ALLSA", "", 7, False, 0, -1, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000174}", "", "Kornblume", "CENCY", "", 7, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000176}", "", "Kümmel", "CRYCA", "", 7, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000178}", "", "Liebstöckel", "LEWOF", "", 7, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000179}", "", "Majoran", "MAJHO", "", 7, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000180}", "", "Malve (blau)", "MALVE", "", 7, False, 0, 0, False, False, 0)
            ' Malve and Malve (blau) share code MALVE. Likewise Melisse and Zitronenmelisse share
            ' MLSOF, and Bohnenkraut and Bergbohnenkraut share STIHO.
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000181}", "", "Malve", "MALVE", "", 7, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000182}", "", "Meerrettich", "ARWLA", "", 7, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000185}", "", "Melisse", "MLSOF", "", 7, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000186}", "", "Mutterkraut ", "CHYPA", "", 7, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000187}", "", "Nachtkerze", "OEOBI", "", 7, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000189}", "", "Pfefferminze", "MENPI", "", 7, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000190}", "", "Ringelblume", "CLDOF", "", 7, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000193}", "", "Salbei", "SALOF", "", 7, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000194}", "", "Schabzigerklee", "", "", 7, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000195}", "", "Schafgarbe", "ACHMI", "", 7, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000196}", "", "Schöllkraut ", "CHQMA", "", 7, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000201}", "", "Sonnenhut", "ECESS", "", 7, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000202}", "", "Spitzwegerich", "PLALA", "", 7, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000203}", "", "Steinklee (blau)", "", "", 7, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000204}", "", "Steinklee (gelb)", "MEUOF", "", 7, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000205}", "", "Thymian", "THYVU", "", 7, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000206}", "", "Zitronenmelisse", "MLSOF", "", 7, False, 0, 0, False, False, 0)
            ' This row is one of five with sixth argument 8. Apart from Getreidestroh, whose tenth
            ' flag is True, the other four pass only empty strings, zeros and False after the
            ' name.
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000219}", "", "[nicht festgelegt]", "", "", 8, False, 0, 0, False, False, 0)
            ' Winterhafer, Sommertriticale, Sommerweizen and Sommerroggen pass 1 as eighth
            ' argument where the earlier cereals pass 151. Sommerraps passes 3 where Winterraps
            ' passes 153.
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000220}", "", "Winterhafer", "AVESW", "", 1, False, 1, 0, True, False, 0.5)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000224}", "", "Sommertriticale", "TTLSO", "", 1, False, 1, 0, True, False, 0.6)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000226}", "", "Sommerweizen", "TRZAS", "WS", 1, False, 1, 0, True, False, 0.75)
            ' Sommerroggen passes False as tenth argument but a decimal of 0.68, unlike every
            ' other cereal row, all of which pass True.
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000232}", "", "Sommerroggen", "SECCS", "", 1, False, 1, 0, False, False, 0.68)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000233}", "", "Sommerraps", "BRSNS", "RAS", 1, False, 3, 0, True, False, 0.6)
            ' Blumen has empty codes like the sixth-argument-8 rows but passes 5 and 150, so an
            ' empty code does not imply sixth argument 8.
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000241}", "", "Blumen", "", "", 5, False, 150, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000242}", "", "Sonstiges", "", "", 8, False, 0, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000243}", "", "Eigene Kultur", "", "", 8, False, 0, 0, False, False, 0)

            ' Lupinen carries a short code, LUB, but passes False as tenth flag and 0 as decimal,
            ' unlike Ackerbohnen and Erbsen, which pass True and 0.8.
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000250}", "", "Lupinen", "LUPSS", "LUB", 1, False, 154, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000251}", "", "Sudangras", "SORSS", "", 1, False, 150, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000252}", "", "Zuckerhirse", "PPPPP", "", 1, False, 151, 0, False, False, 0)

            ' These vegetable rows, ids ending 253 to 259, sit after the field crops, so the
            ' vegetable entries are split over two separate blocks of the list.
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000253}", "", "Artischocke", "CYUSC", "", 4, False, 175, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000254}", "", "Batavia", "LACSP", "", 4, False, 174, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000255}", "", "Kohlrübe", "BRSNA", "", 4, False, 173, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000256}", "", "Mangold", "BEAVV", "", 4, False, 175, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000257}", "", "Pastinake", "PAVSA", "", 4, False, 173, -1, False, False, 0)

            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000258}", "", "Petersilienwurzel", "PARCT", "", 4, False, 173, -1, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000259}", "", "Kürbis", "CUUPE", "", 4, False, 177, 0, False, False, 0)

            ' Basilikum is the only row with sixth argument 7 that passes a non-zero eighth value.
            ' Its 175 is the same value as Petersilie, Dill and Schnittlauch.
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000260}", "", "Basilikum", "OCISS", "", 7, False, 175, -1, False, False, 0)

            '11.11.2014 neu
            'Dauerkulturen
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000332}", "", "Brombeere", "RUBFR", "", 3, False, 162, 0, False, False, 0)
            ' The berry rows here pass 3 and 162 like Himbeere and Johannisbeere above. Walnüsse
            ' and Haselnüsse pass 161, the value Steinobst uses.
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000333}", "", "Stachelbeere", "RIBUC", "", 3, False, 162, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000334}", "", "Heidelbeere", "VACCO", "", 3, False, 162, 0, False, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000335}", "", "Walnüsse", "IUGRE", "", 3, False, 161, 0, False, False, 0)

            '21.11.2021 neu
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000336}", "", "Haselnüsse", "CYLAV", "", 3, False, 161, 0, False, False, 0)

            '31.3.2022 neu
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000337}", "", "Holunder", "SAMNI", "", 3, False, 162, 0, False, False, 0)

            ' Weihnachtsbäume passes 8 followed by the same empty, zero and False values as
            ' Sonstiges and Eigene Kultur.
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000349}", "", "Weihnachtsbäume", "", "", 8, False, 0, 0, False, False, 0)

            '26.3.2021 neu
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000351}", "", "Durchwachsene Silphie", "SIPPE", "", 1, False, 150, 0, False, False, 0)

            'Top Gruppierung obstkulturen
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000398}", "", "Obstkulturen", "NNNOO", "", 3, True, 0, 0, False, False, 0)

            'Top Gruppierung gemüsekulturen
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000399}", "", "Gemüsekulturen", "NNNVV", "", 4, True, 0, 0, False, False, 0)

            '25.2.2017 neu

            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000401}", "{AAAAAAAA-AAAA-AAAA-0008-000000000072}", "Apfel", "MABSD", "", 3, False, 160, 0, True, False, 0)
            ' The Obstkulturen and Gemüsekulturen rows above are the only ones passing True as
            ' seventh argument, and no call here names either of them as parent. Apfel, Birne and
            ' Quitte instead name Kernobst, repeating its 3, 160 and tenth flag True.
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000402}", "{AAAAAAAA-AAAA-AAAA-0008-000000000072}", "Birne", "PYUCO", "", 3, False, 160, 0, True, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000403}", "{AAAAAAAA-AAAA-AAAA-0008-000000000072}", "Quitte", "CYDOB", "", 3, False, 160, 0, True, False, 0)

            ' The Steinobst children from here down pass 161 like their parent but True as tenth
            ' flag where the parent passes False. Each child carries its own full set of values
            ' rather than copying the parent's.
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000411}", "{AAAAAAAA-AAAA-AAAA-0008-000000000074}", "Süßkirsche", "PRNAV", "", 3, False, 161, 0, True, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000412}", "{AAAAAAAA-AAAA-AAAA-0008-000000000074}", "Sauerkirsche", "PRNCE", "", 3, False, 161, 0, True, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000413}", "{AAAAAAAA-AAAA-AAAA-0008-000000000074}", "Zwetschge", "PRNDD", "", 3, False, 161, 0, True, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000414}", "{AAAAAAAA-AAAA-AAAA-0008-000000000074}", "Mirabelle", "PRNDS", "", 3, False, 161, 0, True, False, 0)
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000417}", "{AAAAAAAA-AAAA-AAAA-0008-000000000074}", "Pfirsich", "PRNPS", "", 3, False, 161, 0, True, False, 0)
            ' Aprikose closes the list. Every parent id used in this method belongs to a row added
            ' earlier in it, and a new child row placed after its parent keeps that pattern.
            AddKulturGruppe("{AAAAAAAA-AAAA-AAAA-0008-000000000418}", "{AAAAAAAA-AAAA-AAAA-0008-000000000074}", "Aprikose", "PRNAR", "", 3, False, 161, 0, True, False, 0)

        End Sub

    End Class

End Namespace
