' Builds a fixed in-memory catalogue of livestock types and, outside server mode, adds manure and
' nutrient data to them from a semicolon-separated CSV file. The constructor registers each entry
' through Add, which wraps the values in a Tierart and stores it in the inherited MapObject under
' its numeric id. Only after every entry exists does it call WDungDatenLaden. That loader finds
' the target for each CSV row through GetTierart, matching on the short code string, and attaches
' the parsed WDTier as DungInfo. CSV rows whose code matches no entry are dropped, and entries
' with no matching row keep DungInfo as Nothing.
Option Explicit On
Imports Datenmodel.Auswertung
Imports System.IO
Imports System.Runtime.CompilerServices
Imports Datenmodel.Stammdaten.Tierarten
Imports Datenmodel.Stammdaten.Tierarten.Tierart

Namespace Stammdaten
    ''' <summary>
    ''' Holds every Tierart in the inherited MapObject. The id passed to Add is the key, while the
    ''' short code string is the lookup used by the CSV loader.
    ''' </summary>
    Public Class Tierarten
        Inherits StammdatenMaster
#Region "Konstruktor"
        ''' <summary>
        ''' IstServer only decides whether the CSV is read. The catalogue built by the Add calls is
        ''' identical in both modes, but in server mode every DungInfo stays Nothing.
        ''' </summary>
        Sub New(ByVal IstServer As Boolean)


            'GV          Filteraufwand    VorAW
            Add(402, "R", 29, 1, 1.3, "MV GL ohne Weide  6000", "mvgo1", WeidetierNDS.Milchkühe)
            ' Argument order for every call: id, Gruppe letter, filter, vorAW, GV, display name,
            ' short code, category. The ten dairy entries from 402 to 413 share group, filter,
            ' vorAW, GV 1.3 and category, and differ only in name and code.
            Add(403, "R", 29, 1, 1.3, "MV GL ohne Weide  7000", "mvgo2", WeidetierNDS.Milchkühe)
            Add(404, "R", 29, 1, 1.3, "MV GL ohne Weide  8000", "mvgo3", WeidetierNDS.Milchkühe)
            Add(405, "R", 29, 1, 1.3, "MV GL ohne Weide  9000", "mvgo4", WeidetierNDS.Milchkühe)
            Add(406, "R", 29, 1, 1.3, "MV GL ohne Weide  10000", "mvgo5", WeidetierNDS.Milchkühe)
            Add(409, "R", 29, 1, 1.3, "MV GL mit Weide  6000", "mvgw1", WeidetierNDS.Milchkühe)
            Add(410, "R", 29, 1, 1.3, "MV GL mit Weide  7000", "mvgw2", WeidetierNDS.Milchkühe)
            Add(411, "R", 29, 1, 1.3, "MV GL mit Weide  8000", "mvgw3", WeidetierNDS.Milchkühe)
            Add(412, "R", 29, 1, 1.3, "MV GL mit Weide  9000", "mvgw4", WeidetierNDS.Milchkühe)
            Add(413, "R", 29, 1, 1.3, "MV GL mit Weide  10000", "mvgw5", WeidetierNDS.Milchkühe)
            ' Within one group, GV varies between entries while filter and vorAW stay the same.
            ' Here GV rises 0.5, 1.1, 1.4 across the three fattening stages, and the category
            ' switches from Jungrinder to Ochsen.
            Add(436, "R", 29, 1, 0.5, "Bullenmast 7-12 Monate", "buma2", WeidetierNDS.Jungrinder)
            Add(437, "R", 29, 1, 1.1, "Bullenmast 13-24 Monate", "buma3", WeidetierNDS.Ochsen)
            Add(438, "R", 29, 1, 1.4, "Zuchtbulle / Bullenmast älter 24 Monate", "buma4", WeidetierNDS.Ochsen)
            ' Group "Z" and group "E" further down both use filter 16 and vorAW 5, so these two
            ' arguments follow the group letter rather than the NDS category.
            Add(453, "Z", 16, 5, 0.06, "Lämmer. Schafe bis 1 Jahr. konv", "lamm1", WeidetierNDS.Schafe)
            Add(455, "Z", 16, 5, 0.15, "Mutterschaf (1.5 Lämmer). 40 kg Zuw..konv", "mus15", WeidetierNDS.Schafe)
            Add(460, "Z", 16, 5, 0.14, "Mutterziege (1.5 Lämmer). 800 kg Milch. andere Ziegen", "muz15", WeidetierNDS.Ziegen)
            ' Horse entries carry filter 28 and vorAW 8. The later pony and horse rows with GV -1
            ' keep the same pair.
            Add(466, "P", 28, 8, 0.74, "Aufzucht Pferd 6. - 36. Monat", "azpfe", WeidetierNDS.Pferde)
            Add(468, "P", 28, 8, 1.2, "Zuchtstuten Pferd  600 kg LM 0.5 Fohl. p. a.", "zspfe", WeidetierNDS.Pferde)
            ' Game animals are filed under WeidetierNDS.Sonstige, like the pig entries below, so
            ' KategorieNDS alone does not separate them from pigs.
            Add(478, "E", 16, 5, 0.1, "Damwild Alttier", "dwalt", WeidetierNDS.Sonstige)
            Add(479, "E", 16, 5, 0.03, "Damwild Kalb", "dwkal", WeidetierNDS.Sonstige)
            Add(480, "E", 16, 5, 0.2, "Rotwild Alttier", "rwalt", WeidetierNDS.Sonstige)
            Add(481, "E", 16, 5, 0.05, "Rotwild Kalb", "rwkal", WeidetierNDS.Sonstige)
            ' Group "G" appears with two filter/vorAW pairs in this list: 8/4 here and for ducks,
            ' geese and small fowl, and 6/2 for the laying hens and pullets that follow.
            Add(484, "G", 8, 4, 0.24, "Strauß (Zucht)", "strau", WeidetierNDS.Sonstige)
            ' Pig entries are all group "S", filter 13, vorAW 1 and category Sonstige. Their names
            ' and codes encode the feeding variant and growth figure, and these fields carry
            ' nothing else that distinguishes them.
            Add(500, "S", 13, 1, 0.11, "Mastschwein. 700 g TZ. Standard", "m70st", WeidetierNDS.Sonstige)
            Add(501, "S", 13, 1, 0.11, "Mastschwein. 700 g TZ. N/P-red", "m70re", WeidetierNDS.Sonstige)
            Add(502, "S", 13, 1, 0.11, "Mastschwein. 700 g TZ. stark N/P-red", "m70rr", WeidetierNDS.Sonstige)
            Add(506, "G", 8, 4, 0.08, "Emu. Nandu", "emuna", WeidetierNDS.Sonstige)
            Add(520, "S", 13, 1, 0.22, "Jungsaueneingliederung. 95-135 kg. Standard", "jssst", WeidetierNDS.Sonstige)
            Add(521, "S", 13, 1, 0.22, "Jungsaueneingliederung. 95-135 kg. N/P-red", "jssre", WeidetierNDS.Sonstige)
            Add(522, "S", 13, 1, 0.12, "Jungsauenaufzucht. 87 kg Zuwachs. Standard", "jslst", WeidetierNDS.Sonstige)
            Add(523, "S", 13, 1, 0.12, "Jungsauenaufzucht. 87 kg Zuwachs. N/P-red", "jslre", WeidetierNDS.Sonstige)
            Add(527, "S", 13, 1, 0.4, "Zuchteber", "zuebe", WeidetierNDS.Sonstige)
            ' Entries whose name starts with "100" are stored with GV 0.3 or 0.1 as written. No
            ' scaling by the count in the name happens in this class.
            Add(530, "G", 6, 2, 0.3, "100 Legehennen. Standard", "legst", WeidetierNDS.Geflügel)
            Add(531, "G", 6, 2, 0.3, "100 Legehennen. N/P-red", "legre", WeidetierNDS.Geflügel)
            Add(532, "G", 6, 2, 0.1, "100 Junghennen. Standard", "junst", WeidetierNDS.Geflügel)
            Add(533, "G", 6, 2, 0.1, "100 Junghennen. N/P-red", "junre", WeidetierNDS.Geflügel)
            Add(539, "G", 8, 4, 0.31, "100 Pekingenten. 3.0 kg Zuw.. 6.5 Durchgänge", "pekin", WeidetierNDS.Geflügel)
            Add(541, "G", 8, 4, 0.33, "100 Flugenten. 4 Durchgänge", "fluen", WeidetierNDS.Geflügel)
            ' From here on, every entry is added with GV -1. The value is stored unchanged and
            ' nothing in this class treats it specially, so any consumer must recognise -1 itself.
            Add(1003, "G", 8, 4, -1, "100 Gänse Mittelmast. 6.8 kg Zuw.", "gänmm", WeidetierNDS.Geflügel)
            Add(1004, "G", 8, 4, -1, "100 Gänse Schnellmast. 5 kg Zuw.", "gänsm", WeidetierNDS.Geflügel)
            Add(1005, "G", 8, 4, -1, "100 Gänse Spät-/Weidemast. 7.8 kg Zuw.", "gänwm", WeidetierNDS.Geflügel)
            Add(1010, "G", 4, 3, -1, "100 Masthähnchen 30-33 Tage. 1.85 kg Zuw.. N/P-red.", "m30re", WeidetierNDS.Geflügel)
            Add(1011, "G", 4, 3, -1, "100 Masthähnchen 30-33 Tage. 1.85 kg Zuw.. Standard", "m30st", WeidetierNDS.Geflügel)
            Add(1012, "G", 4, 3, -1, "100 Masthähnchen 34-38 Tage. 2.3 kg Zuw.. N/P-red.", "m34re", WeidetierNDS.Geflügel)
            Add(1013, "G", 4, 3, -1, "100 Masthähnchen 34-38 Tage. 2.3 kg Zuw.. Standard", "m34st", WeidetierNDS.Geflügel)
            Add(1014, "G", 4, 3, -1, "100 Masthähnchen bis 29 Tage. 1.55 kg Zuw.. N/P-red.", "m29re", WeidetierNDS.Geflügel)
            Add(1015, "G", 4, 3, -1, "100 Masthähnchen bis 29 Tage. 1.55 kg Zuw.. Standard", "m29st", WeidetierNDS.Geflügel)
            Add(1016, "G", 4, 3, -1, "100 Masthähnchen über 39 Tage. 2.6 kg Zuw.. N/P-red.", "m39re", WeidetierNDS.Geflügel)
            Add(1017, "G", 4, 3, -1, "100 Masthähnchen über 39 Tage. 2.6 kg Zuw.. Standard", "m39st", WeidetierNDS.Geflügel)
            Add(1018, "G", 4, 3, -1, "100 Mastputen. w und m. N/P-red.", "pumar", WeidetierNDS.Geflügel)
            Add(1019, "G", 4, 3, -1, "100 Mastputen. w und m. Standard", "pumas", WeidetierNDS.Geflügel)
            Add(1021, "G", 8, 4, -1, "100 Perlhühner", "perlh", WeidetierNDS.Geflügel)
            Add(1022, "G", 4, 3, -1, "100 Putenaufzucht bis 5 Wochen. w und m. Standard", "puast", WeidetierNDS.Geflügel)
            Add(1023, "G", 4, 3, -1, "100 Putenhähne ab der 6. Woche Mast. N/P-red.", "phär1", WeidetierNDS.Geflügel)
            Add(1024, "G", 4, 3, -1, "100 Putenhähne ab der 6. Woche. Standard", "phäs1", WeidetierNDS.Geflügel)
            Add(1025, "G", 4, 3, -1, "100 Putenhähne bis 21 Wochen Mast. 22.1 kg Zuw.. N/P-red.", "phär2", WeidetierNDS.Geflügel)
            Add(1026, "G", 4, 3, -1, "100 Putenhähne bis 21 Wochen Mast. 22.1 kg Zuw..Standard", "phäs2", WeidetierNDS.Geflügel)
            Add(1027, "G", 4, 3, -1, "100 Putenhennen 16 Wochen Mast. 10.9 kg Zuw.. N/P-red.", "pher2", WeidetierNDS.Geflügel)
            Add(1028, "G", 4, 3, -1, "100 Putenhennen 16 Wochen Mast. 10.9 kg Zuw.. Standard", "phes2", WeidetierNDS.Geflügel)
            Add(1029, "G", 4, 3, -1, "100 Putenhennen ab der 6. Woche. N/P-red.", "pher1", WeidetierNDS.Geflügel)
            Add(1030, "G", 4, 3, -1, "100 Putenhennen ab der 6. Woche. Standard", "phes1", WeidetierNDS.Geflügel)
            Add(1032, "G", 8, 4, -1, "Fasan", "fasan", WeidetierNDS.Geflügel)
            Add(1033, "G", 8, 4, -1, "Masttauben (Elternpaar mit Jungtauben)", "taubm", WeidetierNDS.Geflügel)
            Add(1035, "G", 8, 4, -1, "Wachteln", "wacht", WeidetierNDS.Geflügel)
            ' Group "P" covers the horse and pony entries with filter 28 and vorAW 8, and also the
            ' rabbit entries that follow with filter 3 and vorAW 1.
            Add(1037, "P", 28, 8, -1, "Aufzucht Pony 6. - 36. Monat", "azpon", WeidetierNDS.Pferde)
            Add(1038, "P", 3, 1, -1, "Kaninchenmast. 0.6 bis 3 kg", "kanma", WeidetierNDS.Sonstige)
            Add(1039, "P", 3, 1, -1, "Mutterhäsin mit Jungtiere bis 0.6 kg", "muhä1", WeidetierNDS.Sonstige)
            Add(1040, "P", 3, 1, -1, "Mutterhäsin mit Jungtiere bis 3 kg", "muhä2", WeidetierNDS.Sonstige)
            Add(1041, "P", 28, 8, -1, "Pferde 500 - 600 kg LM Stall", "pfers", WeidetierNDS.Pferde)
            Add(1042, "P", 28, 8, -1, "Pferde 500 - 600 kg LM Stall und Weide", "pferw", WeidetierNDS.Pferde)
            Add(1043, "P", 28, 8, -1, "Ponys 300 kg LM Stall", "ponys", WeidetierNDS.Pferde)
            Add(1044, "P", 28, 8, -1, "Ponys 300 kg LM Stall und Weide", "ponyw", WeidetierNDS.Pferde)
            Add(1046, "P", 28, 8, -1, "Zuchtstuten Pony  350 kg LM 0.5 Fohl. p. a.", "zspon", WeidetierNDS.Pferde)
            ' Cattle rows added with GV -1 keep group "R", filter 29 and vorAW 1. Only the
            ' category differs between calves, young cattle, suckler cows and dairy cows.
            Add(1047, "R", 29, 1, -1, "Bullenmast 0-6 M", "buma1", WeidetierNDS.Kälber)
            Add(1051, "R", 29, 1, -1, "Fresser N/P-red 80-210kg 2.7 DG", "frere", WeidetierNDS.Jungrinder)
            Add(1052, "R", 29, 1, -1, "Fresseraufzucht 80-210kg 2.7 DG", "fresa", WeidetierNDS.Jungrinder)
            Add(1053, "R", 29, 1, -1, "Jungrinderaufzucht AF mit Weide 13-24 M", "juaw2", WeidetierNDS.Jungrinder)
            Add(1054, "R", 29, 1, -1, "Jungrinderaufzucht AF mit Weide 7-12 M", "juaw1", WeidetierNDS.Jungrinder)
            Add(1055, "R", 29, 1, -1, "Jungrinderaufzucht AF mit Weide älter 24 M", "juaw3", WeidetierNDS.Jungrinder)
            Add(1056, "R", 29, 1, -1, "Jungrinderaufzucht AF ohne Weide 13-24 M", "juao2", WeidetierNDS.Jungrinder)
            Add(1057, "R", 29, 1, -1, "Jungrinderaufzucht AF ohne Weide 7-12 M", "juao1", WeidetierNDS.Jungrinder)
            Add(1058, "R", 29, 1, -1, "Jungrinderaufzucht AF ohne Weide älter 24 M", "juao3", WeidetierNDS.Jungrinder)
            Add(1059, "R", 29, 1, -1, "Jungrinderaufzucht AF/GL mit Weide >24 M", "jumw3", WeidetierNDS.Jungrinder)
            Add(1060, "R", 29, 1, -1, "Jungrinderaufzucht AF/GL mit Weide 13-24 M", "jumw2", WeidetierNDS.Jungrinder)
            Add(1061, "R", 29, 1, -1, "Jungrinderaufzucht AF/GL mit Weide 7-12 M", "jumw1", WeidetierNDS.Jungrinder)
            Add(1062, "R", 29, 1, -1, "Jungrinderaufzucht AF/GL ohne Weide >24 M", "juow3", WeidetierNDS.Jungrinder)
            Add(1063, "R", 29, 1, -1, "Jungrinderaufzucht AF/GL ohne Weide 13-24 M", "juow2", WeidetierNDS.Jungrinder)
            Add(1064, "R", 29, 1, -1, "Jungrinderaufzucht AF/GL ohne Weide 7-12 M", "juow1", WeidetierNDS.Jungrinder)
            Add(1065, "R", 29, 1, -1, "Jungrinderaufzucht GL ext 13-24 M", "juge2", WeidetierNDS.Jungrinder)
            Add(1066, "R", 29, 1, -1, "Jungrinderaufzucht GL ext 7-12 M", "juge1", WeidetierNDS.Jungrinder)
            Add(1067, "R", 29, 1, -1, "Jungrinderaufzucht GL ext älter 24 M", "juge3", WeidetierNDS.Jungrinder)
            Add(1068, "R", 29, 1, -1, "Jungrinderaufzucht GL konv 13-24 M", "jugk2", WeidetierNDS.Jungrinder)
            Add(1069, "R", 29, 1, -1, "Jungrinderaufzucht GL konv 7-12 M", "jugk1", WeidetierNDS.Jungrinder)
            Add(1070, "R", 29, 1, -1, "Jungrinderaufzucht GL konv älter 24 M", "jugk3", WeidetierNDS.Jungrinder)
            Add(1071, "R", 29, 1, -1, "Kälber bis 6 Monate Zucht/Mast", "käl6m", WeidetierNDS.Kälber)
            Add(1072, "R", 29, 1, -1, "Kälberaufzucht 16 Wo", "käl16", WeidetierNDS.Kälber)
            Add(1073, "R", 29, 1, -1, "Kälbermast 50-250kg 2.1 DG", "kälbe", WeidetierNDS.Kälber)
            ' Mutterkühe is used only by these three entries, and the name text is the only thing
            ' that tells them apart.
            Add(1074, "R", 29, 1, -1, "Mutterkuh  500 kg 6Mo 200 kg", "muku1", WeidetierNDS.Mutterkühe)
            Add(1075, "R", 29, 1, -1, "Mutterkuh  700 kg 6Mo 230 kg", "muku2", WeidetierNDS.Mutterkühe)
            Add(1076, "R", 29, 1, -1, "Mutterkuh  700 kg 9Mo 340 kg", "muku3", WeidetierNDS.Mutterkühe)
            ' Within each dairy block the ids do not follow the numeric order of the name, for
            ' example 1077 is the 10000 variant and 1080 is the 6000 variant. Code order
            ' (mvaw1..mvaw7) is the reliable sequence.
            Add(1077, "R", 29, 1, -1, "MV AF mit Weide 10000", "mvaw5", WeidetierNDS.Milchkühe)
            Add(1078, "R", 29, 1, -1, "MV AF mit Weide 11000", "mvaw6", WeidetierNDS.Milchkühe)
            Add(1079, "R", 29, 1, -1, "MV AF mit Weide 12000", "mvaw7", WeidetierNDS.Milchkühe)
            Add(1080, "R", 29, 1, -1, "MV AF mit Weide 6000", "mvaw1", WeidetierNDS.Milchkühe)
            Add(1081, "R", 29, 1, -1, "MV AF mit Weide 7000", "mvaw2", WeidetierNDS.Milchkühe)
            Add(1082, "R", 29, 1, -1, "MV AF mit Weide 8000", "mvaw3", WeidetierNDS.Milchkühe)
            Add(1083, "R", 29, 1, -1, "MV AF mit Weide 9000", "mvaw4", WeidetierNDS.Milchkühe)
            Add(1084, "R", 29, 1, -1, "MV AF ohne Weide 10000", "mvao5", WeidetierNDS.Milchkühe)
            Add(1085, "R", 29, 1, -1, "MV AF ohne Weide 11000", "mvao6", WeidetierNDS.Milchkühe)
            Add(1086, "R", 29, 1, -1, "MV AF ohne Weide 12000", "mvao7", WeidetierNDS.Milchkühe)
            Add(1087, "R", 29, 1, -1, "MV AF ohne Weide 6000", "mvao1", WeidetierNDS.Milchkühe)
            Add(1088, "R", 29, 1, -1, "MV AF ohne Weide 7000", "mvao2", WeidetierNDS.Milchkühe)
            Add(1089, "R", 29, 1, -1, "MV AF ohne Weide 8000", "mvao3", WeidetierNDS.Milchkühe)
            Add(1090, "R", 29, 1, -1, "MV AF ohne Weide 9000", "mvao4", WeidetierNDS.Milchkühe)
            Add(1091, "R", 29, 1, -1, "MV AF/GL mit Weide 10000", "mvmw5", WeidetierNDS.Milchkühe)
            Add(1092, "R", 29, 1, -1, "MV AF/GL mit Weide 11000", "mvmw6", WeidetierNDS.Milchkühe)
            Add(1093, "R", 29, 1, -1, "MV AF/GL mit Weide 12000", "mvmw7", WeidetierNDS.Milchkühe)
            Add(1094, "R", 29, 1, -1, "MV AF/GL mit Weide 6000", "mvmw1", WeidetierNDS.Milchkühe)
            Add(1095, "R", 29, 1, -1, "MV AF/GL mit Weide 7000", "mvmw2", WeidetierNDS.Milchkühe)
            Add(1096, "R", 29, 1, -1, "MV AF/GL mit Weide 8000", "mvmw3", WeidetierNDS.Milchkühe)
            Add(1097, "R", 29, 1, -1, "MV AF/GL mit Weide 9000", "mvmw4", WeidetierNDS.Milchkühe)
            Add(1098, "R", 29, 1, -1, "MV AF/GL ohne Weide 10000", "mvow5", WeidetierNDS.Milchkühe)
            Add(1099, "R", 29, 1, -1, "MV AF/GL ohne Weide 11000", "mvow6", WeidetierNDS.Milchkühe)
            Add(1100, "R", 29, 1, -1, "MV AF/GL ohne Weide 12000", "mvow7", WeidetierNDS.Milchkühe)
            Add(1101, "R", 29, 1, -1, "MV AF/GL ohne Weide 6000", "mvow1", WeidetierNDS.Milchkühe)
            Add(1102, "R", 29, 1, -1, "MV AF/GL ohne Weide 7000", "mvow2", WeidetierNDS.Milchkühe)
            Add(1103, "R", 29, 1, -1, "MV AF/GL ohne Weide 8000", "mvow3", WeidetierNDS.Milchkühe)
            Add(1104, "R", 29, 1, -1, "MV AF/GL ohne Weide 9000", "mvow4", WeidetierNDS.Milchkühe)
            Add(1115, "R", 29, 1, -1, "MV klein AF mit Weide 5000", "mvkw1", WeidetierNDS.Milchkühe)
            Add(1116, "R", 29, 1, -1, "MV klein AF mit Weide 6000", "mvkw2", WeidetierNDS.Milchkühe)
            Add(1117, "R", 29, 1, -1, "MV klein AF mit Weide 7000", "mvkw3", WeidetierNDS.Milchkühe)
            Add(1118, "R", 29, 1, -1, "MV klein AF mit Weide 8000", "mvkw4", WeidetierNDS.Milchkühe)
            Add(1119, "R", 29, 1, -1, "MV klein AF mit Weide 9000", "mvkw5", WeidetierNDS.Milchkühe)
            ' These three entries are filed under Jungrinder although their names describe
            ' fattening, so consumers grouping by KategorieNDS will count them as young cattle.
            Add(1120, "R", 29, 1, -1, "RiMa Geburt bis 675 kg HOL19M", "rimah", WeidetierNDS.Jungrinder)
            Add(1121, "R", 29, 1, -1, "RiMa Geburt bis 750 kg FV19M", "rimaf", WeidetierNDS.Jungrinder)
            Add(1122, "R", 29, 1, -1, "Rosa Kalbfleisch 50-350kg 1.3 DG", "rokal", WeidetierNDS.Jungrinder)
            ' Each pig production stage comes in up to three feeding variants with consecutive ids
            ' and codes ending re, st or rr, all with identical numeric arguments.
            Add(1123, "S", 13, 1, -1, "Abferkelbetrieb. 22 F. bis 8 kg. N/P-red", "a22re", WeidetierNDS.Sonstige)
            Add(1124, "S", 13, 1, -1, "Abferkelbetrieb. 22 F. bis 8 kg. Standard", "a22st", WeidetierNDS.Sonstige)
            Add(1125, "S", 13, 1, -1, "Abferkelbetrieb. 22 F. bis 8 kg. stark N/P-red", "a22rr", WeidetierNDS.Sonstige)
            Add(1126, "S", 13, 1, -1, "Abferkelbetrieb. 25 F. bis 8 kg. N/P-red", "a25re", WeidetierNDS.Sonstige)
            Add(1127, "S", 13, 1, -1, "Abferkelbetrieb. 25 F. bis 8 kg. Standard", "a25st", WeidetierNDS.Sonstige)
            Add(1128, "S", 13, 1, -1, "Abferkelbetrieb. 25 F. bis 8 kg. stark N/P-red", "a25rr", WeidetierNDS.Sonstige)
            Add(1129, "S", 13, 1, -1, "Abferkelbetrieb. 28 F. bis 8 kg. N/P-red", "a28re", WeidetierNDS.Sonstige)
            Add(1130, "S", 13, 1, -1, "Abferkelbetrieb. 28 F. bis 8 kg. Standard", "a28st", WeidetierNDS.Sonstige)
            Add(1131, "S", 13, 1, -1, "Abferkelbetrieb. 28 F. bis 8 kg. stark N/P-red", "a28rr", WeidetierNDS.Sonstige)
            Add(1132, "S", 13, 1, -1, "Deckbetrieb. 22 F. bis 8 kg. N/P-red", "d22re", WeidetierNDS.Sonstige)
            Add(1133, "S", 13, 1, -1, "Deckbetrieb. 22 F. bis 8 kg. Standard", "d22st", WeidetierNDS.Sonstige)
            Add(1134, "S", 13, 1, -1, "Deckbetrieb. 22 F. bis 8 kg. stark N/P-red", "d22rr", WeidetierNDS.Sonstige)
            Add(1135, "S", 13, 1, -1, "Deckbetrieb. 25 F. bis 8 kg. N/P-red", "d25re", WeidetierNDS.Sonstige)
            Add(1136, "S", 13, 1, -1, "Deckbetrieb. 25 F. bis 8 kg. Standard", "d25st", WeidetierNDS.Sonstige)
            Add(1137, "S", 13, 1, -1, "Deckbetrieb. 25 F. bis 8 kg. stark N/P-red", "d25rr", WeidetierNDS.Sonstige)
            Add(1138, "S", 13, 1, -1, "Deckbetrieb. 28 F. bis 8 kg. N/P-red", "d28re", WeidetierNDS.Sonstige)
            Add(1139, "S", 13, 1, -1, "Deckbetrieb. 28 F. bis 8 kg. Standard", "d28st", WeidetierNDS.Sonstige)
            Add(1140, "S", 13, 1, -1, "Deckbetrieb. 28 F. bis 8 kg. stark N/P-red", "d28rr", WeidetierNDS.Sonstige)
            ' Piglet and fattening entries differ only in the growth figure inside name and code,
            ' such as 450 versus 500 g.
            Add(1141, "S", 13, 1, -1, "Ferkel (8-28 kg). 450 g TZ. N/P-red", "felre", WeidetierNDS.Sonstige)
            Add(1142, "S", 13, 1, -1, "Ferkel (8-28 kg). 450 g TZ. Standard", "felst", WeidetierNDS.Sonstige)
            Add(1143, "S", 13, 1, -1, "Ferkel (8-28 kg). 450 g TZ. stark-N/P-red", "felrr", WeidetierNDS.Sonstige)
            Add(1144, "S", 13, 1, -1, "Ferkel (8-28 kg). 500 g TZ. N/P-red", "fesre", WeidetierNDS.Sonstige)
            Add(1145, "S", 13, 1, -1, "Ferkel (8-28 kg). 500 g TZ. Standard", "fesst", WeidetierNDS.Sonstige)
            Add(1146, "S", 13, 1, -1, "Ferkel (8-28 kg). 500 g TZ. stark N/P-red", "fesrr", WeidetierNDS.Sonstige)
            Add(1147, "S", 13, 1, -1, "Jungebermast. 850 g TZ. w zu m 1 zu 1. N/P-red", "jmlre", WeidetierNDS.Sonstige)
            Add(1148, "S", 13, 1, -1, "Jungebermast. 850 g TZ. w zu m 1 zu 1. Standard", "jmlst", WeidetierNDS.Sonstige)
            Add(1149, "S", 13, 1, -1, "Jungebermast. 900 g TZ. 100 % Eber. N/P-red", "jmsre", WeidetierNDS.Sonstige)
            Add(1150, "S", 13, 1, -1, "Jungebermast. 900 g TZ. 100 % Eber. Standard", "jmsst", WeidetierNDS.Sonstige)
            Add(1155, "S", 13, 1, -1, "Mastschwein. 950 g TZ. Standard", "m95st", WeidetierNDS.Sonstige)
            Add(1159, "S", 13, 1, -1, "Mastschwein. 750 g TZ. N/P-red", "m75re", WeidetierNDS.Sonstige)
            Add(1160, "S", 13, 1, -1, "Mastschwein. 750 g TZ. Standard", "m75st", WeidetierNDS.Sonstige)
            Add(1161, "S", 13, 1, -1, "Mastschwein. 750 g TZ. stark N/P-red", "m75rr", WeidetierNDS.Sonstige)
            Add(1162, "S", 13, 1, -1, "Mastschwein. 850 g TZ. N/P-red", "m85re", WeidetierNDS.Sonstige)
            Add(1163, "S", 13, 1, -1, "Mastschwein. 850 g TZ. Standard", "m85st", WeidetierNDS.Sonstige)
            Add(1164, "S", 13, 1, -1, "Mastschwein. 850 g TZ. stark N/P-red", "m85rr", WeidetierNDS.Sonstige)
            Add(1165, "S", 13, 1, -1, "Mastschwein. 950 g TZ. N/P-red", "m95re", WeidetierNDS.Sonstige)
            Add(1166, "S", 13, 1, -1, "Mastschwein. 950 g TZ. stark N/P-red", "m95rr", WeidetierNDS.Sonstige)
            Add(1167, "S", 13, 1, -1, "Schwein weibl. Tiere 800 g TZ. N/P-red", "swere", WeidetierNDS.Sonstige)
            Add(1168, "S", 13, 1, -1, "Schwein weibl. Tiere 800 g TZ. Standard", "swest", WeidetierNDS.Sonstige)
            Add(1169, "S", 13, 1, -1, "Wartebetrieb. 22 F. bis 8 kg. N/P-red", "w22re", WeidetierNDS.Sonstige)
            Add(1170, "S", 13, 1, -1, "Wartebetrieb. 22 F. bis 8 kg. Standard", "w22st", WeidetierNDS.Sonstige)
            Add(1171, "S", 13, 1, -1, "Wartebetrieb. 22 F. bis 8 kg. stark N/P-red", "w22rr", WeidetierNDS.Sonstige)
            Add(1172, "S", 13, 1, -1, "Wartebetrieb. 25 F. bis 8 kg. N/P-red", "w25re", WeidetierNDS.Sonstige)
            Add(1173, "S", 13, 1, -1, "Wartebetrieb. 25 F. bis 8 kg. Standard", "w25st", WeidetierNDS.Sonstige)
            Add(1174, "S", 13, 1, -1, "Wartebetrieb. 25 F. bis 8 kg. stark N/P-red", "w25rr", WeidetierNDS.Sonstige)
            Add(1175, "S", 13, 1, -1, "Wartebetrieb. 28 F. bis 8 kg. N/P-red", "w28re", WeidetierNDS.Sonstige)
            Add(1176, "S", 13, 1, -1, "Wartebetrieb. 28 F. bis 8 kg. Standard", "w28st", WeidetierNDS.Sonstige)
            Add(1177, "S", 13, 1, -1, "Wartebetrieb. 28 F. bis 8 kg. stark N/P-red", "w28rr", WeidetierNDS.Sonstige)
            ' The breeding sow block covers three litter counts, two end weights and three
            ' variants. That gives 18 entries with ids 1179 to 1196 and codes z22sr to z28lv.
            Add(1179, "S", 13, 1, -1, "Zuchtsauen (ab Belegen). 22 F. bis 28 kg. N/P-red", "z22sr", WeidetierNDS.Sonstige)
            Add(1180, "S", 13, 1, -1, "Zuchtsauen (ab Belegen). 22 F. bis 28 kg. Standard", "z22ss", WeidetierNDS.Sonstige)
            Add(1181, "S", 13, 1, -1, "Zuchtsauen (ab Belegen). 22 F. bis 28 kg. stark N/P-red", "z22sv", WeidetierNDS.Sonstige)
            Add(1182, "S", 13, 1, -1, "Zuchtsauen (ab Belegen). 22 F. bis 8 kg. N/P-red", "z22lr", WeidetierNDS.Sonstige)
            Add(1183, "S", 13, 1, -1, "Zuchtsauen (ab Belegen). 22 F. bis 8 kg. Standard", "z22ls", WeidetierNDS.Sonstige)
            Add(1184, "S", 13, 1, -1, "Zuchtsauen (ab Belegen). 22 F. bis 8 kg. stark N/P-red", "z22lv", WeidetierNDS.Sonstige)
            Add(1185, "S", 13, 1, -1, "Zuchtsauen (ab Belegen). 25 F. bis 28 kg. N/P-red", "z25sr", WeidetierNDS.Sonstige)
            Add(1186, "S", 13, 1, -1, "Zuchtsauen (ab Belegen). 25 F. bis 28 kg. Standard", "z25ss", WeidetierNDS.Sonstige)
            Add(1187, "S", 13, 1, -1, "Zuchtsauen (ab Belegen). 25 F. bis 28 kg. stark N/P-red", "z25sv", WeidetierNDS.Sonstige)
            Add(1188, "S", 13, 1, -1, "Zuchtsauen (ab Belegen). 25 F. bis 8 kg. N/P-red", "z25lr", WeidetierNDS.Sonstige)
            Add(1189, "S", 13, 1, -1, "Zuchtsauen (ab Belegen). 25 F. bis 8 kg. Standard", "z25ls", WeidetierNDS.Sonstige)
            Add(1190, "S", 13, 1, -1, "Zuchtsauen (ab Belegen). 25 F. bis 8 kg. stark N/P-red", "z25lv", WeidetierNDS.Sonstige)
            Add(1191, "S", 13, 1, -1, "Zuchtsauen (ab Belegen). 28 F. bis 28 kg. N/P-red", "z28sr", WeidetierNDS.Sonstige)
            Add(1192, "S", 13, 1, -1, "Zuchtsauen (ab Belegen). 28 F. bis 28 kg. Standard", "z28ss", WeidetierNDS.Sonstige)
            Add(1193, "S", 13, 1, -1, "Zuchtsauen (ab Belegen). 28 F. bis 28 kg. stark N/P-red", "z28sv", WeidetierNDS.Sonstige)
            Add(1194, "S", 13, 1, -1, "Zuchtsauen (ab Belegen). 28 F. bis 8 kg. N/P-red", "z28lr", WeidetierNDS.Sonstige)
            Add(1195, "S", 13, 1, -1, "Zuchtsauen (ab Belegen). 28 F. bis 8 kg. Standard", "z28ls", WeidetierNDS.Sonstige)
            Add(1196, "S", 13, 1, -1, "Zuchtsauen (ab Belegen). 28 F. bis 8 kg. stark N/P-red", "z28lv", WeidetierNDS.Sonstige)
            ' The final three entries use groups "E" and "Z". Every id in the list is distinct,
            ' and ascending except where ids 1155 and 1159 are out of place.
            Add(1199, "E", 16, 5, -1, "Lama. Alpaka", "lamal", WeidetierNDS.Sonstige)
            Add(1201, "Z", 16, 5, -1, "Mutterschaf (1.1 Lämmer). 40 kg Zuw.. ext", "mus11", WeidetierNDS.Schafe)
            Add(1203, "Z", 16, 5, -1, "Mutterschaf (ohne Lamm). andere Schafe. konv", "musol", WeidetierNDS.Schafe)

            ' The loader must run only after all Add calls, because GetTierart searches MapObject
            ' and can only attach data to entries that already exist.
            If Not IstServer Then WDungDatenLaden()

        End Sub

        ''' <summary>
        ''' Reads the manure data file row by row into WDTier objects and attaches each one to the
        ''' Tierart whose BwCode equals the row's first column. Any exception ends the whole loop.
        ''' Rows processed before the failure keep their DungInfo, and the rest stay Nothing.
        ''' </summary>
        Private Sub WDungDatenLaden()
            Dim _file As String
            ' The path is built from Environment.CurrentDirectory, not from the assembly location,
            ' so the file is found only when the process starts in the folder that contains the
            ' Excel subfolder.
            _file = Path.Combine(Environment.CurrentDirectory, "Excel", "Gülle2020.csv")
            Try
                ' The file is decoded as UTF-8, so codes with umlauts such as "gänmm" or "käl16"
                ' match only if the file really is UTF-8. In another encoding those rows find no
                ' Tierart and are silently skipped.
                Using Datei As New FileIO.TextFieldParser(_file, System.Text.Encoding.UTF8)
                    With Datei
                        ' Fields are split on semicolons only. TextFieldParser still honours
                        ' quoted fields by default, so a semicolon inside quotes stays in one
                        ' field.
                        .SetDelimiters(";")
                        ' The first line is read and discarded as a header. For an empty file
                        ' ReadFields returns Nothing and EndOfData is already true, so no row is
                        ' processed.
                        Dim aktZeile As String() = .ReadFields   'Kopfzeile

                        ' Every row must have at least 48 fields, because index 47 is read
                        ' unconditionally. A shorter row throws IndexOutOfRangeException, which
                        ' the Catch below handles like a missing file.
                        While Not Datei.EndOfData
                            aktZeile = .ReadFields
                            ' A new WDTier per row, so no values leak from one row to the next;
                            ' properties whose parse fails keep their default of 0 or False.
                            Dim wdt As New WDTier()
                            'Werte einlesen
                            ' ##############Gruppe###################
                            wdt.Code = aktZeile(0)
                            ' Gruppe here is the CSV text from column 2, unrelated to the
                            ' one-letter Gruppe of Tierart. WeideWirksamkeit compares exactly this
                            ' text.
                            wdt.Name = aktZeile(1)
                            wdt.Gruppe = aktZeile(2)
                            ' Double.TryParse uses the current culture, so the decimal separator
                            ' in the file must match the machine's culture. An unparsable or empty
                            ' field sets the property to 0 instead of failing.
                            Double.TryParse(aktZeile(3), wdt.TSGülle)
                            Double.TryParse(aktZeile(4), wdt.TSJauch)
                            Double.TryParse(aktZeile(5), wdt.TS_Festmist_wenig)
                            Double.TryParse(aktZeile(6), wdt.TS_Festmist_mittel)
                            Double.TryParse(aktZeile(7), wdt.TS_Festmist_viel)
                            Double.TryParse(aktZeile(8), wdt.MengeGülle)
                            Double.TryParse(aktZeile(9), wdt.Menge_Fest_wenig)
                            ' The amount columns are interleaved: solid manure comes from columns
                            ' 9, 11 and 13, liquid from 10 and 12. Columns 14 to 17 are skipped,
                            ' and the "viel" level has no liquid amount.
                            Double.TryParse(aktZeile(11), wdt.Menge_Fest_mittel)
                            Double.TryParse(aktZeile(13), wdt.Menge_Fest_viel)
                            Double.TryParse(aktZeile(10), wdt.Menge_Flüssig_wenig)
                            Double.TryParse(aktZeile(12), wdt.Menge_Flüssig_mittel)
                            ' Nutrient contents come from columns 18 to 21. Property S is never
                            ' assigned by this loader and stays 0.
                            Double.TryParse(aktZeile(18), wdt.N)
                            Double.TryParse(aktZeile(19), wdt.P)
                            Double.TryParse(aktZeile(20), wdt.K)
                            Double.TryParse(aktZeile(21), wdt.Mg)
                            ' Only the exact lowercase string "t" sets a flag. "T", "true" or
                            ' values with spaces leave it False, and columns 22 to 27 are not read
                            ' at all.
                            If aktZeile(28) = "t" Then wdt.Haltung_Gülle = True
                            If aktZeile(29) = "t" Then wdt.Haltung_Trockenkot = True
                            If aktZeile(30) = "t" Then wdt.Haltung_Wenig = True
                            If aktZeile(31) = "t" Then wdt.Haltung_Mittel = True
                            If aktZeile(32) = "t" Then wdt.Haltung_Viel = True
                            ' Per-level nutrient values for "wenig" and "mittel" come from columns
                            ' 34 to 39. Column 33 is skipped, and there is no "viel" counterpart.
                            Double.TryParse(aktZeile(34), wdt.N_wenig)
                            Double.TryParse(aktZeile(35), wdt.P_wenig)
                            Double.TryParse(aktZeile(36), wdt.K_wenig)
                            Double.TryParse(aktZeile(37), wdt.N_mittel)
                            Double.TryParse(aktZeile(38), wdt.P_mittel)
                            Double.TryParse(aktZeile(39), wdt.K_mittel)
                            ' Short.TryParse accepts only whole numbers in the Int16 range. A
                            ' value with decimals, such as "12,5", or out of range yields 0.
                            Short.TryParse(aktZeile(40), wdt.GülleLagerVerlust)
                            Short.TryParse(aktZeile(41), wdt.GülleAusVerlust)
                            Short.TryParse(aktZeile(42), wdt.MistLagerVerlust)
                            Short.TryParse(aktZeile(43), wdt.MistAusVerlust)
                            Short.TryParse(aktZeile(44), wdt.NwirkGülleAcker)
                            Short.TryParse(aktZeile(45), wdt.NwirkGülleGrün)
                            Short.TryParse(aktZeile(46), wdt.NwirkFestAcker)
                            Short.TryParse(aktZeile(47), wdt.NwirkFestGrün)

                            ' This lookup is a linear search over every entry for each row. If
                            ' several rows share a code, the last one read overwrites DungInfo.
                            Dim tierart = GetTierart(wdt.Code)
                            ' Rows whose code matches no Tierart are discarded without notice, so
                            ' spelling differences between the file and the codes in the
                            ' constructor lose that row's data.
                            If tierart IsNot Nothing Then tierart.DungInfo = wdt

                        End While
                    End With
                End Using
            Catch ex As Exception
                ' Any exception, including a parse or index error, is reported through the first
                ' Daten instance with code 999 and a text naming the file, whatever the actual
                ' cause.
                Daten.Instance(0).OnRaiseError(ex, $"Fehler beim Laden der Dungdaten{vbCrLf}{_file}{vbCrLf}nicht gefunden", 999)
                ' After reporting, a message box is shown. Because this runs from the constructor,
                ' construction blocks until the user closes it, and the object is then used with
                ' partial or no dung data.
                MsgBox($"UPS{vbCrLf}{_file}{vbCrLf}nicht gefunden")
            End Try

        End Sub
#End Region
#Region "Datenzugriff"

        ''' <summary>
        ''' Private helper that only the constructor calls; it keeps the argument order of the
        ''' Tierart constructor, so every Add line maps one to one onto Tierart fields.
        ''' </summary>
        Private Overloads Sub Add(ByVal id As Integer, Gruppe As String, filter As Integer, vorAW As Integer, ByVal GV As Double, ByVal name As String, ByVal code As String, ByVal KatNDS As Tierarten.WeidetierNDS)
            ' The id is the map key, so each id passed by the constructor must differ from every
            ' other.
            MapObject.Add(id, New Tierart(id, Gruppe, filter, vorAW, GV, name, code, KatNDS))
        End Sub
        ''' <summary>
        ''' Returns the first Tierart whose BwCode equals Code, or Nothing when none does. A Nothing
        ''' or empty Code finds no entry, because every code defined here is non-empty.
        ''' </summary>
        Public Function GetTierart(Code As String) As Tierart
            ' CType assumes every value in MapObject is a Tierart. Any other element type in the
            ' map would make this cast throw.
            Return MapObject.Values.FirstOrDefault(Function(TA) CType(TA, Tierart).BwCode = Code)
        End Function

#End Region

#Region "Innere Klasse"
        ''' <summary>
        ''' One catalogue entry. Its values are fixed by the Tierarten constructor, and only
        ''' DungInfo is filled in later by the CSV loader.
        ''' </summary>
        Public Class Tierart
            Inherits StammdatenElement

            ''' <summary>
            ''' Backing field for KategorieNDS. It is written only by the constructor, which gives
            ''' the category no public setter.
            ''' </summary>
            Private _KategorieNDS As WeidetierNDS

            ''' <summary>
            ''' Id and Name are assigned through members declared on StammdatenElement; the
            ''' remaining values go to this class's own properties and the backing field.
            ''' </summary>
            Sub New(ByVal id As Integer, ByVal gruppe As String, filter As Integer, vorAW As Integer, ByVal GV As Double, ByVal name As String, ByVal code As String, ByVal NDS As Tierarten.WeidetierNDS)
                Me.Id = id
                Me.Name = name
                Me.Gruppe = gruppe
                Me.Filter = filter
                Me.VorAW = vorAW
                Me.BwCode = code
                Me.GV = GV
                _KategorieNDS = NDS
            End Sub

            ''' <summary>
            ''' BwCode is the key that both GetTierart and the CSV loader rely on, so changing a
            ''' code here breaks the link to the file's rows.
            ''' </summary>
            Public Property BwCode As String
            ''' <summary>
            ''' GV is stored as given, including the -1 used by many entries; there is no validation
            ''' or range check.
            ''' </summary>
            Public Property GV As Double

            Public Property Gruppe As String
            Public Property Filter As Integer
            Public Property VorAW As Integer
            ''' <summary>
            ''' Read-only, so the NDS category set at construction cannot be changed afterwards,
            ''' unlike the other properties, which all have public setters.
            ''' </summary>
            Public ReadOnly Property KategorieNDS As WeidetierNDS
                Get
                    Return _KategorieNDS
                End Get
            End Property
            ''' <summary>
            ''' Plain data holder for one CSV row of manure data. The loader fills it positionally,
            ''' and it has no behaviour apart from WeideWirksamkeit.
            ''' </summary>
            Public Class WDTier
                Public Property Code As String
                Public Property Name As String
                Public Property Gruppe As String
                Public Property TSGülle As Double
                Public Property TSJauch As Double
                Public Property TS_Festmist_wenig As Double
                Public Property TS_Festmist_mittel As Double
                Public Property TS_Festmist_viel As Double
                '##############################################################################################################################
                Public Property MengeGülle As Double
                ''' <summary>
                ''' The amounts on the three solid levels are listed in order wenig, mittel, viel
                ''' and are read from CSV columns 9, 11 and 13.
                ''' </summary>
                Public Property Menge_Fest_wenig As Double       'kg OS / Tag
                Public Property Menge_Fest_mittel As Double     'kg OS / Tag
                Public Property Menge_Fest_viel As Double       'kg OS / Tag
                Public Property Menge_Flüssig_wenig As Double   'kg Urin / Tag
                Public Property Menge_Flüssig_mittel As Double  'kg Urin / Tag
                '##############################################################################################################################
                Public Property N As Double   'g / kg OS
                Public Property P As Double   'g / kg OS
                Public Property K As Double   'g / kg OS
                Public Property Mg As Double   'g / kg OS
                ''' <summary>
                ''' S has no source column in the loader, so its value is always 0 unless other code
                ''' sets it.
                ''' </summary>
                Public Property S As Double   'g / kg OS
                '##############################################################################################################################
                Public Property Haltung_Gülle As Boolean
                Public Property Haltung_Trockenkot As Boolean
                Public Property Haltung_Wenig As Boolean
                Public Property Haltung_Mittel As Boolean
                Public Property Haltung_Viel As Boolean
                '##############################################################################################################################
                Public Property N_wenig As Double      ' g N kg             !!! Komma fehlt in cvs !!!!
                Public Property P_wenig As Double      ' g P kg 
                Public Property K_wenig As Double      ' g K kg 
                Public Property N_mittel As Double     ' g N kg 
                Public Property P_mittel As Double     ' g P kg 
                Public Property K_mittel As Double     ' g K kg 
                '##############################################################################################################################
                Public Property GülleLagerVerlust As Short  'in Prozent
                Public Property GülleAusVerlust As Short
                Public Property MistLagerVerlust As Short
                Public Property MistAusVerlust As Short

                Public Property NwirkGülleAcker As Short
                Public Property NwirkGülleGrün As Short
                Public Property NwirkFestAcker As Short
                Public Property NwirkFestGrün As Short
                '##############################################################################################################################
                Function WeideWirksamkeit() As Double
                    ' The comparison is exact and case-sensitive against the CSV text, so "RINDER"
                    ' and "SCHWEINE" give 0.7 and "GEFLUEGEL" gives 0.6. For example, a Gruppe of
                    ' "Rinder" falls through to 0.55.
                    If Gruppe = "RINDER" OrElse Gruppe = "SCHWEINE" Then Return 0.7
                    If Gruppe = "GEFLUEGEL" Then Return 0.6
                    ' Fallback for every other Gruppe value, including Nothing or an empty string.
                    Return 0.55

                End Function
            End Class
            ''' <summary>
            ''' Nothing until WDungDatenLaden finds a matching CSV row. It stays Nothing in server
            ''' mode and after a load failure, so readers must check for Nothing.
            ''' </summary>
            Public Property DungInfo As WDTier

        End Class

        ''' <summary>
        ''' Categories carry the default underlying values 0 to 9 in declaration order. Reordering
        ''' them would change any stored or compared numeric value.
        ''' </summary>
        Public Enum WeidetierNDS
            Geflügel
            Kälber
            Jungrinder
            Milchkühe
            Mutterkühe
            Ochsen
            Pferde
            Schafe
            Ziegen
            Sonstige
        End Enum

#End Region

    End Class
End Namespace
