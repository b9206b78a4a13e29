' Seeds the work-step catalogue (Arbeitsgang records) of an empty database with a fixed set of
' standard entries. Arbeitsgänge holds the data as a list of AddArbeitsgang calls. Each call
' passes a literal GUID, a display name, a short area code, an optional culture-group GUID, an
' optional category number and a HatZiel flag. AddArbeitsgang turns one row into an Arbeitsgang
' object tied to GDaten.Arbeitsgaenge, resolves the optional references through
' GDaten.KulturGruppen and SDaten.KulturKategorie, and marks the record as standard. The
' class-level speichern flag then picks the path: either the record's save queries are collected
' in the shared Querys list, or the object goes straight into the in-memory map, so any culture
' group named here must already be in GDaten.KulturGruppen.
Imports System.Net.Mail
Imports Renci.SshNet

Namespace GrundDaten
Partial Public Class LeerDBFuellen

    ''' <summary>
    ''' Every row becomes one record, and its Id is a literal rather than generated, so each run of
    ''' the seeding produces the same keys. Names are not unique: the same verb appears under
    ''' several area codes, for example mähen under gm, AE, GE and HE, each with its own Id, so a
    ''' lookup has to go by Id, not by name. Rows are processed in the order written, which is also
    ''' the order in which their queries are appended to Querys.
    ''' </summary>
    Private Sub Arbeitsgänge()
        ' Arbeitsgänge
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000000}", "unbekannt", "U", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000001}", "pflügen", "B", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000002}", "grubbern", "B", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000003}", "eggen", "B", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000004}", "fräsen", "B", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000005}", "scheiben", "B", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000006}", "eggen + säen", "B", "", Nothing, False)
        ' The area code switches here to the lower-case sa; codes are passed through unchanged, so
        ' mixed-case codes such as sa, gm and Bx sit next to upper-case ones like B and W.
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000008}", "Drillsaat", "sa", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000009}", "Mulchsaat", "sa", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000010}", "Direktsaat", "sa", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000011}", "Einzelkornsaat", "sa", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000012}", "pflanzen", "sa", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000013}", "legen", "sa", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000014}", "Nachsaat", "sa", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000015}", "Übersaat", "sa", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000016}", "Untersaat", "sa", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000017}", "breitwürfig", "sa", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000019}", "walzen", "B", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000021}", "hacken", "B", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000022}", "striegeln", "B", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000023}", "häufeln", "B", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000025}", "separieren", "B", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000027}", "schlegeln", "B", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000028}", "abflammen", "B", "", Nothing, False)
        ' The fertilising rows use two codes: W for the organic and slurry techniques below and M
        ' for the single mineral row.
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000030}", "organisch düngen", "W", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000031}", "Flüssigmist ausbringen", "W", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000032}", "Festmist ausbringen", "W", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000035}", "mineralisch düngen", "M", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000036}", "Schleppschlauch", "W", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000037}", "Schleppschuh", "W", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000038}", "Schlitzverfahren", "W", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000039}", "Injektortechnik", "W", "", Nothing, False)
        ' The S block covers the application techniques, from sprayer variants to spreading and
        ' hanging dispensers. All of these rows still have HatZiel False.
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000041}", "spritzen", "S", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000042}", "sprühen (Raumkulturen)", "S", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000043}", "Herbizidbalken", "S", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000044}", "spritzen mit 3-Düsengabel", "S", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000045}", "Pistole (Schlauch)", "S", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000046}", "Rückenspritze", "S", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000047}", "streichen", "S", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000048}", "streuen", "S", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000049}", "Dispenser aufhängen", "S", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000071}", "mulchen", "B", "", Nothing, False)
        ' The first gm row; later rows reuse names from the B block (mulchen, walzen, striegeln,
        ' transportieren, beproben) with gm and separate Ids, which keeps them as distinct
        ' records.
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000072}", "ausmähen", "gm", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000075}", "transportieren", "B", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000077}", "laden", "B", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000080}", "bewässsern", "V", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000081}", "Fertigation", "V", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000090}", "ernten", "X", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000092}", "beproben", "B", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000093}", "beproben", "gm", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000095}", "lockern", "B", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000101}", "mähen", "gm", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000102}", "wenden", "gm", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000103}", "schwaden", "gm", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000104}", "mulchen", "gm", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000108}", "walzen", "gm", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000109}", "striegeln", "gm", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000110}", "abschleppen", "gm", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000112}", "transportieren", "gm", "", Nothing, False)
        ' The harvest verbs are split by area code (AE, GE, OE, WE, SE, HE), which is why roden,
        ' mähen, pflücken and schneiden each occur more than once with different Ids.
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000200}", "dreschen", "AE", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000201}", "roden", "AE", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000202}", "häckseln", "AE", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000203}", "mähen", "AE", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000210}", "schneiden", "GE", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000211}", "pflücken", "GE", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000212}", "ziehen", "GE", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000213}", "roden", "GE", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000214}", "mähen", "GE", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000220}", "pflücken", "OE", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000221}", "lesen", "WE", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000222}", "maschinell  lesen", "WE", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000230}", "schneiden", "SE", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000231}", "pflücken", "SE", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000240}", "scheiden", "HE", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000241}", "pflücken", "HE", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000242}", "mähen", "HE", "", Nothing, False)
        ' The BH block groups the work steps whose names refer to building and tending a wire
        ' trellis; like the blocks above, these rows carry no culture group and no category.
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000251}", "wegackern", "BH", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000252}", "aufdecken", "BH", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000253}", "einarbeiten Gründüngung", "BH", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000254}", "ackern", "BH", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000255}", "Draht aufhängen", "BH", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000256}", "kreiseln", "BH", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000257}", "entlauben", "BH", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000258}", "schneiden", "BH", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000259}", "eindrehen Anker", "BH", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000260}", "Mastlöcher bohren", "BH", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000261}", "Masten aufstellen", "BH", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000262}", "Verspannung Drahtgerüst", "BH", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000263}", "Pflanzlöcher bohren", "BH", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000264}", "Fechser einsetzen", "BH", "", Nothing, False)
        ' This ZE row has only "-" as its name; it goes through the same path as every other row
        ' and is flagged Standard like the rest.
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000299}", "-", "ZE", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000300}", "laden", "FE", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000301}", "häckseln", "FE", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000302}", "pressen", "FE", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000303}", "weiden", "FE", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000310}", "kontrollieren", "KO", "", Nothing, False)
        ' The BO block mixes HatZiel True and False rows under one area code, showing that the
        ' flag is set per row and does not follow from Bereich.
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000319}", "Maschineller Schnitt", "BO", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000328}", "Schnittholz häckseln", "BO", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000329}", "Fahrgassen abschleppen", "BO", "", Nothing, False)
        ' First row with HatZiel True; AddArbeitsgang copies the flag onto the record unchanged.
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000330}", "Falllaub aus Anlage entfernen", "BO", "", Nothing, True)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000331}", "Wurzelschnitt", "BO", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000333}", "Fallaub zerkleinern", "BO", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000334}", "roden", "BO", "", Nothing, False)
        ' The BS rows from here down to the Fahrgasse mulchen row all pass HatZiel True, while the
        ' next BO row, the thinning step, goes back to False.
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000335}", "BS krümeln (Ladurner ecc.)", "BO", "", Nothing, True)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000336}", "Baumstreifen (BS) fräsen", "BO", "", Nothing, True)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000337}", "BS unterschneiden (Flachschar)", "BO", "", Nothing, True)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000338}", "BS bürsten", "BO", "", Nothing, True)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000339}", "BS anhäufeln (Spedo ecc.)", "BO", "", Nothing, True)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000340}", "BS abhäufeln", "BO", "", Nothing, True)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000341}", "BS mulchen (Fadenmulcher)", "BO", "", Nothing, True)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000342}", "BS mulchen (Lappenmulcher)", "BO", "", Nothing, True)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000343}", "BS mulchen (Schlegelmulcher)", "BO", "", Nothing, True)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000344}", "BS abflammen", "BO", "", Nothing, True)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000345}", "Fahrgasse mulchen", "BO", "", Nothing, True)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000348}", "mech. ausdünnen (Fadengerät)", "BO", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000350}", "Winterschnitt", "BO", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000352}", "scheiben", "BO", "", Nothing, False)
        ' The area code BS is used here as a Bereich value, separate from the BS abbreviation that
        ' appears inside the BO names above.
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000355}", "aufdämmen", "BS", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000356}", "Tunnel setzen", "BS", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000357}", "Winterdamm erstellen", "BS", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000360}", "Netze schließen", "BO", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000361}", "Netze öffnen", "BO", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000365}", "Stroh einlegen", "BE", "", Nothing, False)
        ' Bx is another mixed-case code; it is stored exactly as written, like every other Bereich
        ' value.
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000367}", "Folien verlegen", "Bx", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000368}", "Folien bergen", "Bx", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000371}", "Dämme erstellen", "Bx", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000373}", "Laubschnitt", "BO", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000374}", "entlauben", "BO", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000376}", "BS mit Rollhacke bearbeiten", "BO", "", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000000378}", "Laub heften", "BO", "", Nothing, False)
        ' These three KB rows are the only ones that pass a category number. With Kategorie = 4
        ' and a blank culture group, AddArbeitsgang skips the group lookup and calls
        ' SDaten.KulturKategorie.GetElement(4), so that category element has to be available when
        ' the seeding runs.
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000014901}", "aufdecken", "KB", "", 4, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000014902}", "zudecken", "KB", "", 4, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000000014903}", "Handhacke", "KB", "", 4, False)
        ' From here on, rows are tied to a culture group: the fourth argument is parsed with
        ' Guid.Parse and fetched through GDaten.KulturGruppen.Item, while the category stays unset
        ' because Kategorie is Nothing. Group ...0008-000000000067 is looked up for this row and
        ' for the next four rows as well.
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000008067901}", "Tunnel lüften", "EZ", "{AAAAAAAA-AAAA-AAAA-0008-000000000067}", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000008067902}", "aufdecken", "EZ", "{AAAAAAAA-AAAA-AAAA-0008-000000000067}", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000008067903}", "zudecken", "EZ", "{AAAAAAAA-AAAA-AAAA-0008-000000000067}", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000008067904}", "Tunnel erstellen", "EZ", "{AAAAAAAA-AAAA-AAAA-0008-000000000067}", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000008067905}", "Tunnel abbauen", "EZ", "{AAAAAAAA-AAAA-AAAA-0008-000000000067}", Nothing, False)
        ' These five rows all reference culture group ...0008-000000000070, so that group must
        ' also be loaded before this method runs.
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000008070001}", "schneiden", "EZ", "{AAAAAAAA-AAAA-AAAA-0008-000000000070}", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000008070002}", "Draht einstecken", "EZ", "{AAAAAAAA-AAAA-AAAA-0008-000000000070}", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000008070003}", "anleiten", "EZ", "{AAAAAAAA-AAAA-AAAA-0008-000000000070}", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000008070004}", "nachleiten", "EZ", "{AAAAAAAA-AAAA-AAAA-0008-000000000070}", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000008070005}", "ausputzen", "EZ", "{AAAAAAAA-AAAA-AAAA-0008-000000000070}", Nothing, False)
        ' The twelve rows for group ...0008-000000000401 are mirrored below for group
        ' ...0008-000000000402, with the same names, the same HatZiel values and matching final Id
        ' digits. Each row is its own record, so changing one block leaves the other as it is;
        ' edit both where they should stay parallel.
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000008072001}", "Absammeln befallener Früchte", "EZ", "{AAAAAAAA-AAAA-AAAA-0008-000000000401}", Nothing, True)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000008072002}", "Ausdünnen mit Absammeln", "EZ", "{AAAAAAAA-AAAA-AAAA-0008-000000000401}", Nothing, True)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000008072003}", "Ausdünnen ohne Absammeln", "EZ", "{AAAAAAAA-AAAA-AAAA-0008-000000000401}", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000008072008}", "Winterschnitt", "EZ", "{AAAAAAAA-AAAA-AAAA-0008-000000000401}", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000008072009}", "Sommerschnitt", "EZ", "{AAAAAAAA-AAAA-AAAA-0008-000000000401}", Nothing, True)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000008072010}", "Sommerriss", "EZ", "{AAAAAAAA-AAAA-AAAA-0008-000000000401}", Nothing, True)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000008072011}", "Handhacke", "EZ", "{AAAAAAAA-AAAA-AAAA-0008-000000000401}", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000008072012}", "Jungbäume formieren", "EZ", "{AAAAAAAA-AAAA-AAAA-0008-000000000401}", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000008072015}", "Regulierung Feldmäuse", "EZ", "{AAAAAAAA-AAAA-AAAA-0008-000000000401}", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000008072016}", "Regulierung Wühlmäuse", "EZ", "{AAAAAAAA-AAAA-AAAA-0008-000000000401}", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000008072021}", "Krebsstellen ausschneiden", "EZ", "{AAAAAAAA-AAAA-AAAA-0008-000000000401}", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000008072022}", "Feuerbrandstellen entfernen", "EZ", "{AAAAAAAA-AAAA-AAAA-0008-000000000401}", Nothing, False)
        ' Second copy of the list above, now bound to culture group ...0008-000000000402 through a
        ' separate Id range.
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000008402001}", "Absammeln befallener Früchte", "EZ", "{AAAAAAAA-AAAA-AAAA-0008-000000000402}", Nothing, True)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000008402002}", "Ausdünnen mit Absammeln", "EZ", "{AAAAAAAA-AAAA-AAAA-0008-000000000402}", Nothing, True)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000008402003}", "Ausdünnen ohne Absammeln", "EZ", "{AAAAAAAA-AAAA-AAAA-0008-000000000402}", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000008402008}", "Winterschnitt", "EZ", "{AAAAAAAA-AAAA-AAAA-0008-000000000402}", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000008402009}", "Sommerschnitt", "EZ", "{AAAAAAAA-AAAA-AAAA-0008-000000000402}", Nothing, True)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000008402010}", "Sommerriss", "EZ", "{AAAAAAAA-AAAA-AAAA-0008-000000000402}", Nothing, True)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000008402011}", "Handhacke", "EZ", "{AAAAAAAA-AAAA-AAAA-0008-000000000402}", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000008402012}", "Jungbäume formieren", "EZ", "{AAAAAAAA-AAAA-AAAA-0008-000000000402}", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000008402015}", "Regulierung Feldmäuse", "EZ", "{AAAAAAAA-AAAA-AAAA-0008-000000000402}", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000008402016}", "Regulierung Wühlmäuse", "EZ", "{AAAAAAAA-AAAA-AAAA-0008-000000000402}", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000008402021}", "Krebsstellen ausschneiden", "EZ", "{AAAAAAAA-AAAA-AAAA-0008-000000000402}", Nothing, False)
        AddArbeitsgang("{AAAAAAAA-AAAA-AAAA-0025-000008402022}", "Feuerbrandstellen entfernen", "EZ", "{AAAAAAAA-AAAA-AAAA-0008-000000000402}", Nothing, False)
    End Sub

    ''' <summary>
    ''' Builds one standard work step from a seed row. Id and Kulturgruppe are GUID strings in
    ''' braces format, which Guid.Parse accepts; a malformed string makes Guid.Parse throw a
    ''' FormatException, which ends the seeding at that row. Kategorie is a nullable Integer, so
    ''' Nothing means no category is assigned.
    ''' </summary>
    Private Sub AddArbeitsgang(Id As String, Name As String, Bereich As String, Kulturgruppe As String, Kategorie? As Integer, HatZiel As Boolean)
        ' The record is created against the GDaten.Arbeitsgaenge collection, which is also where
        ' addToMap places it on the non-saving path.
        Dim a As New Arbeitsgaenge.Arbeitsgang(GDaten.Arbeitsgaenge)
        a.CreateNewId()
        ' The literal Id is assigned after CreateNewId, so whatever Id that call produced is
        ' replaced, and the record keeps the fixed key from the seed table.
        a.Id = Guid.Parse(Id)
        a.Name = Name
        a.Bereich = Bereich
        ' A blank or whitespace-only string skips the lookup and leaves Kulturgruppe untouched.
        ' Otherwise the string is parsed and the group is taken from GDaten.KulturGruppen under
        ' that Id, so the group must be loaded before this runs.
        If String.IsNullOrWhiteSpace(Kulturgruppe) = False Then a.Kulturgruppe = GDaten.KulturGruppen.Item(Guid.Parse(Kulturgruppe))
        ' Every record created here is flagged Standard, whatever arguments were passed.
        a.Standard = True
        a.HatZiel = HatZiel
        ' .Value is read only after the Nothing check. Example: the KB row with 4 resolves
        ' GetElement(4), while a row passing Nothing leaves KulturKategorie unset.
        If Kategorie IsNot Nothing Then a.KulturKategorie = SDaten.KulturKategorie.GetElement(Kategorie.Value)
        ' speichern is class state that is not set in this method. When it is True, the list
        ' returned by Speichern(False, False, Nothing) is appended to the shared Querys list and
        ' the record is not added to the map here. When it is False, no queries are produced and
        ' the object goes only into the in-memory map.
        If speichern Then
            Querys.AddRange(a.Speichern(False, False, Nothing))
        Else
            GDaten.Arbeitsgaenge.addToMap(a)
        End If

    End Sub

End Class
End Namespace
