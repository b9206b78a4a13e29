' Seeds a fixed catalogue of Kontrolle rows from the single routine KontrollenAnlegen, which
' belongs to the partial LeerDBFuellen class. It calls AddKontrolle once for each literal row.
' Every call has the same six-argument shape: an integer ID, a display name, two small integer
' codes, a fifth integer that is 0 or 3, and a final string that is either empty or a braced
' GUID-style text. The routine keeps no state of its own and reads nothing back. What a repeated
' run or a clashing ID does is decided entirely inside AddKontrolle.
Imports Datenmodel.modDatenbank
Imports Datenmodel.GrundDaten

Namespace GrundDaten
Partial Public Class LeerDBFuellen

#Region "Kontrollen"

    ''' <summary>
    ''' Runs top to bottom with no branches, loops or error handling, so an exception from one
    ''' AddKontrolle call stops every later row while the earlier ones have already been handed
    ''' over. IDs are not passed in one ascending sweep: the 991 to 994 rows come first and the 101
    ''' to 110 rows come last, after 1346. Any code that relies on insertion order sees that
    ''' sequence, not sorted IDs.
    ''' </summary>
    Private Sub KontrollenAnlegen()

        'Kontrollen Kein Schadschwellenwert erreicht    ProduktID artId Schadschwelle erreicht Parameter
        AddKontrolle(991, "kc Stadium 1", 29, 11, 0, "")
        ' The rows 991 to 994 are the only ones using the code pair 29 and 11, and each passes an
        ' empty final string. The 101 to 110 rows at the end share the leading 29 but pair it with
        ' 8 and a filled string, so the second code is what separates the two blocks.
        AddKontrolle(992, "kc Stadium 2", 29, 11, 0, "")
        AddKontrolle(993, "kc Stadium 3", 29, 11, 0, "")
        AddKontrolle(994, "kc Stadium 4", 29, 11, 0, "")

        'Schorfbefall an Trieben
        AddKontrolle(1001, "Triebschorf (Ende Askosporenflug)", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        ' Most rows from here on share the string ending in 401. A name that must also cover
        ' another value of that string is repeated as a separate row with its own ID rather than
        ' taking a list, as the Mehltau, Monilia Spitzendürre and Bitterfäule groups further down
        ' show.
        AddKontrolle(1002, "Triebschorf (Spätschorf Saisonende)", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        ' Within the rows led by 32, the second code is mostly 2, but 1005 below passes 4 and 1006
        ' and 1007 pass 1. That code therefore varies inside one leading code and cannot be
        ' derived from it.
        AddKontrolle(1003, "Fruchtschorf", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")

        'Regenflecken
        AddKontrolle(1004, "Regenflecken", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")

        'Berostung
        AddKontrolle(1005, "Berostung", 32, 4, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")

        'Schädlinge

        'Apfelwickler 1. Generation
        AddKontrolle(1006, "Apfelwickler 1. Generation", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        ' No call in this routine passes ID 1008, so a lookup by that ID finds nothing seeded
        ' here. The same holds for 1021 and 1158 and for wider ranges such as 1023 to 1049 and
        ' 1059 to 1130.
        AddKontrolle(1007, "Apfelwickler (Ernte)", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")

        'Feuerbrand
        AddKontrolle(1009, "Feuerbrand", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")

        'Spinnmilben
        AddKontrolle(1010, "Spinnmilben", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")

        'Abschluß Triebwachstum Spätsommer
        AddKontrolle(1011, "Abschluß Triebwachstum Spätsommer", 31, 4, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")

        'Abschluß Triebwachstum Herbst
        AddKontrolle(1012, "Abschluß Triebwachstum Herbst", 31, 4, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")

        'Lagerkrankheiten
        AddKontrolle(1013, "Gloeosporium (Lagerkrankheiten)", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        ' The three Lager rows differ from Triebschorf and Fruchtschorf only in ID and name, and
        ' they use the same codes 32 and 2. The leading code 31 appears only on the two Abschluß
        ' Triebwachstum rows 1011 and 1012 above, both with second code 4.
        AddKontrolle(1014, "Lagerschorf (Lagerkrankheiten)", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        AddKontrolle(1015, "Sonstige Lagerkrankheiten", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")

        'Baumausfälle
        AddKontrolle(1016, "Baumausfälle durch Obstbaumkrebs", 33, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        ' The Baumausfälle block is the only one with leading code 33. Within it the second code
        ' is not uniform: 1016 and 1017 pass 2, while 1018 to 1020 pass 4.
        AddKontrolle(1017, "Baumausfälle durch Kragenfäule", 33, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        AddKontrolle(1018, "Baumausfälle durch Feldmäuse", 33, 4, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        AddKontrolle(1019, "Baumausfälle durch Wühlmäuse", 33, 4, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        AddKontrolle(1020, "Baumausfälle durch Feuerbrand", 33, 4, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")

        ' After the 33 block, 1022 returns to codes 32 and 2, so the leading code cannot be read
        ' off the position of a row in the call order.
        AddKontrolle(1022, "Schorf an Rosettenblättern", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")

        'Abiotisches
        AddKontrolle(1050, "Hagel", 34, 5, 0, "")
        ' Rows 1050 to 1058 are the only ones with leading code 34. Every one of them passes
        ' second code 5 and an empty final string, so none is tied to a particular value of that
        ' string.
        AddKontrolle(1051, "Starkregen", 34, 5, 0, "")
        AddKontrolle(1052, "Blütenfrost", 34, 5, 0, "")
        AddKontrolle(1053, "Winterfrost", 34, 5, 0, "")
        AddKontrolle(1054, "Hitzestress", 34, 5, 0, "")
        AddKontrolle(1055, "Trockenheit", 34, 5, 0, "")
        AddKontrolle(1056, "Starkwind / Sturm", 34, 5, 0, "")
        AddKontrolle(1057, "Sonnenbrand", 34, 5, 0, "")
        ' 1058 is the last of the nine rows in this block. The next ID passed is 1131, so nothing
        ' between them is created here.
        AddKontrolle(1058, "Alternanz", 34, 5, 0, "")

        'schorfinfektionen
        AddKontrolle(1131, "Vorblüte Schorfinfektionen", 30, 10, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        ' Rows 1131 to 1143 all use codes 30 and 10. The leading 30 is shared with rows 1190 to
        ' 1198, which pair it with 3 instead, so only the second code separates these two blocks.
        AddKontrolle(1132, "Blüte Schorfinfektionen", 30, 10, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        AddKontrolle(1133, "Nachblüte Schorfinfektionen", 30, 10, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        AddKontrolle(1134, "Schorfinfektionen bis Ende Askosporenflug", 30, 10, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        AddKontrolle(1135, "Schorfinfektionen nach Ende Askosporenflug", 30, 10, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        ' The Schwere rows 1136 to 1140 repeat the five names above with that prefix and an ID
        ' five higher. For example, Vorblüte at 1131 is matched by 1136, and Nachblüte at 1133 by
        ' 1138.
        AddKontrolle(1136, "Vorblüte Schwere Schorfinfektionen", 30, 10, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        AddKontrolle(1137, "Blüte Schwere Schorfinfektionen", 30, 10, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        AddKontrolle(1138, "Nachblüte Schwere Schorfinfektionen", 30, 10, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        AddKontrolle(1139, "Schwere Schorfinfektionen bis Ende Askosporenflug", 30, 10, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        AddKontrolle(1140, "Schwere Schorfinfektionen nach Ende Askosporenflug", 30, 10, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")

        'Rußfleckeninfektionen
        AddKontrolle(1141, "Infektionen Rußfleckenkrankheit", 30, 10, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")

        'Eiablagetage Apfelwickler 1. Generation
        AddKontrolle(1142, "Eiablagetage Apfelwickler 1. Generation", 30, 10, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")

        'Eiablagetage Apfelwickler 2. Generation
        AddKontrolle(1143, "Eiablagetage Apfelwickler 2. Generation", 30, 10, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")

        'Mehltau
        AddKontrolle(1150, "Mehltau", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        ' This row has the same name as 1150 but a different final string, so two rows named
        ' Mehltau exist. Anything that looks up a Kontrolle by name alone gets more than one match
        ' and must also use the ID or that string.
        AddKontrolle(1151, "Mehltau", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000402}")

        'Krankheiten
        AddKontrolle(1152, "Marsonnina Blattfall", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        AddKontrolle(1153, "Topaz-Spots", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")

        ' 1154 and 1155 use the string ending in 402, while the rows just above use 401. The final
        ' string therefore varies independently of the codes 32 and 2.
        AddKontrolle(1154, "Birnenschorf", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000402}")
        AddKontrolle(1155, "Birnenblütenbrand", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000402}")

        ' Four rows share this name, each with its own ID and final string, ending 401, 402, 417
        ' and 418. The IDs run 1156, 1157, 1159 and 1160, skipping 1158.
        AddKontrolle(1156, "Monilia Spitzendürre", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        AddKontrolle(1157, "Monilia Spitzendürre", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000402}")
        AddKontrolle(1159, "Monilia Spitzendürre", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000417}")
        AddKontrolle(1160, "Monilia Spitzendürre", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000418}")

        ' Bitterfäule follows the same one-row-per-string pattern with four consecutive IDs, 1161
        ' to 1164, and strings ending 401, 402, 411 and 412.
        AddKontrolle(1161, "Bitterfäule", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        AddKontrolle(1162, "Bitterfäule", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000402}")
        AddKontrolle(1163, "Bitterfäule", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000411}")
        AddKontrolle(1164, "Bitterfäule", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000412}")

        AddKontrolle(1165, "Narrentaschenkrankheit", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000413}")

        ' 1166 is a single row on the string ending 417. That string is otherwise shared only with
        ' the Monilia, Schrotschuss, Pfirsichwickler and Grüne Pfirsichblattlaus rows.
        AddKontrolle(1166, "Kräuselkrankheit", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000417}")

        ' Schrotschuss has five rows, 1167 to 1171, the largest same-named group among the rows
        ' with codes 32 and 2. Covering one more string value for this name takes a new row with
        ' an unused ID, not a change to an existing one.
        AddKontrolle(1167, "Schrotschuss", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000411}")
        AddKontrolle(1168, "Schrotschuss", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000412}")
        AddKontrolle(1169, "Schrotschuss", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000413}")
        AddKontrolle(1170, "Schrotschuss", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000417}")
        AddKontrolle(1171, "Schrotschuss", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000418}")

        AddKontrolle(1172, "Zwetschgenrost", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000413}")

        ' Sprühfleckenkrankheit takes three rows, 1173 to 1175. The next row, 1176, carries a
        ' different name on the same string as 1175.
        AddKontrolle(1173, "Sprühfleckenkrankheit", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000411}")
        AddKontrolle(1174, "Sprühfleckenkrankheit", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000412}")
        AddKontrolle(1175, "Sprühfleckenkrankheit", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000413}")
        AddKontrolle(1176, "Valsa-Krankheit", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000413}")

        'Beerenobst
        AddKontrolle(1177, "Graufäule (Botrytis)", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000067}")
        ' The Graufäule rows use final strings ending 067, 068 and 069 with the same codes 32 and
        ' 2, so only that string separates them from one another.
        AddKontrolle(1178, "Graufäule (Botrytis)", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000068}")
        AddKontrolle(1179, "Graufäule (Botrytis)", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000069}")
        AddKontrolle(1180, "Eckige Blattfleckenkrankheit", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000067}")
        AddKontrolle(1181, "Weißfleckenkrankheit", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000067}")
        AddKontrolle(1182, "Rote Wurzelfäule", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000067}")
        AddKontrolle(1183, "Verticillum-Fäule", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000067}")
        AddKontrolle(1184, "Lederbeerenkrankheit", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000067}")
        AddKontrolle(1185, "Rutenkrankheit", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000068}")
        ' 1186 introduces the string ending 332. It reappears later for rows such as Roter
        ' Knospenwickler, Kirschessigfliege and Brombeermilbe.
        AddKontrolle(1186, "Rankenkrankheit", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000332}")
        AddKontrolle(1187, "Säulenrost", 32, 2, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000069}")

        ' Rows 1190 to 1197 are the only ones whose fifth argument is 3 rather than 0, and each of
        ' them passes an empty final string.
        AddKontrolle(1190, "Raubmilben", 30, 3, 3, "")
        AddKontrolle(1191, "Ohrwurm", 30, 3, 3, "")
        AddKontrolle(1192, "Asiatischer Marienkäfer", 30, 3, 3, "")
        AddKontrolle(1193, "Zweipunkt-Marienkäfer", 30, 3, 3, "")
        AddKontrolle(1194, "Siebenpunkt-Marienkäfer", 30, 3, 3, "")
        AddKontrolle(1195, "Spinnen", 30, 3, 3, "")
        AddKontrolle(1196, "Blumenwanzen", 30, 3, 3, "")
        AddKontrolle(1197, "Weichwanze", 30, 3, 3, "")
        ' 1198 keeps the codes 30 and 3 of the rows above but passes 0 and the string ending 401.
        ' The 3 in the fifth position is therefore not bound to the code pair 30 and 3.
        AddKontrolle(1198, "Blutlauszehrwespe", 30, 3, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")


        'Schädlinge
        AddKontrolle(1201, "Apfelblütenstecher", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")

        ' Together with 1201 above, the rows from here to 1346 use every ID exactly once, in
        ' ascending order and without gaps, and every one of them passes codes 32 and 1 with a
        ' fifth argument of 0.
        AddKontrolle(1202, "Birnenblütenstecher", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000402}")
        AddKontrolle(1203, "Birnenknospenstecher", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000402}")

        AddKontrolle(1204, "Apfelfruchtstecher", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")

        ' Schmalbauch has two rows, on the strings ending 401 and 413. Same-named rows need not
        ' use neighbouring string values.
        AddKontrolle(1205, "Schmalbauch", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        AddKontrolle(1206, "Schmalbauch", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000413}")

        ' Obstbaumsplintkäfer has six rows. Their strings are not in ascending order, since 413
        ' and 414 come before 411 and 412, so the row order implies no sort on that string.
        AddKontrolle(1207, "Obstbaumsplintkäfer", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        AddKontrolle(1208, "Obstbaumsplintkäfer", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000402}")
        AddKontrolle(1209, "Obstbaumsplintkäfer", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000413}")
        AddKontrolle(1210, "Obstbaumsplintkäfer", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000414}")
        AddKontrolle(1211, "Obstbaumsplintkäfer", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000411}")
        AddKontrolle(1212, "Obstbaumsplintkäfer", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000412}")

        ' Holzbohrer covers the strings ending 401, 402 and 413, a combination that recurs below
        ' for Frostspanner and Weidenbohrer.
        AddKontrolle(1213, "Holzbohrer", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        AddKontrolle(1214, "Holzbohrer", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000402}")
        AddKontrolle(1215, "Holzbohrer", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000413}")

        AddKontrolle(1216, "Pflauemwickler", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000413}")

        ' Heckenwickler combines strings ending 401, 402, 413, 069 and 333 in one group, each
        ' under its own ID from 1217 to 1221.
        AddKontrolle(1217, "Heckenwickler", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        AddKontrolle(1218, "Heckenwickler", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000402}")
        AddKontrolle(1219, "Heckenwickler", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000413}")
        AddKontrolle(1220, "Heckenwickler", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000069}")
        AddKontrolle(1221, "Heckenwickler", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000333}")

        ' Roter Knospenwickler has seven rows, 1222 to 1228. The last two use the strings ending
        ' 332 and 068, so a single name can span both string ranges seen in this routine.
        AddKontrolle(1222, "Roter Knospenwickler", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        AddKontrolle(1223, "Roter Knospenwickler", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000402}")
        AddKontrolle(1224, "Roter Knospenwickler", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000411}")
        AddKontrolle(1225, "Roter Knospenwickler", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000412}")
        AddKontrolle(1226, "Roter Knospenwickler", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000413}")
        AddKontrolle(1227, "Roter Knospenwickler", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000332}")
        AddKontrolle(1228, "Roter Knospenwickler", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000068}")

        ' 1229 is the only row for this name and uses the string ending 417.
        AddKontrolle(1229, "Pfirsichwickler", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000417}")

        ' Rindenwickler uses strings ending 401, 402, 411, 412 and 413, in that order, across IDs
        ' 1230 to 1234.
        AddKontrolle(1230, "Rindenwickler", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        AddKontrolle(1231, "Rindenwickler", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000402}")
        AddKontrolle(1232, "Rindenwickler", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000411}")
        AddKontrolle(1233, "Rindenwickler", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000412}")
        AddKontrolle(1234, "Rindenwickler", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000413}")

        ' Frostspanner has four rows. The last, 1238, moves to the string ending 069 after three
        ' rows ending 401, 402 and 413.
        AddKontrolle(1235, "Frostspanner", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        AddKontrolle(1236, "Frostspanner", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000402}")
        AddKontrolle(1237, "Frostspanner", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000413}")
        AddKontrolle(1238, "Frostspanner", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000069}")

        ' Both Pfennigminiermotte rows use the strings ending 401 and 402, the most common pair
        ' among the same-named rows in this block.
        AddKontrolle(1239, "Pfennigminiermotte", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        AddKontrolle(1240, "Pfennigminiermotte", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000402}")

        ' Schlangenminiermotte has four rows on strings ending 401, 402, 411 and 412. IDs 1239 to
        ' 1244 follow each other without a break across the two minier groups.
        AddKontrolle(1241, "Schlangenminiermotte", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        AddKontrolle(1242, "Schlangenminiermotte", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000402}")
        AddKontrolle(1243, "Schlangenminiermotte", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000411}")
        AddKontrolle(1244, "Schlangenminiermotte", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000412}")

        AddKontrolle(1245, "Apfelbaumgespinstmotte", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")

        ' Eulenraupen has six rows. The last one, 1251, uses the string ending 068 after five rows
        ' in the 4xx range.
        AddKontrolle(1246, "Eulenraupen", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        AddKontrolle(1247, "Eulenraupen", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000402}")
        AddKontrolle(1248, "Eulenraupen", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000411}")
        AddKontrolle(1249, "Eulenraupen", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000412}")
        AddKontrolle(1250, "Eulenraupen", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000413}")
        AddKontrolle(1251, "Eulenraupen", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000068}")

        ' Weidenbohrer repeats the three-string pattern of Holzbohrer under IDs 1252 to 1254.
        AddKontrolle(1252, "Weidenbohrer", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        AddKontrolle(1253, "Weidenbohrer", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000402}")
        AddKontrolle(1254, "Weidenbohrer", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000413}")

        ' Apfelglasflügler covers strings ending 401, 402, 411, 412 and 413 under IDs 1255 to
        ' 1259, the same five values as Rindenwickler.
        AddKontrolle(1255, "Apfelglasflügler", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        AddKontrolle(1256, "Apfelglasflügler", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000402}")
        AddKontrolle(1257, "Apfelglasflügler", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000411}")
        AddKontrolle(1258, "Apfelglasflügler", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000412}")
        AddKontrolle(1259, "Apfelglasflügler", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000413}")

        ' Johannisbeerglasflügler is the only name here whose two rows use exactly the strings
        ' ending 069 and 333.
        AddKontrolle(1260, "Johannisbeerglasflügler", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000069}")
        AddKontrolle(1261, "Johannisbeerglasflügler", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000333}")

        'Apfelgraslaus
        AddKontrolle(1262, "Apfelgraslaus", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        ' Many names from here on have only one or two rows. Each row still carries its own ID
        ' even when only the final string differs from its neighbour.
        AddKontrolle(1263, "Apfelgraslaus", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000402}")

        'Grüne Apfelblattlaus
        AddKontrolle(1264, "Grüne Apfelblattlaus", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")

        'Apfelfaltenlaus
        AddKontrolle(1265, "Apfelfaltenlaus", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")

        'Mehlige Apfellaus
        AddKontrolle(1266, "Mehlige Apfellaus", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")

        'Mehlige Birnenblattlaus
        AddKontrolle(1267, "Mehlige Birnenblattlaus", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000402}")

        'Schwarze Kirschenlaus
        AddKontrolle(1268, "Schwarze Kirschenlaus", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000411}")
        ' The pair of strings ending 411 and 412 also recurs for Kirschfruchtfliege at 1307 and
        ' 1308 and for Kirschblattwespe at 1323 and 1324.
        AddKontrolle(1269, "Schwarze Kirschenlaus", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000412}")

        'Grüne Pfirsichblattlaus
        AddKontrolle(1270, "Grüne Pfirsichblattlaus", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000413}")
        ' Grüne Pfirsichblattlaus spans strings ending 413, 414, 417 and 418. The string ending
        ' 414 appears only here and in the Obstbaumsplintkäfer group.
        AddKontrolle(1271, "Grüne Pfirsichblattlaus", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000414}")
        AddKontrolle(1272, "Grüne Pfirsichblattlaus", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000417}")
        AddKontrolle(1273, "Grüne Pfirsichblattlaus", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000418}")

        'Kleine Pflaumenlaus
        AddKontrolle(1274, "Kleine Pflaumenlaus", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000413}")

        'Große Pflaumenlaus
        AddKontrolle(1275, "Große Pflaumenlaus", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000413}")

        'Mehlige Pflaumenlaus
        AddKontrolle(1276, "Mehlige Pflaumenlaus", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000413}")

        'Zitronenlaus
        AddKontrolle(1277, "Zitronenlaus", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")

        'Blutlaus
        AddKontrolle(1278, "Blutlaus", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")

        'Birnenblattlaus
        AddKontrolle(1279, "Birnenblattlaus", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000402}")

        'Apfelblattsauger
        AddKontrolle(1280, "Apfelblattsauger", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")

        'Rotbraune Fruchtwanze
        AddKontrolle(1281, "Rotbraune Fruchtwanze", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        ' 1282 completes a two-row group on the strings ending 401 and 402. The next group starts
        ' at 1283.
        AddKontrolle(1282, "Rotbraune Fruchtwanze", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000402}")

        'Wanzen
        AddKontrolle(1283, "Wanzen", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000068}")
        ' The Wanzen rows list the 068 and 069 strings before 401 and 413. This name is separate
        ' from Blumenwanzen at 1196 and Weichwanze at 1197, which use codes 30 and 3.
        AddKontrolle(1284, "Wanzen", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000069}")
        AddKontrolle(1285, "Wanzen", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        AddKontrolle(1286, "Wanzen", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000413}")

        'Kleinzikaden
        AddKontrolle(1287, "Kleinzikaden", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        ' Kleinzikaden, San Jose-Schildlaus and Kommaschildlaus each have exactly two rows, on the
        ' strings ending 401 and 413.
        AddKontrolle(1288, "Kleinzikaden", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000413}")

        'San Jose-Schildlaus 
        AddKontrolle(1289, "San Jose-Schildlaus", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        AddKontrolle(1290, "San Jose-Schildlaus", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000413}")

        'Kommaschildlaus 
        AddKontrolle(1291, "Kommaschildlaus", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        AddKontrolle(1292, "Kommaschildlaus", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000413}")

        'Obstbaumspinnmilbe (Rote Spinne)
        AddKontrolle(1293, "Obstbaumspinnmilbe (Rote Spinne)", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        ' 1294 and 1295 pass the shorter name Obstbaumspinnmilbe, while 1293 keeps the bracketed
        ' suffix. The three rows of this group therefore do not share one name string. 1294 also
        ' introduces the string ending 073.
        AddKontrolle(1294, "Obstbaumspinnmilbe", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000073}")
        AddKontrolle(1295, "Obstbaumspinnmilbe", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000413}")

        'Gemeine Spinnmilbe
        AddKontrolle(1296, "Gemeine Spinnmilbe", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        ' Gemeine Spinnmilbe has five rows, 1296 to 1300, on strings ending 401, 067, 068, 333 and
        ' 413.
        AddKontrolle(1297, "Gemeine Spinnmilbe", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000067}")
        AddKontrolle(1298, "Gemeine Spinnmilbe", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000068}")
        AddKontrolle(1299, "Gemeine Spinnmilbe", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000333}")
        AddKontrolle(1300, "Gemeine Spinnmilbe", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000413}")

        'Rostmilbe
        AddKontrolle(1301, "Rostmilbe", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")

        'Birnenpockenmilbe
        AddKontrolle(1302, "Birnenpockenmilbe", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000402}")

        'Apfelsägewespe
        AddKontrolle(1303, "Apfelsägewespe", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")

        'Birnensägewespe
        AddKontrolle(1304, "Birnensägewespe", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000402}")

        'Pflaumensägewespe
        AddKontrolle(1305, "Pflaumensägewespe", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000413}")

        'Birnengallmücke
        AddKontrolle(1306, "Birnengallmücke", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000402}")

        'Kirschfruchtfliege
        AddKontrolle(1307, "Kirschfruchtfliege", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000411}")
        ' 1308 closes the Kirschfruchtfliege pair. The next group, Kirschessigfliege, is the
        ' largest in the routine.
        AddKontrolle(1308, "Kirschfruchtfliege", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000412}")

        'Kirschessigfliege
        AddKontrolle(1309, "Kirschessigfliege", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000413}")
        ' Kirschessigfliege has nine rows, 1309 to 1317, each with a distinct final string. A
        ' single name can therefore map to as many as nine IDs here.
        AddKontrolle(1310, "Kirschessigfliege", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000073}")
        AddKontrolle(1311, "Kirschessigfliege", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000067}")
        AddKontrolle(1312, "Kirschessigfliege", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000068}")
        AddKontrolle(1313, "Kirschessigfliege", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000069}")
        AddKontrolle(1314, "Kirschessigfliege", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000332}")
        AddKontrolle(1315, "Kirschessigfliege", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000333}")
        AddKontrolle(1316, "Kirschessigfliege", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000334}")
        AddKontrolle(1317, "Kirschessigfliege", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000337}")

        ' 1318 uses the string ending 337. Only 1317 and this row pass that string.
        AddKontrolle(1318, "KSchwarze Holunderlaus", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000337}")

        ' The Blattgallmücke rows 1319 and 1320 and the single row 1321 all stay on strings ending
        ' 401 or 402.
        AddKontrolle(1319, "Blattgallmücke", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        AddKontrolle(1320, "Blattgallmücke", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000402}")

        AddKontrolle(1321, "Birnengespinnstmotte", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000402}")

        'Ampferblattwespe
        AddKontrolle(1322, "Ampferblattwespe", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")

        'Kirschblattwespe
        AddKontrolle(1323, "Kirschblattwespe", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000411}")
        ' 1324 completes the Kirschblattwespe pair. The single-row names that follow mostly use
        ' the strings ending 067 or 068.
        AddKontrolle(1324, "Kirschblattwespe", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000412}")

        'Dickmaulrüßler
        AddKontrolle(1325, "Dickmaulrüßler", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000067}")

        'Erdbeerblütenstecher
        AddKontrolle(1326, "Erdbeerblütenstecher", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000067}")

        'Himbeerkäfer
        AddKontrolle(1327, "Himbeerkäfer", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000068}")

        'Himbeerprachtkäfer
        AddKontrolle(1328, "Himbeerprachtkäfer", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000068}")

        'Schattenwickler
        AddKontrolle(1329, "Schattenwickler", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000067}")

        'Erdbeerwickler
        AddKontrolle(1330, "Erdbeerwickler", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000067}")

        'Stachelbeerblattwespe
        AddKontrolle(1331, "Stachelbeerblattwespe", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000069}")
        ' 1332 pairs the string ending 333 with 1331's 069, the same two values used by
        ' Johannisbeerglasflügler.
        AddKontrolle(1332, "Stachelbeerblattwespe", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000333}")

        'Himbeergallmücke
        AddKontrolle(1333, "Himbeergallmücke", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000068}")

        'Himbeerrutenfliege
        AddKontrolle(1334, "Himbeerrutenfliege", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000068}")

        'Johannisbeerknospengallmilbe
        AddKontrolle(1335, "Johannisbeerknospengallmilbe", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000069}")

        'Erdbeermilbe
        AddKontrolle(1336, "Erdbeermilbe", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000067}")

        'Himbeerblattmilbe
        AddKontrolle(1337, "Himbeerblattmilbe", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000068}")

        'Brombeermilbe
        AddKontrolle(1338, "Brombeermilbe", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000332}")

        'Kleiner Fruchtwickler
        AddKontrolle(1339, "Kleiner Fruchtwickler", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")

        'Bodenseewickler
        AddKontrolle(1340, "Bodenseewickler", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")

        'Blausieb
        AddKontrolle(1341, "Blausieb", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        ' 1341 and 1342 are the last rows with a filled string before the four rows 1343 to 1346,
        ' which all pass an empty one. The 101 to 110 rows that close the routine return to the
        ' string ending 401 with codes 29 and 8.
        AddKontrolle(1342, "Blausieb", 32, 1, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000402}")

        'Vögel
        AddKontrolle(1343, "Vögel", 32, 1, 0, "")

        'Ohrwurmfrass
        AddKontrolle(1344, "Ohrwurmfrass", 32, 1, 0, "")

        'Maikäfer
        AddKontrolle(1345, "Maikäfer", 32, 1, 0, "")

        'Drahtwurmfrass
        AddKontrolle(1346, "Drahtwurmfrass", 32, 1, 0, "")

        'Stärkeabbau Stufe 1
        AddKontrolle(101, "Stärkeabau Stufe 1", 29, 8, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        'Stärkeabbau Stufe 2
        AddKontrolle(102, "Stärkeabau Stufe 2", 29, 8, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        'Stärkeabbau Stufe 3
        AddKontrolle(103, "Stärkeabau Stufe 3", 29, 8, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        'Stärkeabbau Stufe 4
        AddKontrolle(104, "Stärkeabau Stufe 4", 29, 8, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        'Stärkeabbau Stufe 5
        AddKontrolle(105, "Stärkeabau Stufe 5", 29, 8, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        'Stärkeabbau Stufe 6
        AddKontrolle(106, "Stärkeabau Stufe 6", 29, 8, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        'Stärkeabbau Stufe 7
        AddKontrolle(107, "Stärkeabau Stufe 7", 29, 8, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        'Stärkeabbau Stufe 8
        AddKontrolle(108, "Stärkeabau Stufe 8", 29, 8, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        'Stärkeabbau Stufe 9
        AddKontrolle(109, "Stärkeabau Stufe 9", 29, 8, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")
        'Stärkeabbau Stufe 10
        AddKontrolle(110, "Stärkeabau Stufe 10", 29, 8, 0, "{AAAAAAAA-AAAA-AAAA-0008-000000000401}")


    End Sub

#End Region

End Class
End Namespace
