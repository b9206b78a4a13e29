' Registers a fixed catalogue of fertiliser product rows by handing each one, as literal
' arguments, to AddMineraldung from inside the single method Mineraldünger. Control runs straight
' down the method: one call per product, with no branching, no loops and no shared state beyond
' whatever AddMineraldung itself touches. Each call carries sixteen positional arguments in the
' same order: a braced, GUID-formatted identifier, a display name, a short code that is often
' empty, two leading numbers, a pair of small integers, six numeric values and three Boolean
' flags. Identifiers fall into numbered blocks, and the calls run in block order.
Imports MySql.Data.MySqlClient

Namespace GrundDaten
Partial Public Class LeerDBFuellen

    ''' <summary>
    ''' Takes no parameters and returns nothing; its whole effect is the sequence of AddMineraldung
    ''' calls below, so adding, changing or removing a product means editing one call line. All
    ''' arguments are positional literals, so a number placed one slot off may go unnoticed and land
    ''' in the wrong column; keep every call at sixteen arguments in the same order. Because the
    ''' method is Private, it can only be invoked from inside LeerDBFuellen.
    ''' </summary>
    Private Sub Mineraldünger()
        ' The (l) and (kg) variants of this product differ in more than the name. This row shows
        ' the alternative argument pattern that every call here keeps: when the fifth argument
        ' differs from 1 (here 1.28), the next two are 1 and 1 and the first Boolean is True. Rows
        ' with 1 in that slot carry 2, 2 and False instead. No call mixes the two combinations, so
        ' keep them together when adding rows.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000001}", "AH-Lösung (l)", "", 0, 1.28, 1, 1, 28, 0, 0, 0, 0, 0, True, False, False)
        ' First row with a non-empty short code; most rows pass an empty string in this third
        ' slot. Compared with the (l) row above, this kg row differs in the fifth argument (1
        ' against 1.28), the integer pair (2, 2 against 1, 1), the first Boolean and the first of
        ' the six values (36 against 28).
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000002}", "AH-Lösung (kg)", "min01", 0, 1, 2, 2, 36, 0, 0, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000003}", "ALZON 47", "", 0, 1, 2, 2, 47, 0, 0, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000004}", "ALZON flüssig. 28", "", 0, 1, 2, 2, 28, 0, 0, 0, 0, 0, False, False, False)
        ' Many names end in a figure that reappears as the first of the six values; for example,
        ' ALZON flüssig S. 24 passes 24 there. The extra S in this name coincides with the fifth
        ' and sixth values being 3 and 3, while the plain ALZON flüssig row above has 0 in both.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000005}", "ALZON flüssig S. 24", "", 0, 1, 2, 2, 24, 0, 0, 0, 3, 3, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000006}", "Ammonsulfatsalpeter (ASS). 26", "min08", 0, 1, 2, 2, 26, 0, 0, 0, 13, 13, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000007}", "Ammonsulfatsalpeter-Bor (0.3% B). 26", "min09", 0, 1, 2, 2, 26, 0, 0, 0, 12, 12, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000008}", "ENTEC 26", "min12", 0, 1, 2, 2, 26, 0, 0, 0, 13, 13, False, False, False)
        ' Two-figure names fill the first two of the six values in name order: ENTEC 25+15 passes
        ' 25 and 15. The last two values here are 2 and 0, so those slots are independent of each
        ' other and not always equal, as they are in the rows just above.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000009}", "ENTEC 25+15", "min11", 0, 1, 2, 2, 25, 15, 0, 0, 2, 0, False, False, False)
        ' Harnstoff is the first row whose second Boolean is True. That flag is set on a minority
        ' of rows and does not follow the first Boolean, since rows with False/True and with
        ' True/False in those two slots both occur.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000010}", "Harnstoff", "min04", 0, 1, 2, 2, 46, 0, 0, 0, 0, 0, False, True, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000011}", "Kalkammonsalpeter. 26", "", 0, 1, 2, 2, 26, 0, 0, 0, 0, 0, False, False, False)
        ' The fourth argument is 0 in nearly every call. This row (0.14), NP 18 + 46 (0.19) and
        ' Korn-Kali. 40 (0.12) are the only calls with a non-zero value there, so code reading
        ' that column must not assume it is zero.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000012}", "Kalkammonsalpeter", "min03", 0.14, 1, 2, 2, 27, 0, 0, 2, 0, 0, False, False, False)
        ' Name figures are labels, not the stored values: Kalkstickstoff gemahlen. 21 stores 20.5,
        ' and PERLKA. 20 on the next line stores 19.8. Anything that needs the number must read
        ' the argument rather than parse the name.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000013}", "Kalkstickstoff gemahlen. 21", "", 0, 1, 2, 2, 20.5, 0, 0, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000014}", "Kalkstickstoff PERLKA. 20", "min10", 0, 1, 2, 2, 19.8, 0, 0, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000015}", "Kemira SAN 24", "", 0, 1, 2, 2, 24, 0, 0, 0, 7, 7, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000016}", "Kemistar NP-Dünger 15+15", "", 0, 1, 2, 2, 15, 15, 0, 2, 3, 3, False, False, False)
        ' Parenthesised additions in names do not map to a fixed slot. Here (+2S) becomes 2 in the
        ' fifth value with 0 in the sixth, whereas several other rows put the same figure in both.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000017}", "Nitrophos/Kemistar 20+20 (+2S)", "", 0, 1, 2, 2, 20, 20, 0, 0, 2, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000018}", "PIAGRAN. 46", "", 0, 1, 2, 2, 46, 0, 0, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000019}", "PIAMON 33 S", "min14", 0, 1, 2, 2, 33, 0, 0, 0, 12, 12, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000020}", "PIASAN. 28", "", 0, 1, 2, 2, 28, 0, 0, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000021}", "PIASAN S. 24", "", 0, 1, 2, 2, 24, 0, 0, 0, 3, 3, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000022}", "Schwefelsaures Ammoniak", "", 0, 1, 2, 2, 21, 0, 0, 0, 24, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000023}", "Stickstoffmagnesia", "", 0, 1, 2, 2, 20, 0, 0, 11, 4, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000024}", "Kalksalpeter", "", 0, 1, 2, 2, 15.5, 0, 0, 0, 0, 0, False, False, False)
        ' Blutmehl is the first row whose third Boolean is True. Hornmehl below, Knochenmehl
        ' further down and every row with identifiers 251 to 292 and 313 to 315 share that flag,
        ' while most other products leave it False.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000025}", "Blutmehl", "blut", 0, 1, 2, 2, 12, 1.5, 1, 0, 0, 0, False, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000026}", "Hornmehl", "home", 0, 1, 2, 2, 14, 0, 0, 0, 0, 0, False, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000027}", "NP 10 + 34 (NP-Lösung)", "", 0, 1, 2, 2, 10, 34, 0, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000028}", "NP 11 + 52 (Monoammonphosphat)", "min07", 0, 1, 2, 2, 11, 52, 0, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000029}", "NP 18 + 46 (Diammonphosphat)", "min06", 0.19, 1, 2, 2, 18, 46, 0, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000030}", "NP 20+20", "", 0, 1, 2, 2, 20, 20, 0, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000031}", "NP 26 + 14", "", 0, 1, 2, 2, 26, 14, 0, 0, 0, 0, False, False, False)
        ' First three-figure name: ENTEC 20+5+5 passes 20, 5 and 5 as the first three of the six
        ' values. Its fourth value is also 5, and the last two are 0 and 6, so the fifth and sixth
        ' values may differ in either direction.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000032}", "ENTEC 20+5+5", "", 0, 1, 2, 2, 20, 5, 5, 5, 0, 6, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000033}", "ENTEC avant 12+7+16", "", 0, 1, 2, 2, 12, 7, 16, 4, 5, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000034}", "ENTEC perfekt 14+7+17", "", 0, 1, 2, 2, 14, 7, 17, 2, 11, 11, False, False, False)
        ' The doubled space in this name is part of the stored string, because names are passed
        ' verbatim. A lookup that trims or collapses whitespace will not equal the argument as
        ' written. The same applies to Rhe-Ka-Phos  16 - 16 (6) and to the Thomaskali names with
        ' runs of spaces.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000035}", "Kemistar-NPK  15+15+15", "", 0, 1, 2, 2, 15, 15, 15, 3, 3, 3, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000036}", "KEMIRA Blau spezial 12+12+17 (3/8) B. Zn", "", 0, 1, 2, 2, 12, 12, 17, 3, 8, 7, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000037}", "KEMIRA spezial 16+6+18 (2/8) B. Zn", "", 0, 1, 2, 2, 16, 6, 18, 2, 8, 8, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000038}", "Nitrophoska.MG plus 12+5+17", "", 0, 1, 2, 2, 12, 5, 17, 5, 11, 11, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000039}", "Nitrophoska 20+8+8 (+3+4)", "", 0, 1, 2, 2, 20, 8, 8, 3, 4, 4, False, False, False)
        ' This row and Kemistar-NPK  15+15+15 share their first three values but differ in the
        ' fourth (0 here against 3), so rows cannot be matched on the three name figures alone.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000040}", "Nitrophoska 15+15+15 (+2S)", "", 0, 1, 2, 2, 15, 15, 15, 0, 2, 2, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000041}", "Nitrophoska 13+10+20", "", 0, 1, 2, 2, 13, 10, 20, 0, 0, 3, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000042}", "Nitrophoska 13+9+16 (+4+7)", "", 0, 1, 2, 2, 13, 9, 16, 4, 7, 7, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000043}", "Nitrophoska 13+13+21 (2S)", "", 0, 1, 2, 2, 13, 13, 21, 0, 2, 0, False, False, False)
        ' An NPK name with a fourth figure, such as 19+9+15+4 on the next line, carries that
        ' figure into the fourth value; this row has only three figures and passes 0 there.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000044}", "NPK 15+10+20", "", 0, 1, 2, 2, 15, 10, 20, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000045}", "NPK 19+9+15+4", "", 0, 1, 2, 2, 19, 9, 15, 4, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000046}", "NPK 15+5+16+4", "", 0, 1, 2, 2, 15, 5, 16, 4, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000047}", "NPK 6+10+18+2", "", 0, 1, 2, 2, 6, 10, 18, 2, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000048}", "NPK 6+12+18", "", 0, 1, 2, 2, 6, 12, 18, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000049}", "NPK 10+8+18", "", 0, 1, 2, 2, 10, 8, 18, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000050}", "NPK 10+15+20", "", 0, 1, 2, 2, 10, 15, 20, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000051}", "NPK 24+8+8", "", 0, 1, 2, 2, 24, 8, 8, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000052}", "Nitrophoska perfekt 15+5+20", "", 0, 1, 2, 2, 15, 5, 20, 2, 8, 8, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000053}", "Nitrophoska suprem 20+5+10", "", 0, 1, 2, 2, 20, 5, 10, 3, 3, 3, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000054}", "Nitrophoska spezial 12+12+17", "", 0, 1, 2, 2, 12, 12, 17, 2, 6, 6, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000055}", "Nitroka plus 12+0+18", "", 0, 1, 2, 2, 12, 0, 18, 6, 0, 6, False, False, False)
        ' Names that start with PK shift their figures one slot right: the first of the six values
        ' is 0, and patent PK (Öko-Landbau). 12+15 passes 12 and 15 as the second and third
        ' values. The PK, Rhe-Ka-Phos, Carolan, Carolon, Hyperp-Kali, Phosphatkali and Thomaskali
        ' rows that follow keep the same layout.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000056}", "patent PK (Öko-Landbau). 12+15", "", 0, 1, 2, 2, 0, 12, 15, 5, 9, 8, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000057}", "Rhe-Ka-Phos  16 - 16 (6)", "", 0, 1, 2, 2, 0, 16, 16, 0, 14, 6, False, False, False)
        ' The slash pair (4/5) in this name becomes 4 and 5 in the fourth and fifth values. The
        ' sixth value, 20, appears nowhere in the name, so it can only be maintained here.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000058}", "PK 12-19 (4/5)", "", 0, 1, 2, 2, 0, 12, 19, 4, 5, 20, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000059}", "PK 14-14 (4/7)", "", 0, 1, 2, 2, 0, 14, 14, 4, 7, 18, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000060}", "PK 16+12 (0/6)", "", 0, 1, 2, 2, 0, 16, 12, 0, 6, 18, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000061}", "PK 15-20 (0/6)", "", 0, 1, 2, 2, 0, 15, 20, 2, 6, 21, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000062}", "Rhe-Ka-Phos 10-21 (4/6)", "", 0, 1, 2, 2, 0, 10, 21, 4, 6, 15, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000063}", "Rhe-Ka-Phos 10-30 (8/4)", "", 0, 1, 2, 2, 0, 10, 30, 8, 4, 15, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000064}", "Rhe-Ka-Phos 12-16 (3/6)", "", 0, 1, 2, 2, 0, 12, 16, 3, 6, 20, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000065}", "Rhe-Ka-Phos 9+25 (6)", "", 0, 1, 2, 2, 0, 9, 25, 0, 6, 15, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000066}", "Rhe-Ka-Phos 20+30", "", 0, 1, 2, 2, 0, 20, 30, 0, 0, 12, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000067}", "Rhe-Ka-Phos 15-15 (4/6)", "", 0, 1, 2, 2, 0, 15, 15, 4, 6, 18, False, False, False)
        ' Rhe-Ka-Phos 16+20, and 18+24 on the next line, fill only the second and third values and
        ' leave the other four at 0, the plainest form of a PK-style row.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000068}", "Rhe-Ka-Phos 16+20", "", 0, 1, 2, 2, 0, 16, 20, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000069}", "Rhe-Ka-Phos 18+24", "", 0, 1, 2, 2, 0, 18, 24, 0, 0, 0, False, False, False)
        ' A third figure after the two-figure pair (+4 here) goes into the fourth value, giving 0,
        ' 9, 21, 4, 0, 0.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000070}", "Rhe-Ka-Phos 9+21+4", "", 0, 1, 2, 2, 0, 9, 21, 4, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000071}", "Rhe-Ka-Phos 14+8+8", "", 0, 1, 2, 2, 0, 14, 8, 8, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000072}", "Carolan PK 13+13+5", "", 0, 1, 2, 2, 0, 13, 13, 5, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000073}", "Carolan PK 14+24", "", 0, 1, 2, 2, 0, 14, 24, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000074}", "Carolon PK 18+18", "", 0, 1, 2, 2, 0, 18, 18, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000075}", "Carolon PK 21+11", "", 0, 1, 2, 2, 0, 21, 11, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000076}", "Hyperp-Kali 15+25", "", 0, 1, 2, 2, 0, 15, 25, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000077}", "Hyperp-Kali 19+19", "", 0, 1, 2, 2, 0, 19, 19, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000078}", "Hyperp-Kali 22+12", "", 0, 1, 2, 2, 0, 22, 12, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000079}", "Hyperp-Kali 12+24+4", "", 0, 1, 2, 2, 0, 12, 24, 4, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000080}", "Hyperp-Kali 14+18+5", "", 0, 1, 2, 2, 0, 14, 18, 5, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000081}", "Hyperp-Kali 14+14+6", "", 0, 1, 2, 2, 0, 14, 14, 6, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000082}", "Hyperp-Kali 18+10+5", "", 0, 1, 2, 2, 0, 18, 10, 5, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000083}", "Phosphatkali 9+25", "", 0, 1, 2, 2, 0, 9, 25, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000084}", "Phosphatkali 12+24", "", 0, 1, 2, 2, 0, 12, 24, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000085}", "Phosphatkali 15+20", "", 0, 1, 2, 2, 0, 15, 20, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000086}", "Phosphatkali 16+16", "", 0, 1, 2, 2, 0, 16, 16, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000087}", "Phosphatkali 18+10", "", 0, 1, 2, 2, 0, 18, 10, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000088}", "Phosphatkali 20+30", "", 0, 1, 2, 2, 0, 20, 30, 0, 0, 0, False, False, False)
        ' Thomaskali rows put their trailing S figure (3S here) into the fifth value, while the
        ' sixth value (20) has no counterpart in the name. The 8+15+5 and 10+15+2 rows further
        ' down have no S figure and pass 0 in both slots.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000089}", "Thomaskali   7+21+3+3S", "", 0, 1, 2, 2, 0, 7, 21, 3, 3, 20, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000090}", "Thomaskali 10+20+3+3S", "", 0, 1, 2, 2, 0, 10, 20, 3, 3, 20, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000091}", "Thomaskali   8+15+6+4S", "", 0, 1, 2, 2, 0, 8, 15, 6, 4, 20, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000092}", "Thomaskali 10+15+4+3S", "", 0, 1, 2, 2, 0, 10, 15, 4, 3, 22, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000093}", "Thomaskali 12+18+3+3S", "", 0, 1, 2, 2, 0, 12, 18, 3, 3, 20, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000094}", "Thomaskali 11+11+5+4S", "", 0, 1, 2, 2, 0, 11, 11, 5, 4, 23, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000095}", "Thomaskali 14+8+4+3S", "", 0, 1, 2, 2, 0, 14, 8, 4, 3, 20, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000096}", "Thomaskali 8+15+5", "", 0, 1, 2, 2, 0, 8, 15, 5, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000097}", "Thomaskali 10+15+2", "", 0, 1, 2, 2, 0, 10, 15, 2, 0, 0, False, False, False)
        ' A single-figure name such as Thomasmehl 12 fills only the second value; the three
        ' Thomasmehl rows differ only there, with 12, 15 and 18.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000098}", "Thomasmehl 12", "", 0, 1, 2, 2, 0, 12, 0, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000099}", "Thomasmehl 15", "", 0, 1, 2, 2, 0, 15, 0, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000100}", "Thomasmehl 18", "", 0, 1, 2, 2, 0, 18, 0, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000101}", "Superphosphat 18", "", 0, 1, 2, 2, 0, 18, 0, 0, 12, 27, False, False, False)
        ' In Novaphos 17+7, as in Hyperphos 21+7, Carolonphos 20+7 and Carolonphos 15+7, only the
        ' first name figure reaches the values; the +7 has no non-zero counterpart among the six.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000102}", "Novaphos 17+7", "", 0, 1, 2, 2, 0, 17, 0, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000103}", "Novaphos 23/Agriphos 23", "", 0, 1, 2, 2, 0, 23, 0, 0, 9, 11, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000104}", "Triple-Superphosphat 46 (Triplephos 46)", "", 0, 1, 2, 2, 0, 46, 0, 0, 0, 17, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000105}", "Hyperphos 30", "", 0, 1, 2, 2, 0, 30, 0, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000106}", "Hyperphos 26", "", 0, 1, 2, 2, 0, 26, 0, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000107}", "Hyperphos 21+7", "", 0, 1, 2, 2, 0, 21, 0, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000108}", "Carolonphos 20+7", "", 0, 1, 2, 2, 0, 20, 0, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000109}", "Carolonphos 26", "", 0, 1, 2, 2, 0, 26, 0, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000110}", "Carolonphos 15+7", "", 0, 1, 2, 2, 0, 15, 0, 0, 0, 0, False, False, False)
        ' Dolomag DCP 4 stores 4 as the second value, and its 25 and 55 in the fourth and fifth
        ' slots appear nowhere in the name. The Dolomag and Dolophos rows below follow the same
        ' shape with larger fifth values.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000111}", "Dolomag DCP 4", "", 0, 1, 2, 2, 0, 4, 0, 25, 55, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000112}", "Dolomag RP 4", "", 0, 1, 2, 2, 0, 4, 0, 25, 60, 0, False, False, False)
        ' ChrW(&HA0) inserts a non-breaking space before the closing parenthesis, so the stored
        ' name contains U+00A0 rather than an ordinary space. A comparison against a name typed
        ' with a normal space will not match. Concatenating with & still yields a single String
        ' argument.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000113}", "EPSO Top (Bittersalz" & ChrW(&HA0) & ")", "", 0, 1, 2, 2, 0, 6, 0, 16, 13, 28, False, True, False)
        ' The asterisk ending several names (Dolomag RP 6*, Dolomix*, Ökophos-Plus*) is part of
        ' the stored text. These rows also carry decimal figures such as 30.8 in the sixth slot.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000114}", "Dolomag RP 6*", "", 0, 1, 2, 2, 0, 6, 0, 12, 55, 30.8, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000115}", "Dolomag DCP 10*", "", 0, 1, 2, 2, 0, 10, 0, 9.6, 45, 25.2, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000116}", "Dolomag RP 10*", "", 0, 1, 2, 2, 0, 10, 0, 9.6, 55, 30.8, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000117}", "Dolophos 15*", "", 0, 1, 2, 2, 0, 15, 0, 7.2, 65, 36.4, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000118}", "Dolophos 26*", "", 0, 1, 2, 2, 0, 26, 0, 2.9, 0, 33, False, False, False)
        ' Knochenmehl sets the third Boolean, while Knochenmehl. entleimt on the next line does
        ' not. The two also differ in their first two values (3, 12 against 0, 28), so similarly
        ' named rows cannot be assumed to share flags.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000119}", "Knochenmehl", "", 0, 1, 2, 2, 3, 12, 0, 0, 0, 0, False, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000120}", "Knochenmehl. entleimt", "", 0, 1, 2, 2, 0, 28, 0, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000121}", "Dolomix*", "", 0, 1, 2, 2, 0, 6.5, 6.5, 17.5, 2, 40, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000122}", "Kali 60er gran", "", 0, 1, 2, 2, 0, 0, 60, 0, 0, 0, False, False, False)
        ' Besides its non-zero fourth argument (0.12), Korn-Kali. 40 shows that names built on
        ' Kali put their figure in the third value, here 40, as Kali 60er gran does with 60.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000123}", "Korn-Kali. 40", "min05", 0.12, 1, 2, 2, 0, 0, 40, 6, 4, 4, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000124}", "Kalimagnesia /Patentkali. 30", "min15", 0, 1, 2, 2, 0, 0, 30, 10, 17, 17, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000125}", "Magnesia-Kainit", "", 0, 1, 2, 2, 0, 0, 11, 5, 4, 4, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000126}", "Kaliumsulfat gran", "", 0, 1, 2, 2, 0, 0, 50, 0, 18, 18, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000127}", "Hortisul. Kaliumsulfat mit S 52", "", 0, 1, 2, 2, 0, 0, 52, 0, 18, 18, False, False, False)
        ' The ESTA Kieserit rows and the Bittersalz rows fill none of the first three values;
        ' their figures sit in the fourth to sixth slots, for example 27, 22, 22 here.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000128}", "ESTA Kieserit fein", "", 0, 1, 2, 2, 0, 0, 0, 27, 22, 22, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000129}", "ESTA Kieserit gran", "", 0, 1, 2, 2, 0, 0, 0, 25, 20, 20, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000130}", "ESTA Bittersalz", "", 0, 1, 2, 2, 0, 0, 0, 16, 0, 13, False, True, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000131}", "EPSO Microtop", "", 0, 1, 2, 2, 0, 0, 0, 15, 12, 12, False, True, False)
        ' Basfoliar 36 extra. 27 passes the same values and flags as Basfoliar 36 extra at
        ' identifier suffix 201; the two differ only in identifier and name text, so they remain
        ' separate rows.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000132}", "Basfoliar 36 extra. 27", "", 0, 1, 2, 2, 27, 0, 0, 3, 0, 0, False, True, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000133}", "Basfoliar Combi Stipp. 9", "", 0, 1, 2, 2, 9, 0, 0, 0, 0, 0, False, True, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000134}", "Easygro 8+8+6", "", 0, 1, 2, 2, 8, 8, 0, 6, 0, 0, False, True, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000135}", "Fertigro C N. 9", "", 0, 1, 2, 2, 8.7, 0, 0, 0, 0, 17.5, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000136}", "Fertigro M N. 7", "", 0, 1, 2, 2, 7, 0, 0, 10, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000137}", "FOLIA S 20 flüssig", "", 0, 1, 2, 2, 5, 0, 15, 0, 20, 20, False, True, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000138}", "FOLIA-Beste Ernte PZN flüssig", "", 0, 1, 2, 2, 3, 15, 0, 0, 0, 0, False, True, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000139}", "FOLIA NPK 15-30-15(+2)", "", 0, 1, 2, 2, 15, 30, 15, 0, 2, 2, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000140}", "Nutribor. 6", "", 0, 1, 2, 2, 6, 0, 0, 5, 12, 12, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000141}", "Nutrimix. 8", "", 0, 1, 2, 2, 8, 0, 0, 0, 10, 10, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000142}", "Algenkalk", "", 0, 1, 2, 2, 0, 0, 0, 6, 70, 0, False, False, False)
        ' Last row of the first identifier block (suffix 143). The next call jumps to suffix 200,
        ' so suffixes 144 to 199 are not issued in this method, and a new row needs a suffix no
        ' other call uses.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000143}", "NPK 14+10+20", "", 0, 1, 2, 2, 14, 10, 20, 2, 0, 0, False, False, False)

        ' Start of the second block, suffixes 200 to 250. Within it, rows are told apart by
        ' identifier rather than name, since the block repeats earlier products under shortened
        ' names and uses one name three times.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000200}", "Basammon stabil", "", 0, 1, 2, 2, 25, 0, 0, 0, 13, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000201}", "Basfoliar 36 extra", "", 0, 1, 2, 2, 27, 0, 0, 3, 0, 0, False, True, False)
        ' Basifer passes 0 for all six values, as do several rows in this block, such as DüKa-Bor
        ' 150 flüssig, both Fetrilon rows and the FOLIA-Beste Ernte CuMn and MnZn rows. Any
        ' consumer that divides by or normalises these values has to handle an all-zero row.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000202}", "Basifer", "", 0, 1, 2, 2, 0, 0, 0, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000203}", "Bor Superphosphat", "", 0, 1, 2, 2, 0, 17, 0, 0, 0, 30, False, False, False)
        ' DüKa-Blattdünger-Kombi appears on three consecutive lines with identical names but
        ' different first three values (15, 30, 15; 12, 15, 30; 6, 12, 6). Only the identifier
        ' suffixes 204 to 206 tell them apart, so a lookup keyed on the name would not return a
        ' single row.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000204}", "DüKa-Blattdünger-Kombi", "", 0, 1, 2, 2, 15, 30, 15, 0, 0, 0, False, True, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000205}", "DüKa-Blattdünger-Kombi", "", 0, 1, 2, 2, 12, 15, 30, 0, 0, 0, False, True, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000206}", "DüKa-Blattdünger-Kombi", "", 0, 1, 2, 2, 6, 12, 6, 0, 0, 0, False, True, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000207}", "DüKa-Bor 150 flüssig", "", 0, 1, 2, 2, 0, 0, 0, 0, 0, 0, False, True, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000208}", "DüKa-Bordünger", "", 0, 1, 2, 2, 0, 0, 0, 0, 0, 0, False, True, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000209}", "DüKa-DOLOSUL 7/8", "", 0, 1, 2, 2, 0, 0, 0, 7, 8, 30, False, True, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000210}", "DüKa-DOLOSUL 80 WG", "", 0, 1, 2, 2, 0, 0, 0, 0, 80, 0, False, True, False)
        ' Same values and flags as the previous row under a longer name; the two are distinct only
        ' through identifier suffixes 210 and 211.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000211}", "Düka-DOLOSUL 80 WG  (für Bioanbau)", "", 0, 1, 2, 2, 0, 0, 0, 0, 80, 0, False, True, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000212}", "DüKa-Mangannitrat", "", 0, 1, 2, 2, 7.7, 0, 0, 0, 0, 0, False, True, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000213}", "DüKa-Spurennährstoff-Cocktail flüssig", "", 0, 1, 2, 2, 0, 0, 0, 0, 0, 0, False, True, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000214}", "Ensol (Ammonnitrat-Harnstoff-Lösung)", "", 0, 1, 2, 2, 28, 0, 0, 0, 0, 0, False, True, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000215}", "ENTEC 18+8+13", "", 0, 1, 2, 2, 18, 8, 13, 2, 5, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000216}", "ENTEC 24+8+7", "", 0, 1, 2, 2, 24, 8, 7, 0, 2, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000217}", "ENTEC N.mag", "", 0, 1, 2, 2, 22, 0, 0, 6, 12, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000218}", "ENTEC Nitroka", "", 0, 1, 2, 2, 12, 0, 18, 6, 10, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000219}", "ENTEC spezial", "", 0, 1, 2, 2, 12, 12, 17, 2, 6, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000220}", "EPSO Combitop", "", 0, 1, 2, 2, 0, 0, 0, 13, 13, 0, False, True, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000221}", "Fetrilon 13 %", "", 0, 1, 2, 2, 0, 0, 0, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000222}", "Fetrilon Combi", "", 0, 1, 2, 2, 0, 0, 0, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000223}", "Flory 2 (Blau - K 25)", "", 0, 1, 2, 2, 15, 5, 25, 2, 0, 0, False, False, False)
        ' Decimal figures such as 3.4 and 7.9 show that every numeric slot must accept fractional
        ' values, not whole numbers only.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000224}", "Flory 2 (Mega)", "", 0, 1, 2, 2, 16, 6, 26, 3.4, 7.9, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000225}", "Flory 4 (Weiß)", "", 0, 1, 2, 2, 8, 16, 24, 4, 28.3, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000226}", "Flory 8", "", 0, 1, 2, 2, 20, 0, 16, 1.5, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000227}", "FOLIA-Beste Ernte CuMn flüssig", "", 0, 1, 2, 2, 0, 0, 0, 0, 0, 0, False, True, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000228}", "FOLIA-Beste Ernte MnZn flüssig", "", 0, 1, 2, 2, 0, 0, 0, 0, 0, 0, False, True, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000229}", "FOLIA-Mangan-vit 250 flüssig", "", 0, 1, 2, 2, 0, 0, 0, 0, 0, 0, False, True, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000230}", "FOLIA-Zink-vit 300 flüssig", "", 0, 1, 2, 2, 0, 0, 0, 0, 0, 0, False, True, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000231}", "Hakaphos blau", "", 0, 1, 2, 2, 15, 10, 15, 2, 12, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000232}", "Hakaphos gelb", "", 0, 1, 2, 2, 20, 0, 16, 1, 12, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000233}", "Hakaphos grün", "", 0, 1, 2, 2, 20, 5, 10, 2, 11, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000234}", "Hakaphos plus", "", 0, 1, 2, 2, 14, 6, 24, 3, 9, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000235}", "Hakaphos rot", "", 0, 1, 2, 2, 8, 12, 24, 4, 13, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000236}", "Hederich-Kainit fein (für Bioanbau)", "", 0, 1, 2, 2, 0, 0, 10, 5, 4, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000237}", "Kalkammonsalpeter mit MgO", "", 0, 1, 2, 2, 27, 0, 0, 4, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000238}", "Kamasol grün", "", 0, 1, 2, 2, 10, 4, 7, 0.2, 0, 0, False, True, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000239}", "Kamasol rot", "", 0, 1, 2, 2, 5, 8, 10, 0.2, 0, 0, False, True, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000240}", "Kemira SAN 22", "", 0, 1, 2, 2, 22, 0, 0, 3, 5, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000241}", "Microfert-Mn", "", 0, 1, 2, 2, 0, 0, 0, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000242}", "Nitromag (Stickstoffmagnesia)", "", 0, 1, 2, 2, 22, 0, 0, 7, 3.5, 0, False, False, False)
        ' The short code min02 sits here in the second block, while min01 and min03 sit near the
        ' top, so short codes follow no order tied to the identifiers.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000243}", "Nitrophoska 12+12+17 S/Cl(+2+8)", "min02", 0, 1, 2, 2, 12, 12, 17, 2, 8, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000244}", "Nitrophoska 14+10+20 (+3S)", "", 0, 1, 2, 2, 14, 10, 20, 0, 3, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000245}", "Ökophos-Plus*", "", 0, 1, 2, 2, 0, 5, 0, 7.2, 4, 21.3, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000246}", "PK 11-22 (0/5)", "", 0, 1, 2, 2, 0, 11, 22, 3, 5, 14, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000247}", "Premago", "", 0, 1, 2, 2, 22, 0, 0, 6, 12, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000248}", "Solubor DF (Natriumborat)", "", 0, 1, 2, 2, 0, 0, 0, 0, 0, 0, False, False, False)
        ' Wuxal Calcium Typ 2 is the first row in this block with the alternative pattern: fifth
        ' argument 1.5, integer pair 1 and 1, and both of the first two Booleans True.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000249}", "Wuxal Calcium Typ 2", "", 0, 1.5, 1, 1, 10, 0, 0, 2, 0, 15, True, True, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000250}", "Wuxal Endivio", "", 0, 1, 2, 2, 9, 0, 33, 4, 0, 0, False, True, False)

        ' Start of the third block, suffixes 251 to 292. Every row in it sets the third Boolean to
        ' True, and its short codes are four-letter lower-case strings rather than the
        ' min-numbered codes.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000251}", "Ackerbohnen. Dichtsaat", "", 0, 1, 2, 2, 4.5, 0.7, 1.5, 0, 0, 0, False, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000252}", "Ackerbohnenschrot", "absc", 0, 1, 2, 2, 5, 1, 1.5, 0, 0, 0, False, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000253}", "Agro Biosol", "bios", 0, 1, 2, 2, 7, 1, 1, 0, 1, 0.2, False, False, True)
        ' Aminosol combines the alternative pattern (1.23, 1, 1, first Boolean True) with the
        ' third Boolean, leaving the second Boolean False; the Lebosol rows below do the same.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000254}", "Aminosol", "", 0, 1.23, 1, 1, 9, 0, 0, 0, 0, 0, True, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000255}", "Bio Vegetal", "", 0, 1, 2, 2, 7, 4, 7, 2, 0, 0, False, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000256}", "Biofert", "", 0, 1, 2, 2, 4.6, 2.8, 0, 0.7, 0, 21, False, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000257}", "Bioilsa", "", 0, 1, 2, 2, 11, 1.2, 0.5, 0, 0, 0.3, False, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000258}", "Biorga N1", "", 0, 1, 2, 2, 12, 0, 0, 0, 0, 0, False, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000259}", "Biosol", "", 0, 1, 2, 2, 7, 1, 2, 0.3, 2, 0.4, False, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000260}", "Biosol Garten", "", 0, 1, 2, 2, 5, 1, 1, 1.5, 0, 3, False, False, True)
        ' The short code ersc is used here and again for Körnererbsenschrot at suffix 271, so
        ' short codes are not unique in this list, and a lookup by this code can find two rows.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000261}", "Erbsenschrot", "ersc", 0, 1, 2, 2, 5, 1.2, 1.6, 0, 0, 0, False, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000262}", "Haarmehl-Pellets. Provita", "hape", 0, 1, 2, 2, 14, 1, 0.3, 0, 1.7, 0, False, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000263}", "Horngries gedämpft. 0-2 mm", "", 0, 1, 2, 2, 14, 0, 0, 0, 0, 0, False, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000264}", "Hornspäne. fein", "", 0, 1, 2, 2, 14, 0, 0, 0, 0, 0, False, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000265}", "Hornspäne. gedämpft", "", 0, 1, 2, 2, 13, 0, 0, 0, 0, 0, False, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000266}", "Hornspäne. mittel-grob", "hogr", 0, 1, 2, 2, 14, 0, 0, 0, 0, 0, False, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000267}", "Hornspäne. Provita", "", 0, 1, 2, 2, 14, 0.5, 0.3, 0, 2.2, 0, False, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000268}", "Hornspäne. ungedämpft", "hosp", 0, 1, 2, 2, 14, 0, 0, 0, 0, 0, False, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000269}", "Kartoffelnährlösung", "", 0, 1, 2, 2, 3, 1.3, 8, 0, 0, 0, False, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000270}", "Körnererbsen-Dichtsaat", "", 0, 1, 2, 2, 3.5, 0.5, 1.3, 0, 0, 0, False, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000271}", "Körnererbsenschrot", "ersc", 0, 1, 2, 2, 3.5, 0.5, 1.3, 0, 0, 0, False, False, True)
        ' Every Lebosol row uses the alternative pattern, with fifth arguments 1.5, 1.37, 1.61,
        ' 1.37 and 1.55. The first three values of Lebosol-Kalium Plus (3, 27, 18) recur in
        ' Basfoliar aktiv and Phosfik in the last block.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000272}", "Lebosol-Kalium", "", 0, 1.5, 1, 1, 3, 0, 31, 0, 0, 0, True, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000273}", "Lebosol-Kalium Plus", "", 0, 1.37, 1, 1, 3, 27, 18, 0, 0, 0, True, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000274}", "Lebosol-Magnesium", "", 0, 1.61, 1, 1, 7, 0, 0, 10, 0, 0, True, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000275}", "Lebosol-Magnesium Plus", "", 0, 1.37, 1, 1, 9.8, 26, 0, 7, 0, 0, True, False, True)
        ' Lebosol-Mangannitrat stores 7.7 as its first value, the same as DüKa-Mangannitrat at
        ' suffix 212, but differs from it in the fifth to seventh arguments and in all three
        ' Booleans (True, False, True against False, True, False).
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000276}", "Lebosol-Mangannitrat", "", 0, 1.55, 1, 1, 7.7, 0, 0, 0, 0, 0, True, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000277}", "Leindotter Presskuchen", "", 0, 1, 2, 2, 4.8, 2.3, 1.5, 0, 0, 0, False, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000278}", "Lupinen-Dichtsaat", "", 0, 1, 2, 2, 5, 0.5, 1.3, 0, 0, 0, False, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000279}", "Lupinenschrot", "lusc", 0, 1, 2, 2, 6, 1, 1.5, 0, 0, 0, False, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000280}", "Maltaflor Bio (Malzrückstände)", "mafl", 0, 1, 2, 2, 4, 1, 5, 0, 1, 0, False, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000281}", "Monterra 11-4-0", "", 0, 1, 2, 2, 11, 4, 0, 0, 0, 5, False, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000282}", "Monterra 13-0-0", "", 0, 1, 2, 2, 13, 0, 0.5, 0, 0, 1.2, False, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000283}", "Neem Cake", "", 0, 1, 2, 2, 5, 3, 1, 0.2, 0, 0, False, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000284}", "Phytoperls komplett. Provita", "", 0, 1, 2, 2, 5, 4, 8, 3, 0, 0, False, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000285}", "Phytoperls. Provita", "phyt", 0, 1, 2, 2, 6.5, 5, 1, 0.6, 0, 9.5, False, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000286}", "Raps-Extraktionsschrot", "rasc", 0, 1, 2, 2, 5.5, 1.5, 1.5, 0, 0, 0, False, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000287}", "Rizi-Korn (pellet. Rizinus)", "", 0, 1, 2, 2, 5, 2, 1, 0, 0, 0, False, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000288}", "Rizinusschrot", "risc", 0, 1, 2, 2, 5, 2, 1, 0, 0, 0, False, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000289}", "Traubentester", "trtr", 0, 1, 2, 2, 5, 2, 1.5, 0, 0, 0, False, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000290}", "Vinasse (entzuckerte Melasse)", "vina", 0, 1, 2, 2, 4.5, 0.3, 6, 0, 0, 0, False, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000291}", "Vinasse. Biorga K-Vinasse", "", 0, 1, 2, 2, 2.5, 0, 7, 0, 0, 0, False, False, True)
        ' Last row of the third block at suffix 292; the next block begins at 300.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000292}", "Vinasse. Biorga N-Vinasse", "", 0, 1, 2, 2, 7, 0, 1.5, 0, 0, 0, False, False, True)

        ' Fourth block, suffixes 300 to 309. Unlike the block before it, none of its rows sets the
        ' third Boolean, and five of its ten rows use the alternative pattern, this one with 1.37.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000300}", "Basfoliar aktiv", "", 0, 1.37, 1, 1, 3, 27, 18, 0, 0, 0, True, True, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000301}", "Folistar super", "", 0, 1.55, 1, 1, 0, 37, 25, 0, 0, 0, True, True, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000302}", "Monoammoniumphosphat", "", 0, 1, 2, 2, 12, 61, 0, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000303}", "Monokaliumphosphat", "", 0, 1, 2, 2, 0, 52, 34, 0, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000304}", "Magnesiumnitrat", "", 0, 1, 2, 2, 11, 0, 0, 15.5, 0, 0, False, False, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000305}", "Kristalon Blau", "", 0, 1, 2, 2, 19, 6, 20, 0, 0, 0, False, True, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000306}", "Phosfik", "", 0, 1.42, 1, 1, 3, 27, 18, 0, 0, 0, True, True, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000307}", "Siapton", "", 0, 1.28, 1, 1, 9, 0, 0, 0, 0, 0, True, True, False)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000308}", "Kristalon Rot", "", 0, 1, 2, 2, 12, 12, 36, 1, 0, 0, False, False, False)
        ' Sprint Alga uses the alternative pattern with only the first Boolean True, the same flag
        ' combination as the (l) row at the top of the method.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000309}", "Sprint Alga", "", 0, 1.22, 1, 1, 12, 0, 0, 0, 0, 0, True, False, False)

        ' The final block starts at suffix 313, so 310 to 312 are not issued in this method. All
        ' three of its rows set the third Boolean; Granukalk fills the fourth and fifth values,
        ' and the other two fill the fifth alone.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000313}", "Granukalk", "", 0, 1, 2, 2, 0, 0, 0, 2.4, 44.8, 0, False, False, True)
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000314}", "Kalkmergel", "", 0, 1, 2, 2, 0, 0, 0, 0, 26.3, 0, False, False, True)
        ' Düngal Calcium is the only call with all three Booleans True, and it also follows the
        ' alternative pattern, with 1.35 as its fifth argument.
        AddMineraldung("{AAAAAAAA-AAAA-AAAA-0001-000000000315}", "Düngal Calcium", "", 0, 1.35, 1, 1, 0, 0, 0, 0, 17.5, 0, True, True, True)

    End Sub

End Class
End Namespace
