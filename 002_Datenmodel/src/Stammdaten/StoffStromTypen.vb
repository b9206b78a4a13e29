Imports Datenmodel.Stammdaten.StoffStromTypen

Namespace Stammdaten
Partial Public Class StoffStromTypen
    Inherits StammdatenMasterString

    ''' <summary>
    ''' Builds the whole catalogue in the constructor. VB calls the parameterless base constructor
    ''' before this body runs, so whatever MapObject is must already be usable by the time the first
    ''' Add below executes.
    ''' </summary>
    Sub New()

        ' Dung rows follow one pattern. Hauptgruppe is one of Wirtschaftsdünger, org.HD, Kompost
        ' or SO. Detailgruppe is empty. Einheit is always a rate per hectare, and all four flags
        ' are False.
        Add("rasc", "Dung", "Rapsextraktionsschrot", "org.HD", "", "dt/ha", False, False, False, False)
        ' In the slurry Ids the trailing digit only orders the two dry-matter variants of one
        ' slurry. It is not the percentage: gja1 is 7,5 % TS, but gss1 and gzs1 are 5 % TS.
        Add("gjg2", "Dung", "Gülle Jungvieh Grünland, 10% TS", "Wirtschaftsdünger", "", "m³/ha", False, False, False, False)
        ' Every Kompost row (pilz, soko, grko) uses t/ha. For this group, unlike org.HD, the shown
        ' rows do give one unit per group, but Wirtschaftsdünger still mixes t/ha and m³/ha.
        Add("pilz", "Dung", "Pilzsubstrat", "Kompost", "", "t/ha", False, False, False, False)
        ' A rate stored against a dt/ha row such as phyt is ten times finer than t/ha. For
        ' example, 20 entered here is 20 dt/ha, which is 2 t/ha. Any sum across Dung rows has to
        ' convert by Einheit first, because the rows do not share one unit.
        Add("phyt", "Dung", "Phyto Perls", "org.HD", "", "dt/ha", False, False, False, False)
        ' Several Ids differ only by an umlaut, such as pher and phär, or pmhe and pmhä. Any store
        ' or comparison that folds ä, ö, ü or ß to ASCII would merge or lose entries.
        Add("pher", "Dung", "Putenhennen Putenmist (Einstreu) N/P-reduz.", "Wirtschaftsdünger", "", "t/ha", False, False, False, False)
        ' phär is the N/P-reduced twin of pmhä, as pher is of pmhe. Each reduced row and its
        ' standard row have the same group, unit and flags, and differ only in Id and Name.
        Add("phär", "Dung", "Putenhähne Putenmist (Einstreu) N/P-reduz.", "Wirtschaftsdünger", "", "t/ha", False, False, False, False)
        ' Every SO row (pflhi, bohil, sonst, abfal, kulsu) is given in t/ha. No SO row uses dt/ha
        ' or m³/ha.
        Add("pflhi", "Dung", "Pflanzenhilfsmittel", "SO", "", "t/ha", False, False, False, False)
        ' The standard turkey-manure rows pmhe and pmhä sit apart from their reduced twins in the
        ' list. The key alone pairs them, so the list position carries no meaning.
        Add("pmhe", "Dung", "Putenhennen Putenmist (Einstreu)", "Wirtschaftsdünger", "", "t/ha", False, False, False, False)
        ' Digestate comes as a liquid and solid pair, like sewage sludge: gäfl in m³/ha here and
        ' gäfe in t/ha further down. Each Wirtschaftsdünger row in m³/ha is a slurry, a liquid
        ' manure, liquid sludge or liquid digestate.
        Add("gäfl", "Dung", "Biogasanlagengärrückstand flüssig", "Wirtschaftsdünger", "", "m³/ha", False, False, False, False)
        ' Sewage sludge is split at 15 % TM. The solid form (klfe) is given in t/ha and the liquid
        ' form (klfl, below 15 %) in m³/ha.
        Add("klfe", "Dung", "Klärschlamm fest (größer 15 % TM)", "Wirtschaftsdünger", "", "t/ha", False, False, False, False)
        ' Cattle slurries (gbu, gja, gjg, gma, gmg) use 7,5 % TS for digit 1 and 10 % TS for digit
        ' 2, so gbu2 is the 10 % variant.
        Add("gbu2", "Dung", "Gülle Bullenmast, 10% TS", "Wirtschaftsdünger", "", "m³/ha", False, False, False, False)
        Add("bohil", "Dung", "Bodenhilfsstoff", "SO", "", "t/ha", False, False, False, False)
        ' Dry chicken droppings (trhü) and chicken manure with bedding (mihü) are separate rows.
        ' Both are Wirtschaftsdünger in t/ha and cannot be told apart by group, unit or flags.
        Add("trhü", "Dung", "Hühnertrockenkot", "Wirtschaftsdünger", "", "t/ha", False, False, False, False)
        ' Young stock and dairy slurries are split by land use, Ackerland (gja, gma) and Grünland
        ' (gjg, gmg). Bull-fattening and pig slurries have no such split.
        Add("gja1", "Dung", "Gülle Jungvieh Ackerland, 7,5% TS", "Wirtschaftsdünger", "", "m³/ha", False, False, False, False)
        Add("gja2", "Dung", "Gülle Jungvieh Ackerland, 10% TS", "Wirtschaftsdünger", "", "m³/ha", False, False, False, False)
        Add("gjg1", "Dung", "Gülle Jungvieh Grünland, 7,5% TS", "Wirtschaftsdünger", "", "m³/ha", False, False, False, False)
        ' sonst is the catch-all of the SO group, in the same way that wogd is the catch-all of
        ' org.HD. Code that maps free text to an Id can fall back to one of these, depending on
        ' the group wanted.
        Add("sonst", "Dung", "Sonstiger org. Dünger", "SO", "", "t/ha", False, False, False, False)
        ' Pig solid manure has an N/P-reduced row (fesa) and a standard row (fesn). Cattle solid
        ' manure is split by land use instead (ferg, fera), and the other animals have one row
        ' each.
        Add("fesa", "Dung", "Festmist Schweine N/P-reduz.", "Wirtschaftsdünger", "", "t/ha", False, False, False, False)
        ' Grain legumes such as ersc, absc and lusc appear here as organic fertiliser (org.HD).
        ' The same plants as crops (kerb, aboh, lupi) and as seed are separate Ids with their own
        ' flags.
        Add("ersc", "Dung", "Erbsen (Korn)", "org.HD", "", "dt/ha", False, False, False, False)
        ' soko groups the remaining bio-waste composts, while green-waste compost has its own row
        ' (grko). Both are Kompost in t/ha.
        Add("soko", "Dung", "Bioabfallkomposte (sonstige)", "Kompost", "", "t/ha", False, False, False, False)
        Add("feka", "Dung", "Festmist Kaninchen", "Wirtschaftsdünger", "", "t/ha", False, False, False, False)
        ' Oilseed meals such as risc and rasc are org.HD in dt/ha, like the horn, blood and hair
        ' meals below.
        Add("risc", "Dung", "Rizinusschrot", "org.HD", "", "dt/ha", False, False, False, False)
        ' The straw rows sstr, gstr, kstr and hstr are all Wirtschaftsdünger in t/ha, not org.HD,
        ' even though most plant by-products here sit in org.HD.
        Add("sstr", "Dung", "Saatmaisstroh", "Wirtschaftsdünger", "", "t/ha", False, False, False, False)
        Add("fepf", "Dung", "Festmist Pferde", "Wirtschaftsdünger", "", "t/ha", False, False, False, False)
        Add("pmhä", "Dung", "Putenhähne Putenmist (Einstreu)", "Wirtschaftsdünger", "", "t/ha", False, False, False, False)
        ' ferg and fera share group, unit and flags, so only the Id and the Name tell grassland
        ' and arable cattle manure apart.
        Add("ferg", "Dung", "Festmist Rinder, Grünland", "Wirtschaftsdünger", "", "t/ha", False, False, False, False)
        ' gbu1 is the 7,5 % partner of gbu2. Its digit is 1 even though its listed dry matter is
        ' higher than the pig slurries' 5 %.
        Add("gbu1", "Dung", "Gülle Bullenmast, 7,5% TS", "Wirtschaftsdünger", "", "m³/ha", False, False, False, False)
        Add("fesc", "Dung", "Festmist Schafe", "Wirtschaftsdünger", "", "t/ha", False, False, False, False)
        Add("fesn", "Dung", "Festmist Schweine Standard", "Wirtschaftsdünger", "", "t/ha", False, False, False, False)
        Add("fezi", "Dung", "Festmist Ziegen", "Wirtschaftsdünger", "", "t/ha", False, False, False, False)
        ' flei follows the usual org.HD pattern, dt/ha with every flag False.
        Add("flei", "Dung", "Fleischknochenmehl", "org.HD", "", "dt/ha", False, False, False, False)
        ' The unit cannot be derived from Hauptgruppe. Most org.HD rows use dt/ha, but säme, trtr
        ' and hohä in the same group use t/ha.
        Add("säme", "Dung", "Sägemehl", "org.HD", "", "t/ha", False, False, False, False)
        ' Pig liquid manure has only the Standard row jasc, with no N/P-reduced twin. Cattle
        ' liquid manure is jari.
        Add("jasc", "Dung", "Jauche Schweine Standard", "Wirtschaftsdünger", "", "m³/ha", False, False, False, False)
        Add("fera", "Dung", "Festmist Rinder, Acker", "Wirtschaftsdünger", "", "t/ha", False, False, False, False)
        ' The catalogue stores no threshold value. The 15 % split exists only in the two Names, so
        ' any code choosing between klfe and klfl must apply the rule itself.
        Add("klfl", "Dung", "Klärschlamm flüssig (kleiner 15 % TM)", "Wirtschaftsdünger", "", "m³/ha", False, False, False, False)
        ' Pig slurries use 5 % TS for digit 1 and 7,5 % TS for digit 2. The cattle slurries use
        ' 7,5 % and 10 %, so the same digit means a different dry matter depending on the animal.
        Add("gss1", "Dung", "Gülle Schweinemast Standard, 5% TS", "Wirtschaftsdünger", "", "m³/ha", False, False, False, False)
        Add("gss2", "Dung", "Gülle Schweinemast Standard, 7,5% TS", "Wirtschaftsdünger", "", "m³/ha", False, False, False, False)
        ' The Name "Getreidestroh" also belongs to the FuMi row fgstr. Names are not unique across
        ' the catalogue, so a lookup by Name can match more than one row.
        Add("gstr", "Dung", "Getreidestroh", "Wirtschaftsdünger", "", "t/ha", False, False, False, False)
        Add("trtr", "Dung", "Traubentrester", "org.HD", "", "t/ha", False, False, False, False)
        ' gzr2 pairs with gzr1 (5 %) further down. Pairs are linked only by the shared Id stem,
        ' not by their position.
        Add("gzr2", "Dung", "Gülle Schweinezucht N/P-reduziert, 7,5% TS", "Wirtschaftsdünger", "", "m³/ha", False, False, False, False)
        ' gäfe is the solid form of digestate, in t/ha, matching the solid sewage sludge klfe.
        Add("gäfe", "Dung", "Biogasanlagengärrückstand fest", "Wirtschaftsdünger", "", "t/ha", False, False, False, False)
        Add("gzs1", "Dung", "Gülle Schweinezucht Standard, 5% TS", "Wirtschaftsdünger", "", "m³/ha", False, False, False, False)
        ' kstr (grain-maize straw) and sstr (seed-maize straw) are different rows with the same
        ' group, unit and flags.
        Add("kstr", "Dung", "Körnermaisstroh", "Wirtschaftsdünger", "", "t/ha", False, False, False, False)
        Add("hape", "Dung", "Haarmehl", "org.HD", "", "dt/ha", False, False, False, False)
        Add("gzr1", "Dung", "Gülle Schweinezucht N/P-reduziert, 5% TS", "Wirtschaftsdünger", "", "m³/ha", False, False, False, False)
        Add("hogr", "Dung", "Horngrieß", "org.HD", "", "dt/ha", False, False, False, False)
        Add("hohä", "Dung", "Hopfenhäcksel", "org.HD", "", "t/ha", False, False, False, False)
        Add("home", "Dung", "Hornmehl", "org.HD", "", "dt/ha", False, False, False, False)
        Add("hosp", "Dung", "Horndünger", "org.HD", "", "dt/ha", False, False, False, False)
        Add("hstr", "Dung", "Hanfstroh", "Wirtschaftsdünger", "", "t/ha", False, False, False, False)
        ' Field beans appear three times with different wording: absc "Ackerbohnen (Korn)", aboh
        ' "Ackerbohnen Körner" and saboh "Ackerbohnen". Matching by Name across categories fails.
        Add("absc", "Dung", "Ackerbohnen (Korn)", "org.HD", "", "dt/ha", False, False, False, False)
        Add("jari", "Dung", "Jauche Rinder", "Wirtschaftsdünger", "", "m³/ha", False, False, False, False)
        ' abfal is an SO row in t/ha with every flag False, the same pattern as the other SO rows.
        Add("abfal", "Dung", "Abfälle zur Beseitigung", "SO", "", "t/ha", False, False, False, False)
        Add("gzs2", "Dung", "Gülle Schweinezucht Standard, 7,5% TS", "Wirtschaftsdünger", "", "m³/ha", False, False, False, False)
        Add("gmg2", "Dung", "Gülle Milchvieh Grünland, 10% TS", "Wirtschaftsdünger", "", "m³/ha", False, False, False, False)
        Add("blut", "Dung", "Blutmehl", "org.HD", "", "dt/ha", False, False, False, False)
        Add("gma1", "Dung", "Gülle Milchvieh Ackerland, 7,5% TS", "Wirtschaftsdünger", "", "m³/ha", False, False, False, False)
        Add("bios", "Dung", "Biosol", "org.HD", "", "dt/ha", False, False, False, False)
        Add("gma2", "Dung", "Gülle Milchvieh Ackerland, 10% TS", "Wirtschaftsdünger", "", "m³/ha", False, False, False, False)
        Add("mihü", "Dung", "Hühnermist (Einstreu)", "Wirtschaftsdünger", "", "t/ha", False, False, False, False)
        ' wogd is the catch-all of org.HD and uses dt/ha, like most rows of that group.
        Add("wogd", "Dung", "weitere org. Dünger", "org.HD", "", "dt/ha", False, False, False, False)
        Add("gmg1", "Dung", "Gülle Milchvieh Grünland, 7,5% TS", "Wirtschaftsdünger", "", "m³/ha", False, False, False, False)
        Add("kulsu", "Dung", "Kultursubstrat", "SO", "", "t/ha", False, False, False, False)
        ' Pig-fattening slurry has four Ids: gss1 and gss2 (Standard) and gmr1 and gmr2
        ' (N/P-reduziert). Pig-breeding slurry likewise has gzs1, gzs2, gzr1 and gzr2. All eight
        ' use 5 % for digit 1 and 7,5 % for digit 2.
        Add("gmr1", "Dung", "Gülle Schweinemast N/P-reduziert, 5% TS", "Wirtschaftsdünger", "", "m³/ha", False, False, False, False)
        ' vina is an org.HD row in dt/ha. Its unit follows the group majority, not the physical
        ' form of the material.
        Add("vina", "Dung", "Vinasse Zuckerrüben", "org.HD", "", "dt/ha", False, False, False, False)
        Add("gmr2", "Dung", "Gülle Schweinemast N/P-reduziert, 7,5% TS", "Wirtschaftsdünger", "", "m³/ha", False, False, False, False)
        Add("grko", "Dung", "Grünschnittkomposte", "Kompost", "", "t/ha", False, False, False, False)
        Add("lusc", "Dung", "Lupinen (Korn)", "org.HD", "", "dt/ha", False, False, False, False)
        ' Each Dung row carries a non-empty Einheit, and Dung is the only category that does. A
        ' unit check on any other category finds an empty string.
        Add("mafl", "Dung", "Maltaflor", "org.HD", "", "dt/ha", False, False, False, False)

        ' FuMi rows leave Hauptgruppe, Detailgruppe and Einheit empty. These are stored as empty
        ' strings, not Nothing, so a test for Nothing will not detect a missing group.
        Add("fkg55", "FuMi", "Kleegras (50 : 50)", "", "", "", True, False, True, True)
        ' Each FuMi row has PflanzeGrob False. Roughage rows set Biogas, FutterGrob and
        ' Futtermittel together, while concentrates, liquids and additives such as fmat1 set none.
        Add("fmat1", "FuMi", "MAT (Aufzucht)", "", "", "", False, False, False, False)
        ' Maize silage as feed (fmasi) has the roughage pattern True, False, True, True. The maize
        ' crops in Kult (emai, smaf, smai, kmai, kmbe) each use a different pattern.
        Add("fmasi", "FuMi", "Maissilage", "", "", "", True, False, True, True)
        ' In FuMi, FutterGrob True appears only together with Biogas True. A filter on FutterGrob
        ' therefore never yields a FuMi row without Biogas.
        Add("fmani", "FuMi", "Maniok", "", "", "", False, False, False, False)
        Add("fmalz", "FuMi", "Malzkeime", "", "", "", False, False, False, False)
        Add("fmakf", "FuMi", "Maiskleberfutter", "", "", "", False, False, False, False)
        Add("fluzg", "FuMi", "Luzernegrünmehl", "", "", "", False, False, False, False)
        ' flg37, flg55 and flg73 match the Kult rows lg3-7, lg5-5 and lg7-3 by ratio. The two Id
        ' styles differ, so one cannot be built from the other by a string rule.
        Add("flg37", "FuMi", "Luzernegras (30 : 70)", "", "", "", True, False, True, True)
        Add("fkasc", "FuMi", "Kartoffelschlempe, frisch", "", "", "", False, False, False, False)
        ' Feed urea is a FuMi row like the feeds and has the all-False concentrate pattern.
        Add("fharn", "FuMi", "Futterharnstoff", "", "", "", False, False, False, False)
        Add("flg73", "FuMi", "Luzernegras (70 : 30)", "", "", "", True, False, True, True)
        Add("flg55", "FuMi", "Luzernegras (50 : 50)", "", "", "", True, False, True, True)
        Add("fkapü", "FuMi", "Kartoffelpülpe, siliert", "", "", "", False, False, False, False)
        'maschinensilierung, GZ na='Kartoffelpulpe, siliert
        Add("fkaei", "FuMi", "Kartoffeleiweiß", "", "", "", False, False, False, False)
        Add("fleik", "FuMi", "Leinkuchen", "", "", "", False, False, False, False)
        Add("fleis", "FuMi", "Leinextraktionsschrot", "", "", "", False, False, False, False)
        ' Hay (fheuu) is a FuMi roughage row. There is no Kult row named Heu, so hay exists only
        ' as feed.
        Add("fheuu", "FuMi", "Heu", "", "", "", True, False, True, True)
        ' Lucerne has the same split as red clover. fluze here carries the three roughage flags,
        ' while the crop luzer carries only PflanzeGrob.
        Add("fluze", "FuMi", "Luzerne", "", "", "", True, False, True, True)
        Add("fsüßm", "FuMi", "Süßmolke, frisch", "", "", "", False, False, False, False)
        Add("fsaum", "FuMi", "Sauermolke, frisch", "", "", "", False, False, False, False)
        ' The two soya meals differ in Name only, by protein and hulling. Their flags are
        ' identical, so any protein value has to come from the Name text or from elsewhere.
        Add("fsoeg", "FuMi", "Sojaextraktionsschrot, geschält, 48 % RP", "", "", "", False, False, False, False)
        Add("fsoeu", "FuMi", "Sojaextraktionsschrot, ungeschält, 44 % RP", "", "", "", False, False, False, False)
        Add("fsojs", "FuMi", "Sojaschalen", "", "", "", False, False, False, False)
        Add("fhafk", "FuMi", "Haferschälkleie", "", "", "", False, False, False, False)
        Add("fsone", "FuMi", "Sonnenblumenextraktionsschrot, teilgeschält", "", "", "", False, False, False, False)
        ' The digits in the clover-grass and lucerne-grass Ids give the ratio in the order of the
        ' name. fkg37 is 30 : 70 and fkg73 is 70 : 30.
        Add("fkg37", "FuMi", "Kleegras (30 : 70)", "", "", "", True, False, True, True)
        Add("frogg", "FuMi", "Roggengrießkleie", "", "", "", False, False, False, False)
        Add("ftros", "FuMi", "Trockenschnitzel", "", "", "", False, False, False, False)
        Add("fvisa", "FuMi", "Viehsalz", "", "", "", False, False, False, False)
        Add("fweig", "FuMi", "Weizengrießkleie", "", "", "", False, False, False, False)
        Add("fweik", "FuMi", "Weizenkleie", "", "", "", False, False, False, False)
        Add("fweim", "FuMi", "Weizennachmehl", "", "", "", False, False, False, False)
        Add("fzurm", "FuMi", "Zuckerrübenmelasse", "", "", "", False, False, False, False)
        Add("fsoöl", "FuMi", "Sojaöl", "", "", "", False, False, False, False)
        Add("fprgl", "FuMi", "Propylenglykol", "", "", "", False, False, False, False)
        Add("fmels", "FuMi", "Melasseschnitzel", "", "", "", False, False, False, False)
        Add("fmkee", "FuMi", "Maiskeimextraktionsschrot", "", "", "", False, False, False, False)
        ' The four MLF rows number their Ids 1 to 4. The figures that tell them apart (14/3, 16/3,
        ' 18/4, 25/2) are only in Name.
        Add("fmlf1", "FuMi", "MLF 14/3", "", "", "", False, False, False, False)
        Add("fmlf2", "FuMi", "MLF 16/3", "", "", "", False, False, False, False)
        Add("fmlf3", "FuMi", "MLF 18/4", "", "", "", False, False, False, False)
        Add("fmlf4", "FuMi", "MLF 25/2", "", "", "", False, False, False, False)
        Add("frübk", "FuMi", "Rübenkleinteile", "", "", "", False, False, False, False)
        Add("fmolp", "FuMi", "Molke, Permeat", "", "", "", False, False, False, False)
        Add("frogk", "FuMi", "Roggenkleie", "", "", "", False, False, False, False)
        Add("fprsä", "FuMi", "Propionsäure", "", "", "", False, False, False, False)
        Add("fprss", "FuMi", "Pressschnitzel, siliert", "", "", "", False, False, False, False)
        'Maschinensilierung
        Add("frape", "FuMi", "Rapsextraktionsschrot", "", "", "", False, False, False, False)
        Add("frapk", "FuMi", "Rapskuchen, fettarm", "", "", "", False, False, False, False)
        Add("frkle", "FuMi", "Rotklee", "", "", "", True, False, True, True)
        Add("fmat2", "FuMi", "MAT (Mast)", "", "", "", False, False, False, False)
        Add("fmmil", "FuMi", "Magermilch, frisch", "", "", "", False, False, False, False)
        Add("fgesf", "FuMi", "Getreideschlempe, frisch (Weizen)", "", "", "", False, False, False, False)
        ' Field grass as feed (fagra) has the roughage pattern. The field-grass crops agr3 and
        ' agr5 have PflanzeGrob only.
        Add("fagra", "FuMi", "Ackergras (Weidelgras)", "", "", "", True, False, True, True)
        Add("falbr", "FuMi", "Altbrot", "", "", "", False, False, False, False)
        Add("faptr", "FuMi", "Apfeltrester", "", "", "", False, False, False, False)
        ' Cereal straw is the only FuMi roughage with Futtermittel False. A filter on Futtermittel
        ' alone therefore drops it, while a filter on FutterGrob keeps it.
        Add("fgstr", "FuMi", "Getreidestroh", "", "", "", True, False, True, False)
        Add("fbieh", "FuMi", "Bierhefe, flüssig", "", "", "", False, False, False, False)
        Add("fkg73", "FuMi", "Kleegras (70 : 30)", "", "", "", True, False, True, True)
        Add("ffism", "FuMi", "Fischmehl", "", "", "", False, False, False, False)
        Add("fbiet", "FuMi", "Biertreber, siliert", "", "", "", False, False, False, False)
        'Milchsäurevergoren
        Add("fgesg", "FuMi", "Getreideschlempe, getrocknet (Weizen)", "", "", "", False, False, False, False)
        ' Grass cobs (fgrco) count as roughage here, with the same three flags as hay and silage.
        Add("fgrco", "FuMi", "Grascobs", "", "", "", True, False, True, True)
        ' The FuMi grassland rows fgrl1 to fgrl6 carry the biogas and feed flags. The crop rows
        ' grl1 to grl6 in Kult carry only PflanzeGrob, so which Id is chosen decides which flags
        ' apply.
        Add("fgrl1", "FuMi", "Grünland 1 Schnitt", "", "", "", True, False, True, True)
        Add("fgrl2", "FuMi", "Grünland 2 Schnitte", "", "", "", True, False, True, True)
        Add("fgrl3", "FuMi", "Grünland 3 Schnitte", "", "", "", True, False, True, True)
        Add("fgrl4", "FuMi", "Grünland 4 Schnitte", "", "", "", True, False, True, True)
        Add("fgrl5", "FuMi", "Grünland 5 Schnitte", "", "", "", True, False, True, True)
        Add("fgrl6", "FuMi", "Grünland 6 Schnitte", "", "", "", True, False, True, True)
        ' fgrsi is the last FuMi row. A FuMi row has an empty Einheit, so no FuMi amount carries
        ' its unit in this catalogue.
        Add("fgrsi", "FuMi", "Grassilage", "", "", "", True, False, True, True)

        ' Kult rows also leave groups and unit empty. The Id prefix does not reveal the category:
        ' Kult Ids such as fger, fzwol, fekn and früb begin with f like the FuMi Ids, so always
        ' read Kategorie.
        Add("bald", "Kult", "Baldrian (Wurzeln)", "", "", "", True, False, False, False)
        ' In Kult, FutterGrob True occurs only on rows where all four flags are True, such as the
        ' whole-plant rows gpss to gpsh.
        Add("gpss", "Kult", "Ganzpflanze Sonnenblumen (Zitronenreife, FM)", "", "", "", True, True, True, True)
        Add("gpst", "Kult", "Ganzpflanze Triticale (Milch- bis Teigreife, FM)", "", "", "", True, True, True, True)
        Add("gpsw", "Kult", "Ganzpflanze Weizen (Milch- bis Teigreife, FM)", "", "", "", True, True, True, True)
        Add("bärl", "Kult", "Bärlauch (Kraut)", "", "", "", True, False, False, False)
        ' Grassland, pasture, mowing pasture, clover-grass and lucerne-grass crops are flagged
        ' PflanzeGrob only, with Biogas, FutterGrob and Futtermittel False. Where these rows sit
        ' in the list (grl4 comes after grl6) does not affect their Ids.
        Add("grl1", "Kult", "Grünland 1 Schnitt", "", "", "", False, True, False, False)
        Add("grl2", "Kult", "Grünland 2 Schnitte", "", "", "", False, True, False, False)
        Add("grl3", "Kult", "Grünland 3 Schnitte", "", "", "", False, True, False, False)
        Add("gpsm", "Kult", "Sonnenblumen/Mais (Ganzpflanze, FM)", "", "", "", True, True, True, True)
        Add("grl5", "Kult", "Grünland 5 Schnitte", "", "", "", False, True, False, False)
        Add("grl6", "Kult", "Grünland 6 Schnitte", "", "", "", False, True, False, False)
        Add("grro", "Kult", "Grünroggen (FM)", "", "", "", True, True, True, True)
        Add("grl4", "Kult", "Grünland 4 Schnitte", "", "", "", False, True, False, False)
        Add("gpskl", "Kult", "GPS Körnerleguminosen", "", "", "", True, True, True, True)
        Add("basi", "Kult", "Basilikum (Kraut)", "", "", "", True, False, False, False)
        Add("gpsh", "Kult", "Ganzpflanze Hafer (Milchreife, FM)", "", "", "", True, True, True, True)
        Add("gold", "Kult", "Goldrute (Blühhorizont)", "", "", "", True, False, False, False)
        Add("bboh", "Kult", "Buschbohnen", "", "", "", True, False, False, False)
        Add("bera", "Kult", "Bergarnika (Blütenkörbe)", "", "", "", True, False, False, False)
        Add("grss", "Kult", "Grassamen-Vermehrung", "", "", "", True, False, False, False)
        Add("bese", "Kult", "Besenbeifuß (A. scoparia, Kraut)", "", "", "", True, False, False, False)
        Add("arzf", "Kult", "Arzneifenchel (Früchte)", "", "", "", True, False, False, False)
        ' Grains, pulses, beets and potatoes mostly use Biogas and Futtermittel without the two
        ' Grob flags. bger and the other malting barleys follow this pattern as well.
        Add("bger", "Kult", "Sommerbraugerste 10 % RP", "", "", "", True, False, False, True)
        Add("bibe", "Kult", "Bibernelle, Kleine (Wurzeln)", "", "", "", True, False, False, False)
        Add("bluk", "Kult", "Blumenkohl", "", "", "", True, False, False, False)
        Add("bmab", "Kult", "Blaue Malve (Blüten)", "", "", "", True, False, False, False)
        Add("bmak", "Kult", "Blaue Malve (blühendes Kraut)", "", "", "", True, False, False, False)
        Add("berb", "Kult", "Bergbohnenkraut (blühendes Kraut)", "", "", "", True, False, False, False)
        Add("ampk", "Kult", "Ampfer, Krauser (Kraut)", "", "", "", True, False, False, False)
        Add("aboh", "Kult", "Ackerbohnen Körner", "", "", "", True, False, False, True)
        Add("abwe", "Kult", "Winterweizen 14 % RP (A, B)", "", "", "", True, False, False, True)
        Add("acsh", "Kult", "Ackerschachtelhalm (Kraut)", "", "", "", True, False, False, False)
        ' Of the four hop rows, only hopfe (cones only) has Biogas True. The variety rows hopp,
        ' hoph and hopf have every flag False.
        Add("hopp", "Kult", "Hopfen (Perle)", "", "", "", False, False, False, False)
        Add("hoph", "Kult", "Hopfen (Herkules)", "", "", "", False, False, False, False)
        Add("hopfe", "Kult", "Hopfen (nur Dolden)", "", "", "", True, False, False, False)
        Add("hopf", "Kult", "Hopfen (Tettnanger)", "", "", "", False, False, False, False)
        ' agr3 covers both 3 and 4 cuts per year. There is no separate Id for 4 cuts.
        Add("agr3", "Kult", "Ackergras (3 - 4 Schnitte/Jahr)", "", "", "", False, True, False, False)
        Add("agr5", "Kult", "Ackergras (5 Schnitte/Jahr)", "", "", "", False, True, False, False)
        Add("alan", "Kult", "Alant (Wurzeln)", "", "", "", True, False, False, False)
        Add("himt", "Kult", "Sommerhimbeere Tulameen", "", "", "", True, False, False, False)
        Add("himh", "Kult", "Herbsthimbeeren", "", "", "", True, False, False, False)
        Add("arzr", "Kult", "Arzneirhabarber (Wurzeln)", "", "", "", True, False, False, False)
        Add("himg", "Kult", "Sommerhimbeere Glen Ample", "", "", "", True, False, False, False)
        Add("baih", "Kult", "Baikal-Helmkraut (Wurzeln)", "", "", "", True, False, False, False)
        Add("hanf", "Kult", "Hanf (Ganzpflanze)", "", "", "", True, True, True, True)
        Add("hafe", "Kult", "Hafer 11 % RP", "", "", "", True, False, False, True)
        Add("ampw", "Kult", "Ampfer, Wiesen (Blätter)", "", "", "", True, False, False, False)
        Add("anis", "Kult", "Anis (Früchte)", "", "", "", True, False, False, False)
        Add("arti", "Kult", "Artischocke (Kardone, Kraut)", "", "", "", True, False, False, False)
        ' The catch crops split by use. fzwml and fzwol carry all four flags, while the
        ' green-cover rows bzwml and bzwol carry Biogas only.
        Add("fzwml", "Kult", "Futterzwischenfrucht mit Leguminosen", "", "", "", True, True, True, True)
        Add("gurg", "Kult", "Gurke, Folientunnel/Unter Glas (Bodenkulturen)", "", "", "", True, False, False, False)
        Add("boch", "Kult", "Bockshornklee (Samen)", "", "", "", True, False, False, False)
        Add("aswe", "Kult", "Sommerweizen 14 % RP", "", "", "", True, False, False, True)
        Add("aubf", "Kult", "Aubergine, Freiland", "", "", "", True, False, False, False)
        Add("grük", "Kult", "Grünkohl", "", "", "", True, False, False, False)
        Add("grüb", "Kult", "Gehaltsrüben", "", "", "", True, False, False, True)
        Add("aubg", "Kult", "Aubergine, Folientunnel/Unter Glas (Bodenkulturen)", "", "", "", True, False, False, False)
        Add("amar", "Kult", "Amarant (Korn)", "", "", "", True, False, False, True)
        ' Strawberries have four rows. Only erdbe has Biogas True, and erdb, erde and erdp have
        ' every flag False, so the chosen stage changes the flags.
        Add("erdb", "Kult", "Erdbeeren, Frühjahr", "", "", "", False, False, False, False)
        Add("eink", "Kult", "Einkorn", "", "", "", True, False, False, True)
        Add("früb", "Kult", "Futtermassenrüben", "", "", "", True, False, False, True)
        Add("eisa", "Kult", "Salate, Eissalat", "", "", "", True, False, False, False)
        Add("eise", "Kult", "Eisenkraut, Echtes (nicht blüh. Kraut)", "", "", "", True, False, False, False)
        Add("frma", "Kult", "Frauenmantel (blühendes Kraut)", "", "", "", True, False, False, False)
        ' Three maize rows exist with different flags. emai has Biogas only, smaf has all four
        ' flags, and smai (dry matter) has none. Choosing between them changes the flags, not just
        ' the name.
        Add("emai", "Kult", "Energiemais Frischmasse 30 % TS", "", "", "", True, False, False, False)
        Add("emme", "Kult", "Emmer", "", "", "", True, False, False, True)
        Add("ench", "Kult", "Engelwurz, Chinesische (Wurzeln)", "", "", "", True, False, False, False)
        Add("endf", "Kult", "Salate, Endivien, Frisee", "", "", "", True, False, False, False)
        Add("endg", "Kult", "Salate, Endivien, glattblättrig", "", "", "", True, False, False, False)
        Add("eneu", "Kult", "Engelwurz, Europäische (Wurzeln)", "", "", "", True, False, False, False)
        Add("enze", "Kult", "Enzian, Erntejahr (Wurzeln n. 4 Jahren)", "", "", "", True, False, False, False)
        ' Land taken out of production (gaerz here, aaerz further down) has every flag False and
        ' no unit.
        Add("gaerz", "Kult", "Grünland aus der Erzeugung genommen", "", "", "", False, False, False, False)
        Add("erbs", "Kult", "Gemüseerbse", "", "", "", True, False, False, False)
        Add("egur", "Kult", "Gurke, Einleger", "", "", "", True, False, False, False)
        Add("erdbe", "Kult", "Erdbeere", "", "", "", True, False, False, False)
        Add("erde", "Kult", "Erdbeeren, nach Ernte", "", "", "", False, False, False, False)
        Add("erdp", "Kult", "Erdbeeren, Pflanzung", "", "", "", False, False, False, False)
        ' Esparsette has every flag False, unlike the clover and lucerne crops, which carry
        ' PflanzeGrob.
        Add("espa", "Kult", "Esparsette", "", "", "", False, False, False, False)
        Add("estr", "Kult", "Estragon, Deutscher (nicht blüh. Kraut)", "", "", "", True, False, False, False)
        Add("eswe", "Kult", "Sommerweizen 16 % RP", "", "", "", True, False, False, True)
        Add("ewei", "Kult", "Winterweizen 16 % RP (E)", "", "", "", True, False, False, True)
        Add("färd", "Kult", "Färberdistel (Samen)", "", "", "", True, False, False, False)
        Add("fekn", "Kult", "Knollenfenchel", "", "", "", True, False, False, False)
        Add("felg", "Kult", "Feldsalat, großblättrig", "", "", "", True, False, False, False)
        Add("fels", "Kult", "Feldsalat", "", "", "", True, False, False, False)
        Add("fger", "Kult", "Sommerfuttergerste 13 % RP", "", "", "", True, False, False, True)
        ' Gentian with harvest (enze) has Biogas True, and enzi without harvest has every flag
        ' False.
        Add("enzi", "Kult", "Enzian, ohne Ernte", "", "", "", False, False, False, False)
        Add("bzwol", "Kult", "Begrünungszwischenfrucht ohne Leguminosen", "", "", "", True, False, False, False)
        ' The grain mixture geme has every flag False, unlike the single grains, which carry
        ' Biogas and Futtermittel.
        Add("geme", "Kult", "Gemenge (Korn, Leguminosenanteil bis 50 %)", "", "", "", False, False, False, False)
        Add("borr", "Kult", "Borretsch (blühendes Kraut)", "", "", "", True, False, False, False)
        Add("brau", "Kult", "Braunelle (Kraut)", "", "", "", True, False, False, False)
        Add("gark", "Kult", "Gartenkresse (Kraut)", "", "", "", True, False, False, False)
        Add("gale", "Kult", "Galega (Geißraute, Kraut)", "", "", "", True, False, False, False)
        Add("breg", "Kult", "Brennnessel, Große (nicht blüh. Kraut)", "", "", "", True, False, False, False)
        Add("brek", "Kult", "Brennnessel, Kleine (blühendes Kraut)", "", "", "", True, False, False, False)
        Add("fzwol", "Kult", "Futterzwischenfrucht ohne Leguminosen", "", "", "", True, True, True, True)
        Add("brok", "Kult", "Brokkoli", "", "", "", True, False, False, False)
        Add("brom", "Kult", "Brombeeren", "", "", "", True, False, False, False)
        Add("bruk", "Kult", "Brunnenkresse (Kraut)", "", "", "", True, False, False, False)
        Add("brwe", "Kult", "Brauweizen", "", "", "", True, False, False, True)
        Add("frük", "Kult", "Frühkartoffeln", "", "", "", True, False, False, True)
        Add("bzwml", "Kult", "Begrünungszwischenfrucht mit Leguminosen", "", "", "", True, False, False, False)
        Add("eibi", "Kult", "Eibisch (Wurzeln)", "", "", "", True, False, False, False)
        Add("ccmi", "Kult", "Corn-Cob-Mix, CCM", "", "", "", True, False, False, True)
        Add("chik", "Kult", "Chinakohl", "", "", "", True, False, False, False)
        Add("chir", "Kult", "Chicoreerüben", "", "", "", True, False, False, False)
        Add("cwei", "Kult", "Winterweizen 12 % RP (C)", "", "", "", True, False, False, True)
        Add("dilf", "Kult", "Dill, Frischmarkt", "", "", "", True, False, False, False)
        Add("dill", "Kult", "Dill, Industrieware", "", "", "", True, False, False, False)
        Add("dils", "Kult", "Dill, Spitzen, Industrieware (Blattspitzen)", "", "", "", True, False, False, False)
        ' The spelt crop dink pairs with the seed row sdink.
        Add("dink", "Kult", "Dinkel mit Vesen", "", "", "", True, False, False, True)
        Add("dost", "Kult", "Dost, Oregano (blühendes Kraut)", "", "", "", True, False, False, False)
        Add("drac", "Kult", "Drachenkopf (blühendes Kraut)", "", "", "", True, False, False, False)
        Add("duru", "Kult", "Hartweizen (Durumweizen) 15 % RP", "", "", "", True, False, False, True)
        Add("dusi", "Kult", "Durchwachsene Silphie (Frischmasse, 27 % TS)", "", "", "", True, True, True, True)
        Add("bohe", "Kult", "Bohnenkraut, einjährig (blühendes Kraut)", "", "", "", True, False, False, False)
        Add("buwei", "Kult", "Buchweizen (Korn)", "", "", "", True, False, False, True)
        Add("smaf", "Kult", "Silomais Frischmasse 33 % TS", "", "", "", True, True, True, True)
        Add("sebd", "Kult", "Sellerie, Bund-", "", "", "", True, False, False, False)
        Add("sekn", "Kult", "Sellerie, Knollen-", "", "", "", True, False, False, False)
        Add("senb", "Kult", "Senf, Brauner (Samen)", "", "", "", True, False, False, False)
        ' Mustard is split by use. Sareptasenf as a whole plant (senf) has all four flags, the
        ' seed mustards senb and seng have Biogas only, and Körnersenf (köse) has Biogas and
        ' Futtermittel.
        Add("senf", "Kult", "Sareptasenf (Ganzpflanze FM)", "", "", "", True, True, True, True)
        Add("seng", "Kult", "Senf, Gelber (Samen)", "", "", "", True, False, False, False)
        Add("sest", "Kult", "Sellerie, Stangen-", "", "", "", True, False, False, False)
        Add("sieg", "Kult", "Siegesbeckia (blühendes Kraut)", "", "", "", True, False, False, False)
        ' The three chives rows slan, slav and slat all share Biogas only. They differ only by the
        ' cultivation stage in Name.
        Add("slan", "Kult", "Schnittlauch, nach einem Schnitt", "", "", "", True, False, False, False)
        Add("rosm", "Kult", "Rosmarin (nicht blühendes Kraut)", "", "", "", True, False, False, False)
        Add("slav", "Kult", "Schnittlauch, gesät, bis 1. Schnitt", "", "", "", True, False, False, False)
        Add("schö", "Kult", "Schöllkraut (blühendes Kraut)", "", "", "", True, False, False, False)
        Add("smai", "Kult", "Silomais Trockenmasse", "", "", "", False, False, False, False)
        Add("sobst", "Kult", "Steinobst", "", "", "", True, False, False, False)
        Add("soja", "Kult", "Sojabohnen", "", "", "", True, False, False, True)
        Add("sona", "Kult", "Sonnenhut (E.angustifolia, blüh. Kraut)", "", "", "", True, False, False, False)
        Add("sone", "Kult", "Sonnenhut (E.purpurea, blüh. Kraut)", "", "", "", True, False, False, False)
        Add("sonp", "Kult", "Sonnenhut (E.pallida, blüh. Kraut)", "", "", "", True, False, False, False)
        ' sons is the catch-all Kult row and has every flag False, so it adds nothing to any flag
        ' filter.
        Add("sons", "Kult", "sonstige", "", "", "", False, False, False, False)
        ' Asparagus is keyed by standing year. spa1 to spa3 are single years, and spa4 covers year
        ' 4 and every later year.
        Add("spa1", "Kult", "Spargel 1. Standjahr", "", "", "", True, False, False, False)
        Add("spa2", "Kult", "Spargel 2. Standjahr", "", "", "", True, False, False, False)
        Add("slat", "Kult", "Schnittlauch, Anbau für Treiberei", "", "", "", True, False, False, False)
        ' Seed-maize bands by yield: sama below 30, sam1 from 30 to below 40, sam2 from 40 to
        ' below 50, and sam3 at 50 dt/ha and above. A lower bound belongs to the upper band, so
        ' exactly 40 dt/ha is sam2 and exactly 50 dt/ha is sam3. The lowest band is sama, not
        ' sam0.
        Add("sam2", "Kult", "Saatmais (40 bis kleiner 50 dt/ha)", "", "", "", True, False, False, False)
        Add("rotk", "Kult", "Rotkohl", "", "", "", True, False, False, False)
        ' rotkl (crop, PflanzeGrob only) and frkle (FuMi roughage) are separate Ids for red clover
        ' with disjoint flags.
        Add("rotkl", "Kult", "Rotklee", "", "", "", False, True, False, False)
        Add("rotr", "Kult", "Rote Rüben", "", "", "", True, False, False, False)
        ' Of the vine rows, only reben (grapes) has Biogas True. rstr, rgrü, rjun and rbod
        ' describe vineyard management and have every flag False.
        Add("rstr", "Kult", "Reben mit Strohabdeckung", "", "", "", False, False, False, False)
        Add("rucf", "Kult", "Rucola, Feinware", "", "", "", True, False, False, False)
        Add("rucg", "Kult", "Rucola, Grobware", "", "", "", True, False, False, False)
        Add("sabg", "Kult", "Salate, Blatt-, grün (Lollo, Eichblatt, Krul)", "", "", "", True, False, False, False)
        Add("sabl", "Kult", "Salate, Baby Leaf Lettuce", "", "", "", True, False, False, False)
        Add("sabr", "Kult", "Salate, Blatt-, rot (Lollo, Eichblatt, Krul)", "", "", "", True, False, False, False)
        Add("sckl", "Kult", "Schabzigerklee (blühendes Kraut)", "", "", "", True, False, False, False)
        Add("sam1", "Kult", "Saatmais (30 bis kleiner 40 dt/ha)", "", "", "", True, False, False, False)
        Add("schw", "Kult", "Schwarzwurzel", "", "", "", True, False, False, False)
        Add("sam3", "Kult", "Saatmais (größer gleich 50 dt/ha)", "", "", "", True, False, False, False)
        ' Worked band choice: 29 dt/ha gives sama, 30 gives sam1 and 39,9 still gives sam1. The
        ' Ids hold no numbers, so the caller must compare the yield against the bands stated in
        ' Name.
        Add("sama", "Kult", "Saatmais (kleiner 30 dt/ha)", "", "", "", True, False, False, False)
        Add("sapo", "Kult", "Saposhnikovia (Wurzeln)", "", "", "", True, False, False, False)
        Add("sava", "Kult", "Salate, verschiedene Arten", "", "", "", True, False, False, False)
        Add("sblu", "Kult", "Sonnenblumen (Korn)", "", "", "", True, False, False, True)
        Add("johk", "Kult", "Johanniskraut (blühendes Kraut)", "", "", "", True, False, False, False)
        Add("schb", "Kult", "Schlüsselblume (Wurzeln)", "", "", "", True, False, False, False)
        Add("keob", "Kult", "Kernobst", "", "", "", True, False, False, False)
        Add("spba", "Kult", "Spinat, Blatt-, FM, Baby", "", "", "", True, False, False, False)
        Add("salb", "Kult", "Salbei (nicht blühendes Kraut)", "", "", "", True, False, False, False)
        ' Winter and summer turnip rape as whole plants (wrüb, srüb) have Biogas and Futtermittel
        ' but no Grob flag, unlike the other whole-plant rows.
        Add("wrüb", "Kult", "Winterrübsen (Ganzpflanze)", "", "", "", True, False, False, True)
        Add("spa3", "Kult", "Spargel 3. Standjahr", "", "", "", True, False, False, False)
        Add("weif", "Kult", "Weißkohl, Frischmarkt", "", "", "", True, False, False, False)
        Add("weii", "Kult", "Weißkohl, Industrie", "", "", "", True, False, False, False)
        Add("werm", "Kult", "Wermut, Beifuß (nicht blüh. Kraut)", "", "", "", True, False, False, False)
        Add("wger", "Kult", "Winterfuttergerste 13 % RP", "", "", "", True, False, False, True)
        Add("wick", "Kult", "Wicken", "", "", "", True, False, False, True)
        Add("wirs", "Kult", "Wirsing", "", "", "", True, False, False, False)
        Add("wkleg", "Kult", "Wildkräutervermehrung (Leguminose)", "", "", "", True, False, False, False)
        Add("wknle", "Kult", "Wildkräutervermehrung (Nichtleguminosen)", "", "", "", True, False, False, False)
        ' Extensive and intensive pasture (wdex, wdin) use the grassland pattern, PflanzeGrob
        ' only.
        Add("wdex", "Kult", "Weide extensiv", "", "", "", False, True, False, False)
        Add("wrog", "Kult", "Winterroggen 11 % RP", "", "", "", True, False, False, True)
        Add("wbge", "Kult", "Winterbraugerste 10 % RP", "", "", "", True, False, False, True)
        Add("ysop", "Kult", "Ysop (blühendes Kraut)", "", "", "", True, False, False, False)
        Add("zitm", "Kult", "Zitronenmelisse (nicht blüh. Kraut)", "", "", "", True, False, False, False)
        Add("zrüb", "Kult", "Zuckerrüben", "", "", "", True, False, False, True)
        Add("zucc", "Kult", "Zucchini", "", "", "", True, False, False, False)
        Add("zuck", "Kult", "Salate, Zuckerhut", "", "", "", True, False, False, False)
        Add("zucm", "Kult", "Zuckermais", "", "", "", True, False, False, False)
        ' Sweet sorghum as a whole plant (zuhi) has all four flags. Grain sorghum (köhi) has
        ' Biogas and Futtermittel only.
        Add("zuhi", "Kult", "Zuckerhirse (Milch- bis Teigreife der Körner, FM)", "", "", "", True, True, True, True)
        Add("zwbd", "Kult", "Zwiebel, Bund-", "", "", "", True, False, False, False)
        Add("zwet", "Kult", "Zwetschen", "", "", "", True, False, False, False)
        Add("wrap", "Kult", "Winterraps", "", "", "", True, False, False, True)
        Add("süki", "Kult", "Süßkirschen", "", "", "", True, False, False, False)
        Add("scha", "Kult", "Schafgarbe (Blühhorizont)", "", "", "", True, False, False, False)
        Add("spib", "Kult", "Spinat, Blatt-, Standard", "", "", "", True, False, False, False)
        Add("spih", "Kult", "Spinat, Hack, Standard", "", "", "", True, False, False, False)
        Add("spit", "Kult", "Spitzwegerich (Kraut)", "", "", "", True, False, False, False)
        Add("srap", "Kult", "Sommerraps", "", "", "", True, False, False, True)
        Add("srog", "Kult", "Sommerroggen 11 % RP", "", "", "", True, False, False, True)
        Add("srüb", "Kult", "Sommerrübsen (Ganzpflanze)", "", "", "", True, False, False, True)
        Add("stab", "Kult", "Stachelbeeren", "", "", "", True, False, False, False)
        Add("stbo", "Kult", "Stangenbohne, Standard", "", "", "", True, False, False, False)
        Add("wdin", "Kult", "Weide intensiv", "", "", "", False, True, False, False)
        Add("sugr", "Kult", "Sudangras (Hauptkultur, FM)", "", "", "", True, True, True, True)
        ' spa4 is the open-ended asparagus row. Any standing year of 4 or more maps here.
        Add("spa4", "Kult", "Spargel ab 4. Standjahr", "", "", "", True, False, False, False)
        Add("tabv", "Kult", "Tabak, Virgin", "", "", "", True, False, False, False)
        Add("terü", "Kult", "Teltower Rübchen (Herbstanbau)", "", "", "", True, False, False, False)
        Add("thym", "Kult", "Thymian (blühendes Kraut)", "", "", "", True, False, False, False)
        Add("toll", "Kult", "Tollkirsche (Kraut)", "", "", "", True, False, False, False)
        Add("tomf", "Kult", "Tomate, Freiland", "", "", "", True, False, False, False)
        Add("tomg", "Kult", "Tomate, Folientunnel/Unter Glas (Bodenkulturen)", "", "", "", True, False, False, False)
        Add("topi", "Kult", "Topinambur (Knolle)", "", "", "", True, False, False, False)
        Add("trag", "Kult", "Tragant, Chinesischer (Wurzeln)", "", "", "", True, False, False, False)
        Add("trit", "Kult", "Wintertriticale 13 % RP", "", "", "", True, False, False, True)
        Add("stei", "Kult", "Steinklee , Gelber (blühendes Kraut)", "", "", "", True, False, False, False)
        Add("musa", "Kult", "Muskatteller Salbei (blühendes Kraut)", "", "", "", True, False, False, False)
        ' Oil radish as a whole plant (ölre) has every flag False, unlike Sareptasenf, which also
        ' names the whole plant but has all four.
        Add("ölre", "Kult", "Ölrettich (Ganzpflanze)", "", "", "", False, False, False, False)
        Add("majo", "Kult", "Majoran (Kraut)", "", "", "", True, False, False, False)
        Add("mari", "Kult", "Mariendistel (Samen)", "", "", "", True, False, False, False)
        Add("meer", "Kult", "Meerrettich (Wurzeln)", "", "", "", True, False, False, False)
        Add("meld", "Kult", "Melde (Kraut)", "", "", "", True, False, False, False)
        Add("melo", "Kult", "Melone", "", "", "", True, False, False, False)
        ' Miscanthus has all four flags, the same pattern as the forage whole plants.
        Add("misc", "Kult", "Miscanthus", "", "", "", True, True, True, True)
        Add("möhb", "Kult", "Möhren, Bund-", "", "", "", True, False, False, False)
        Add("möhi", "Kult", "Möhren, Industrie", "", "", "", True, False, False, False)
        Add("mäde", "Kult", "Mädesüß (blühendes Kraut)", "", "", "", True, False, False, False)
        Add("möhw", "Kult", "Möhren, Wasch-", "", "", "", True, False, False, False)
        Add("rosk", "Kult", "Rosenkohl", "", "", "", True, False, False, False)
        Add("mutc", "Kult", "Mutterkraut, Chin. (L. jap., blühendes Kraut)", "", "", "", True, False, False, False)
        Add("mutk", "Kult", "Mutterkraut (T. parthenium, blühendes Kraut)", "", "", "", True, False, False, False)
        ' Mowing pasture exists only for 20 % and 60 % pasture share (mw20, mw60). Other shares
        ' have no Id.
        Add("mw20", "Kult", "Mähweide, 20% Weideanteil", "", "", "", False, True, False, False)
        ' Irrigated grain maize (kmbe) has PflanzeGrob True, while non-irrigated kmai does not.
        ' Both have Biogas and Futtermittel True.
        Add("kmbe", "Kult", "Körnermais beregnet 10 % RP", "", "", "", True, True, False, True)
        Add("mw60", "Kult", "Mähweide, 60% Weideanteil", "", "", "", False, True, False, False)
        Add("nach", "Kult", "Nachtkerze (Samen)", "", "", "", True, False, False, False)
        Add("kmai", "Kult", "Körnermais 10 % RP", "", "", "", True, False, False, True)
        ' Crop names write ratios as "70 zu 30", while the FuMi names use "70 : 30". Names
        ' therefore cannot be matched across categories by string equality.
        Add("klg7", "Kult", "Kleegras (70 zu 30)", "", "", "", False, True, False, False)
        Add("lein", "Kult", "Lein, Faserlein, Flachs", "", "", "", True, False, False, False)
        Add("mohn", "Kult", "Mohn (Samen und Kapsel)", "", "", "", True, False, False, False)
        Add("kohr", "Kult", "Kohlrabi", "", "", "", True, False, False, False)
        Add("lave", "Kult", "Lavendel (Blütenähren)", "", "", "", True, False, False, False)
        Add("kürb", "Kult", "Kürbis", "", "", "", True, False, False, False)
        ' The lucerne-grass Ids contain a hyphen (lg3-7). Any code that splits or validates Ids
        ' must allow that character.
        Add("lg3-7", "Kult", "Luzernegras (30 zu 70)", "", "", "", False, True, False, False)
        Add("kümm", "Kult", "Kümmel (Früchte)", "", "", "", True, False, False, False)
        ' Körnersenf uses the grain pattern, Biogas and Futtermittel.
        Add("köse", "Kult", "Körnersenf", "", "", "", True, False, False, True)
        Add("lg5-5", "Kult", "Luzernegras (50 zu 50)", "", "", "", False, True, False, False)
        Add("kors", "Kult", "Koriander (Samen)", "", "", "", True, False, False, False)
        Add("lg7-3", "Kult", "Luzernegras (70 zu 30)", "", "", "", False, True, False, False)
        Add("kork", "Kult", "Koriander (Kraut, Blattnutzung)", "", "", "", True, False, False, False)
        Add("mair", "Kult", "Mairüben (mit Laub)", "", "", "", True, False, False, False)
        Add("kokr", "Kult", "Kornblume (blühendes Kraut)", "", "", "", True, False, False, False)
        Add("papf", "Kult", "Paprika, Freiland", "", "", "", True, False, False, False)
        Add("lieb", "Kult", "Liebstöckel (nicht blüh. Kraut)", "", "", "", True, False, False, False)
        ' Corn-cob silage (likos) uses the grain pattern, not the whole-plant pattern, although it
        ' is a silage.
        Add("likos", "Kult", "Lieschkolbensilage (LKS)", "", "", "", True, False, False, True)
        Add("köhi", "Kult", "Körnerhirse", "", "", "", True, False, False, True)
        Add("lins", "Kult", "Linsen", "", "", "", True, False, False, True)
        Add("löwe", "Kult", "Löwenzahn (Kraut)", "", "", "", True, False, False, False)
        Add("lupi", "Kult", "Süßlupinen", "", "", "", True, False, False, True)
        Add("kobl", "Kult", "Kornblume (Blüten)", "", "", "", True, False, False, False)
        Add("schk", "Kult", "Schwarzkümmel (Samen)", "", "", "", True, False, False, False)
        Add("knob", "Kult", "Knoblauch (Zwiebel ganz)", "", "", "", True, False, False, False)
        Add("kops", "Kult", "Salate, Kopfsalat", "", "", "", True, False, False, False)
        Add("johr", "Kult", "Rote Johannisbeeren (z.B. Rovada)", "", "", "", True, False, False, False)
        Add("ölle", "Kult", "Öllein (Korn)", "", "", "", True, False, False, True)
        Add("kami", "Kult", "Kamille (Blüten, Blühhorizont)", "", "", "", True, False, False, False)
        Add("retj", "Kult", "Rettich, japanisch", "", "", "", True, False, False, False)
        Add("rgrü", "Kult", "Reben, jede 2. Gasse oder ganzflächig begrünt", "", "", "", False, False, False, False)
        ' Rhubarb rows pair by standing year. An s suffix (Austrieb) has Biogas True, and an e
        ' suffix (nach Ernte) has every flag False. Year 1 has only the s row, and rh4 covers year
        ' 4 onward.
        Add("rh1s", "Kult", "Rhabarber 1. Standjahr", "", "", "", True, False, False, False)
        Add("rh2e", "Kult", "Rhabarber 2. Standjahr nach Ernte", "", "", "", False, False, False, False)
        Add("rh2s", "Kult", "Rhabarber 2. Standjahr Austrieb", "", "", "", True, False, False, False)
        Add("rh3e", "Kult", "Rhabarber 3. Standjahr nach Ernte", "", "", "", False, False, False, False)
        Add("rh3s", "Kult", "Rhabarber 3. Standjahr Austrieb", "", "", "", True, False, False, False)
        Add("kapk", "Kult", "Kapuzinerkresse (blühendes Kraut)", "", "", "", True, False, False, False)
        Add("rh4e", "Kult", "Rhabarber ab 4. Standjahr nach Ernte", "", "", "", False, False, False, False)
        Add("retb", "Kult", "Rettich, Bund-", "", "", "", True, False, False, False)
        Add("rh4s", "Kult", "Rhabarber ab 4. Standjahr Austrieb", "", "", "", True, False, False, False)
        ' Giant wheatgrass (ries) has every flag False, although other fresh-mass forage rows
        ' carry all four.
        Add("ries", "Kult", "Riesenweizengras (FM)", "", "", "", False, False, False, False)
        Add("rinb", "Kult", "Ringelblume (Blüten)", "", "", "", True, False, False, False)
        Add("rink", "Kult", "Ringelblume (blühendes Kraut)", "", "", "", True, False, False, False)
        Add("rjun", "Kult", "Reben, Junganlage (2. und 3. Standjahr)", "", "", "", False, False, False, False)
        ' Red clover or lucerne in pure stand (rlre) has every flag False, while rotkl and luzer
        ' alone carry PflanzeGrob.
        Add("rlre", "Kult", "Rotklee/Luzerne in Reinkultur", "", "", "", False, False, False, False)
        Add("romh", "Kult", "Salate, Romana Herzen", "", "", "", True, False, False, False)
        Add("roms", "Kult", "Salate, Romana", "", "", "", True, False, False, False)
        Add("rosa", "Kult", "Rotwurzelsalbei, (Wurzeln)", "", "", "", True, False, False, False)
        Add("johs", "Kult", "Schwarze Johannisbeeren (z.B. Ben Alder)", "", "", "", True, False, False, False)
        Add("pfef", "Kult", "Pfefferminze, Minzen (nicht blüh. Kraut)", "", "", "", True, False, False, False)
        ' The Kult clover-grass Ids klg3, klg5 and klg7 keep only the first digit of the ratio.
        ' The FuMi Ids fkg37, fkg55 and fkg73 keep both, and the Kult lucerne-grass Ids use a
        ' hyphen.
        Add("klg5", "Kult", "Kleegras (50 zu 50)", "", "", "", False, True, False, False)
        Add("klg3", "Kult", "Kleegras (30 zu 70)", "", "", "", False, True, False, False)
        Add("zwtr", "Kult", "Zwiebel, Trocken", "", "", "", True, False, False, False)
        Add("papg", "Kult", "Paprika, Folientunnel/Unter Glas (Bodenkulturen)", "", "", "", True, False, False, False)
        Add("kerb", "Kult", "Erbsen Körner", "", "", "", True, False, False, True)
        Add("aaerz", "Kult", "Acker aus der Erzeugung genommen", "", "", "", False, False, False, False)
        Add("kena", "Kult", "Kenaf", "", "", "", False, False, False, False)
        Add("past", "Kult", "Pastinake", "", "", "", True, False, False, False)
        ' Parsley leaf rows split by cut (peb1 after one cut, petb up to the first cut), like the
        ' chives rows. Both have Biogas only.
        Add("peb1", "Kult", "Petersilie, Blatt-, nach einem Schnitt", "", "", "", True, False, False, False)
        Add("retd", "Kult", "Rettich, deutsch", "", "", "", True, False, False, False)
        Add("pewu", "Kult", "Petersilie, Wurzel-", "", "", "", True, False, False, False)
        ' luzer is the crop counterpart of the FuMi row fluze. Their flag sets do not overlap.
        Add("luzer", "Kult", "Luzerne", "", "", "", False, True, False, False)
        Add("phac", "Kult", "Phacelia", "", "", "", False, False, False, False)
        Add("kebe", "Kult", "Kerbel (Blätter)", "", "", "", True, False, False, False)
        Add("kbbo", "Kult", "Buschbohnen Körner", "", "", "", True, False, False, True)
        ' Main-crop and early potatoes (kart, frük) both carry Biogas and Futtermittel. Only kart
        ' has a seed row (skart).
        Add("kart", "Kult", "Kartoffeln, ab mittelfrüh", "", "", "", True, False, False, True)
        Add("porr", "Kult", "Porree", "", "", "", True, False, False, False)
        Add("radi", "Kult", "Radies", "", "", "", True, False, False, False)
        Add("rads", "Kult", "Salate, Radicchio", "", "", "", True, False, False, False)
        Add("rbod", "Kult", "Reben, ganzflächig Bodenbearbeitung", "", "", "", False, False, False, False)
        ' reben is the last Kult row. Kult rows leave every string except Id, Kategorie and Name
        ' empty.
        Add("reben", "Kult", "Reben (Trauben)", "", "", "", True, False, False, False)
        Add("petb", "Kult", "Petersilie, Blatt-, bis 1. Schnitt", "", "", "", True, False, False, False)

        ' Saat rows have empty groups, empty unit and every flag False. Most Ids are "s" plus the
        ' matching crop Id (skart/kart, swger/wger, sabwe/abwe). smais has no crop with Id mais,
        ' so a crop Id cannot always be derived by stripping the s.
        Add("skart", "Saat", "Kartoffel", "", "", "", False, False, False, False)
        Add("ssrog", "Saat", "Sommerroggen", "", "", "", False, False, False, False)
        Add("swger", "Saat", "Winterfuttergerste", "", "", "", False, False, False, False)
        Add("swbge", "Saat", "Winterbraugerste", "", "", "", False, False, False, False)
        Add("strit", "Saat", "Wintertriticale", "", "", "", False, False, False, False)
        ' sswei is one more exception to the "s plus crop Id" rule. Stripping the s gives swei,
        ' which is no Id, while the summer wheats are aswe and eswe.
        Add("sswei", "Saat", "Sommerweizen", "", "", "", False, False, False, False)
        Add("ssoja", "Saat", "Sojabohnen", "", "", "", False, False, False, False)
        Add("smais", "Saat", "Mais", "", "", "", False, False, False, False)
        Add("slupi", "Saat", "Süßlupinen", "", "", "", False, False, False, False)
        Add("slins", "Saat", "Linsen", "", "", "", False, False, False, False)
        Add("swick", "Saat", "Wicken", "", "", "", False, False, False, False)
        Add("skbbo", "Saat", "Buschbohnen", "", "", "", False, False, False, False)
        Add("swrog", "Saat", "Winterroggen", "", "", "", False, False, False, False)
        Add("shafe", "Saat", "Hafer", "", "", "", False, False, False, False)
        Add("sfger", "Saat", "Sommerfuttergerste", "", "", "", False, False, False, False)
        ' sewei's Name differs from ewei's Name in its spacing, so string equality on Name does
        ' not link this seed to its crop.
        Add("sewei", "Saat", "Winterweizen  16 % RP (E)", "", "", "", False, False, False, False)
        Add("sduru", "Saat", "Hartweizen (Durumweizen) 15 % RP", "", "", "", False, False, False, False)
        Add("sdink", "Saat", "Dinkel mit Vesen", "", "", "", False, False, False, False)
        Add("scwei", "Saat", "Winterweizen 12 % RP (C)", "", "", "", False, False, False, False)
        Add("sbrwe", "Saat", "Brauweizen", "", "", "", False, False, False, False)
        Add("sbger", "Saat", "Sommerbraugerste", "", "", "", False, False, False, False)
        ' Seed Names drop the protein figure where the crop has one, as with sabwe "Winterweizen
        ' (A, B)" against abwe "Winterweizen 14 % RP (A, B)".
        Add("sabwe", "Saat", "Winterweizen (A, B)", "", "", "", False, False, False, False)
        Add("saboh", "Saat", "Ackerbohnen", "", "", "", False, False, False, False)
        ' skerb is the last Saat row. No Saat row carries a flag, so a flag filter never returns
        ' seed.
        Add("skerb", "Saat", "Erbsen", "", "", "", False, False, False, False)

        ' Tier is the only category that fills Detailgruppe. Hauptgruppe names the product or
        ' animal kind (RIND, MILCH, EIER, WOLLE, GEFLUEGEL, SCHWEIN, SONSTIGE_TIERE). Detailgruppe
        ' names the animal group (RINDER, SCHWEINE, GEFLUEGEL, ANDERE, ANDERE_WIEDERKAEUER).
        Add("tente", "Tier", "Enten", "GEFLUEGEL", "GEFLUEGEL", "", False, False, False, False)
        ' For poultry, Hauptgruppe and Detailgruppe are both GEFLUEGEL. For cattle and pigs the
        ' two differ (RIND/RINDER, SCHWEIN/SCHWEINE), so the value alone does not tell which field
        ' it came from.
        Add("tlege", "Tier", "Legehennen", "GEFLUEGEL", "GEFLUEGEL", "", False, False, False, False)
        ' Products and animals share the Tier category and are told apart only by Hauptgruppe.
        ' Cow's milk (tkuhm) is MILCH/RINDER, while the dairy cow itself (trmmi) is RIND/RINDER.
        Add("tkuhm", "Tier", "Kuhmilch", "MILCH", "RINDER", "", False, False, False, False)
        ' Rabbits and horses fall under Detailgruppe ANDERE, while sheep, goats and farmed deer
        ' fall under ANDERE_WIEDERKAEUER.
        Add("tkani", "Tier", "Kaninchen", "SONSTIGE_TIERE", "ANDERE", "", False, False, False, False)
        Add("thüei", "Tier", "Hühnerei", "EIER", "GEFLUEGEL", "", False, False, False, False)
        ' The horse rows split at 5 months. An animal of exactly 5 months falls under tpfej
        ' ("bis"), and an older one falls under tpfea ("über").
        Add("tpfea", "Tier", "Pferde über 5 Monate", "SONSTIGE_TIERE", "ANDERE", "", False, False, False, False)
        Add("tpfej", "Tier", "Pferde bis 5 Monate", "SONSTIGE_TIERE", "ANDERE", "", False, False, False, False)
        Add("tpute", "Tier", "Puten", "GEFLUEGEL", "GEFLUEGEL", "", False, False, False, False)
        Add("tgäns", "Tier", "Gänse", "GEFLUEGEL", "GEFLUEGEL", "", False, False, False, False)
        ' Cattle have six RIND rows, split by beef or dairy type and then by male, female or dairy
        ' cow.
        Add("trfmä", "Tier", "Rind, fleischb., männl.", "RIND", "RINDER", "", False, False, False, False)
        ' A milk row takes the Detailgruppe of the animal giving it. Goat and sheep milk are
        ' ANDERE_WIEDERKAEUER, cow's milk is RINDER and mare's milk is ANDERE.
        Add("tziem", "Tier", "Ziegenmilch", "MILCH", "ANDERE_WIEDERKAEUER", "", False, False, False, False)
        Add("trfwe", "Tier", "Rind fleischb., weibl.", "RIND", "RINDER", "", False, False, False, False)
        Add("tmahä", "Tier", "Masthähnchen", "GEFLUEGEL", "GEFLUEGEL", "", False, False, False, False)
        Add("trmmä", "Tier", "Rind, milchb., männl.", "RIND", "RINDER", "", False, False, False, False)
        Add("trmmi", "Tier", "Rind, milchb., Milchkuh", "RIND", "RINDER", "", False, False, False, False)
        Add("trmwe", "Tier", "Rind milchb., weibl.", "RIND", "RINDER", "", False, False, False, False)
        Add("tscha", "Tier", "Schafe", "SONSTIGE_TIERE", "ANDERE_WIEDERKAEUER", "", False, False, False, False)
        Add("tschm", "Tier", "Schafmilch", "MILCH", "ANDERE_WIEDERKAEUER", "", False, False, False, False)
        ' Pigs have a single row, tschw. No pig product row exists in Tier.
        Add("tschw", "Tier", "Schweine", "SCHWEIN", "SCHWEINE", "", False, False, False, False)
        Add("tstum", "Tier", "Stutenmilch", "MILCH", "ANDERE", "", False, False, False, False)
        ' tswol is the only WOLLE row, and thüei is the only EIER row.
        Add("tswol", "Tier", "Schafwolle", "WOLLE", "ANDERE_WIEDERKAEUER", "", False, False, False, False)
        Add("twild", "Tier", "Gehegewild", "SONSTIGE_TIERE", "ANDERE_WIEDERKAEUER", "", False, False, False, False)
        Add("tzieg", "Tier", "Ziegen", "SONSTIGE_TIERE", "ANDERE_WIEDERKAEUER", "", False, False, False, False)
        ' Every Tier row has an empty Einheit and every flag False, so Tier rows are selected by
        ' Hauptgruppe or Detailgruppe only.
        Add("trfmi", "Tier", "Rind, fleischb., Milchkuh", "RIND", "RINDER", "", False, False, False, False)

    End Sub

    ''' <summary>
    ''' Takes the ten values positionally, in the same order as the StoffStromTyp constructor. The
    ''' six strings share one type and the four booleans share another, so swapping two arguments
    ''' compiles silently and mislabels a field. Any reordering here must be repeated in the
    ''' constructor and in every call above.
    ''' </summary>
    Friend Sub Add(Id As String, Kategorie As String, Name As String, Hauptgruppe As String, Detailgruppe As String, Einheit As String, Biogas As Boolean, PflanzeGrob As Boolean, FutterGrob As Boolean, Futtermittel As Boolean)
        ' The same Id is used both as the map key and as the element's Id, so a lookup key and the
        ' Id of the entry it returns cannot drift apart.
        MapObject.Add(Id, New StoffStromTyp(Id, Kategorie, Name, Hauptgruppe, Detailgruppe, Einheit, Biogas, PflanzeGrob, FutterGrob, Futtermittel))
    End Sub

    ''' <summary>
    ''' One catalogue row. Id and Name are set here but declared on StammdatenElementString. The
    ''' other eight values are declared below.
    ''' </summary>
    Public Class StoffStromTyp
        Inherits StammdatenElementString

        ''' <summary>
        ''' Stores every argument exactly as given, with no checks or defaults. Empty strings stay
        ''' empty, and the four booleans are copied one to one, so the flag meaning depends entirely
        ''' on the argument order in Add.
        ''' </summary>
        Sub New(Id As String, Kategorie As String, Name As String, Hauptgruppe As String, Detailgruppe As String, Einheit As String, Biogas As Boolean, PflanzeGrob As Boolean, FutterGrob As Boolean, Futtermittel As Boolean)
            ' VB identifiers ignore case, so each parameter hides the property of the same name.
            ' Me. is what makes the left side the property. Without it, a line such as Kategorie =
            ' Kategorie would assign the parameter to itself and leave the property Nothing.
            Me.Id = Id
            ' None of these assignments reads another member, so their order does not matter. Name
            ' is set before Kategorie even though Kategorie comes first in the parameter list.
            Me.Name = Name
            ' This catalogue passes exactly five Kategorie values: "Dung", "FuMi", "Kult", "Saat"
            ' and "Tier". A comparison needs that exact spelling and case.
            Me.Kategorie = Kategorie
            ' The property is spelled HauptGruppe and the parameter Hauptgruppe. This differs only
            ' in case, which VB ignores.
            Me.HauptGruppe = Hauptgruppe
            Me.DetailGruppe = Detailgruppe
            ' Einheit values here are "dt/ha", "t/ha" or "m³/ha", with a superscript three, or
            ' empty. A comparison against "m3/ha" written with a plain digit does not match.
            Me.Einheit = Einheit

            ' Worked example: the fgstr call passes True, False, True, False, which sets Biogas
            ' True, PflanzeGrob False, FutterGrob True and Futtermittel False.
            Me.Biogas = Biogas
            ' PflanzeGrob is True only on Kult rows in this catalogue.
            Me.PflanzeGrob = PflanzeGrob
            ' FutterGrob is True only on FuMi roughage rows and on Kult rows that carry all four
            ' flags.
            Me.FutterGrob = FutterGrob
            ' Futtermittel is the one flag that separates fgstr from the other FuMi roughages.
            Me.Futtermittel = Futtermittel

        End Sub

        ''' <summary>
        ''' All properties have public setters, so nothing here stops a caller from changing a
        ''' shared catalogue entry after construction.
        ''' </summary>
        Public Property Kategorie As String
        ''' <summary>
        ''' For Dung rows this holds Wirtschaftsdünger, org.HD, Kompost or SO. For Tier rows it
        ''' holds the upper-case product or animal kind. Every other row has an empty string.
        ''' </summary>
        Public Property HauptGruppe As String
        ''' <summary>
        ''' Non-empty only for Tier rows. A filter on DetailGruppe alone therefore selects animals
        ''' and animal products only.
        ''' </summary>
        Public Property DetailGruppe As String
        ''' <summary>
        ''' Filled only for Dung rows. Code that needs a unit for a crop or feed amount must take it
        ''' from somewhere other than this property.
        ''' </summary>
        Public Property Einheit As String
        ''' <summary>
        ''' Biogas is True only on FuMi and Kult rows. No Dung, Saat or Tier row sets it.
        ''' </summary>
        Public Property Biogas As Boolean
        ''' <summary>
        ''' In Kult, a row with PflanzeGrob True and Biogas False always has FutterGrob and
        ''' Futtermittel False as well, as on the grassland, pasture and clover or lucerne rows.
        ''' </summary>
        Public Property PflanzeGrob As Boolean
        ''' <summary>
        ''' Where FutterGrob is True, Biogas is True as well, in both FuMi and Kult.
        ''' </summary>
        Public Property FutterGrob As Boolean
        ''' <summary>
        ''' Futtermittel True without FutterGrob occurs only in Kult, on grain, pulse, oilseed, beet
        ''' and potato rows such as wger, soja, wrap and kart.
        ''' </summary>
        Public Property Futtermittel As Boolean

    End Class
End Class
End Namespace
