Namespace Stammdaten
    ''' <summary>
    ''' Fixed catalog of crops for sampling. Each entry is a ValnoniaKultur stored in MapObject under
    ''' its Id. An entry's Name, Gruppe and Kultur are display and grouping text. Only Id identifies
    ''' one entry.
    ''' </summary>
    Public Class BolpapKulturen
        Inherits StammdatenMaster

#Region "Konstruktor"

        ''' <summary>
        ''' Creating an instance builds the whole catalog, 640 entries, by calling Add once per row.
        ''' Add is private, so within this class these rows are the only entries. Rows are added in
        ''' the order written, which is neither Id order nor grouped by Kultur. For example, Kürbis
        ''' rows sit in three separate places, and 11599 is added before 11598.
        ''' </summary>
        Public Sub New()
            ' Example of the flag layout: this row sets Standard, Nmin, NH4N and PKMg to True and
            ' all eight sampling and growth flags in between to False. That pattern is the most
            ' common one for Ackerbau crops.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Brache", "Brache", 10001, "Brache", 11101, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Rows 11102 to 11122 are the 21 Energiepflanze entries. They share OberGruppe
            ' Ackerbau, Gruppe and Kultur "Energiepflanze" and KulturID 10002. Every one carries
            ' the Brache flag set: Standard, Nmin, NH4N and PKMg True, everything else False.
            ' Within this block only Name and Id differ, so Name is the only display text that
            ' tells these rows apart.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Energiepflanze", "Energiepflanze", 10002, "ErbsenAckerbohnen GPS", 11102, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Futterrüben GPS is a different Name from Futtermassenrüben 90031 further down. The
            ' two rows share only their flag set, so grouping by Gruppe, Kultur or KulturID never
            ' puts them together.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Energiepflanze", "Energiepflanze", 10002, "Futterrüben GPS", 11103, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Getreide GPS differs from the Vorfrucht row named Getreide, Id 11169. It also
            ' differs from the Gruppe text "Getreide" on rows 11126 to 11146. Exact matching on
            ' "Getreide" therefore hits one Name but many Gruppe values, depending on which
            ' property is compared.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Energiepflanze", "Energiepflanze", 10002, "Getreide GPS", 11104, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Kleegras appears in three Names: "Kleegras GPS" here, the Vorfrucht row "Kleegras"
            ' 11173 and "Kleegras 50% Klee" 90011. A prefix match on "Kleegras" returns all three,
            ' from three different Gruppen. They carry the standard set here, Nmin and NH4N only
            ' on 11173, and the standard set again on 90011.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Energiepflanze", "Energiepflanze", 10002, "Kleegras GPS", 11105, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Miscanthus and the PappelnWeiden row are the two Energiepflanze Names that do not
            ' end in "GPS". Code that tests that suffix to find energy crops would miss both,
            ' while Gruppe still identifies them.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Energiepflanze", "Energiepflanze", 10002, "Miscanthus", 11106, True, False, False, False, False, False, False, False, True, True, True, False)
            ' No other row names Ölrettich, so this Id is the only entry for that crop. Its
            ' KulturID 10002 is the value shared by the whole block and is not specific to
            ' Ölrettich.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Energiepflanze", "Energiepflanze", 10002, "Ölrettich GPS", 11107, True, False, False, False, False, False, False, False, True, True, True, False)
            ' This Name holds parentheses, a percentage and a repeated word, all stored as plain
            ' text. No field carries the percentage as a number, so code that needs it would have
            ' to parse Name.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Energiepflanze", "Energiepflanze", 10002, "PappelnWeiden 40% TS (Entzug für 1 Jahr) TS", 11108, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Energiepflanze", "Energiepflanze", 10002, "Phacelia GPS", 11109, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Senf GPS (11110) and the Ölfrüchte row Senf (11161) differ in Name, Gruppe, Kultur
            ' and KulturID but carry identical flags. An exact Name match on "Senf" finds only
            ' 11161, while a prefix match finds both.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Energiepflanze", "Energiepflanze", 10002, "Senf GPS", 11110, True, False, False, False, False, False, False, False, True, True, True, False)
            ' The two Silomais GPS Names are spaced differently: "20% TS" has no blank before the
            ' percent sign, while the next row writes "28 % TS". Names are compared as stored, so
            ' code that builds one of these strings must reproduce that blank exactly. Silomais
            ' also appears as Vorfrucht 11181 and as "Silomais (TM)" 90018.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Energiepflanze", "Energiepflanze", 10002, "Silomais 20% TS (Zwischen Frucht) GPS", 11111, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Energiepflanze", "Energiepflanze", 10002, "Silomais 28 % TS (Hauptfrucht) GPS", 11112, True, False, False, False, False, False, False, False, True, True, True, False)
            ' A prefix match on "Sommerraps" returns this row and the Ölfrüchte row 11159. Both
            ' carry the same flags, so only Name, Gruppe, Kultur, KulturID and Id separate them.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Energiepflanze", "Energiepflanze", 10002, "Sommerraps GPS", 11113, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Energiepflanze", "Energiepflanze", 10002, "Sommerrüben GPS", 11114, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Energiepflanze", "Energiepflanze", 10002, "Sommerwicken GPS", 11115, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Sonnenblume appears as this GPS row and as the Ölfrüchte row 11162 with KulturID
            ' 10021. The flags are equal, so a flag filter cannot choose between the two.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Energiepflanze", "Energiepflanze", 10002, "Sonnenblume GPS", 11116, True, False, False, False, False, False, False, False, True, True, True, False)
            ' The two Sudangras rows, 11117 and 11118, differ only in the text inside Name and in
            ' Id. Flags, Gruppe, Kultur and KulturID are equal.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Energiepflanze", "Energiepflanze", 10002, "Sudangras 20% TS (Zwischen Frucht) GPS", 11117, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Energiepflanze", "Energiepflanze", 10002, "Sudangras 25% TS (Hauptfrucht) GPS", 11118, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Weidelgras also occurs as the Feldfuttergras row 90025 with KulturID 0. The three
            ' Weidelgras rows share the standard flag set but are split between KulturID 10002 and
            ' 0.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Energiepflanze", "Energiepflanze", 10002, "Weidelgras (Einjährig) GPS", 11119, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Energiepflanze", "Energiepflanze", 10002, "Weidelgras (Welsches) GPS", 11120, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Winterraps GPS and the Ölfrüchte row Winterraps 11160 share the standard flag set
            ' but no grouping field below OberGruppe.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Energiepflanze", "Energiepflanze", 10002, "Winterraps GPS", 11121, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Sommerrüben GPS and Winterrüben GPS share no Gruppe, Kultur or KulturID with
            ' Zuckerrüben 11154 or Futtermassenrüben 90031, although all four carry the same
            ' flags.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Energiepflanze", "Energiepflanze", 10002, "Winterrüben GPS", 11122, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Each Kultur in this first block gets its own KulturID, even when it has a single
            ' row. Faserlein takes 10003 and Hanf on the next row takes 10004, both under Gruppe
            ' Faserpflanzen, so KulturID follows Kultur, not Gruppe.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Faserpflanzen", "Faserlein", 10003, "Faserlein (Flachs)", 11123, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Faserpflanzen", "Hanf", 10004, "Hanf", 11124, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Same Name as the Energiepflanze row Id 11106, but with a different Gruppe, Kultur,
            ' KulturID and Id.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Faserpflanzen", "Miscanthus", 10005, "Miscanthus", 11125, True, False, False, False, False, False, False, False, True, True, True, False)
            ' The Gerste rows 11126 to 11130 split into two flag sets. Braugerste,
            ' Winterbraugerste and Wintergerste carry Standard with Nmin, NH4N and PKMg, while
            ' Gerstengras and Sommergerste set RA alone. A filter on Standard keeps three of the
            ' five.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Getreide", "Gerste", 10006, "Braugerste", 11126, True, False, False, False, False, False, False, False, True, True, True, False)
            ' The only True flag is RA, the last one: no sampling option and none of Nmin, NH4N or
            ' PKMg. This "residue only" pattern recurs throughout the table. Examples are the
            ' Kräuter Frische herbs, most Salate and Paprika entries, Tomaten, Pilze and
            ' Schalenfrüchte.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Getreide", "Gerste", 10006, "Gerstengras", 11127, False, False, False, False, False, False, False, False, False, False, False, True)
            ' Sommergerste sets only RA, whereas the Futtergetreide row Sommerfuttergerste 90037
            ' carries Standard, Nmin, NH4N and PKMg. Names that look alike can carry opposite flag
            ' sets, so flags must be read per Id.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Getreide", "Gerste", 10006, "Sommergerste", 11128, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Getreide", "Gerste", 10006, "Winterbraugerste", 11129, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Getreide", "Gerste", 10006, "Wintergerste", 11130, True, False, False, False, False, False, False, False, True, True, True, False)
            ' This Getreide catch-all is named "Sonstiges Getreide", with its own Kultur
            ' "Getreide" and KulturID 10007. It is not named "Sonstiges" like the nine Gemüsebau
            ' and Obst catch-all rows, so an exact match on "Sonstiges" does not find it.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Getreide", "Getreide", 10007, "Sonstiges Getreide", 11131, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Hafer is the only row with Kultur Hafer. Futterhafer Grünmasse 90029 uses Kultur
            ' Futtergetreide instead, so the two are not grouped together.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Getreide", "Hafer", 10008, "Hafer", 11132, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Hirse is one of five Getreide rows whose only True flag is RA; the others are 11127,
            ' 11128, 11139 and 11140. It has its own KulturID 10009, although it is the single
            ' Hirse row.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Getreide", "Hirse", 10009, "Hirse", 11133, False, False, False, False, False, False, False, False, False, False, False, True)
            ' Roggen and Triticale each hold one row here, with KulturID 10010 and 10011.
            ' Futterroggen Grünmasse 90010 later sits under Kultur Futtergetreide with KulturID 0,
            ' so no grouping field joins it to this row.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Getreide", "Roggen", 10010, "Winterroggen", 11134, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Getreide", "Triticale", 10011, "Wintertriticale", 11135, True, False, False, False, False, False, False, False, True, True, True, False)
            ' The Weizen rows 11136 to 11146 all use KulturID 10012: eleven rows, including the
            ' duplicated Winterweizen. Dinkel belongs to this group through Kultur, although its
            ' Name contains no form of Weizen, so Kultur, not Name text, decides the group.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Getreide", "Weizen", 10012, "Dinkel", 11136, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Getreide", "Weizen", 10012, "Sommerdurum", 11137, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Getreide", "Weizen", 10012, "Sommerweizen", 11138, True, False, False, False, False, False, False, False, True, True, True, False)
            ' The row named Weizen sets only RA, unlike the Winterweizen and Sommerweizen rows
            ' around it. Its Name equals its Kultur, but nothing in the data marks it as the head
            ' row of that Kultur.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Getreide", "Weizen", 10012, "Weizen", 11139, False, False, False, False, False, False, False, False, False, False, False, True)
            ' Weizengras and Gerstengras 11127 share the RA-only set, although they sit under
            ' different Kulturen and KulturIDs.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Getreide", "Weizen", 10012, "Weizengras", 11140, False, False, False, False, False, False, False, False, False, False, False, True)
            ' Sommerdurum and Winterdurum carry the same flags as the wheat rows around them. The
            ' season exists only as Name text.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Getreide", "Weizen", 10012, "Winterdurum", 11141, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Getreide", "Weizen", 10012, "Winterweizen", 11142, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Every field except Id equals the row above (Id 11142). Both entries exist side by
            ' side under different keys, so a lookup by Name finds two matches.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Getreide", "Weizen", 10012, "Winterweizen", 11143, True, False, False, False, False, False, False, False, True, True, True, False)
            ' A prefix match on "Winterweizen" returns five rows: 11142, 11143 and the three grade
            ' rows 11144, 11145 and 11146. All five carry identical flags, so such a match yields
            ' the same flag set whichever row is picked.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Getreide", "Weizen", 10012, "Winterweizen A B", 11144, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Getreide", "Weizen", 10012, "Winterweizen C", 11145, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Getreide", "Weizen", 10012, "Winterweizen E", 11146, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Frühkartoffel is the only Ackerbau row with Früh set. Ids jump here: 11147 is not
            ' used, and neither are 11149, 11151 or 11152 in the next rows. Ids in this table are
            ' unique but not contiguous.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Hackfrüchte", "Kartoffel", 10013, "Frühkartoffel", 11148, True, True, False, False, False, False, False, False, True, True, True, False)
            ' Kartoffel is the only Ackerbau row that sets both Standard and RA. It also sets
            ' Nmin, NH4N and PKMg, so all four analyses are True. Frühkartoffel above sets Früh
            ' but not RA, and Speisefrühkartoffel below sets RA alone.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Hackfrüchte", "Kartoffel", 10013, "Kartoffel", 11150, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Hackfrüchte", "Kartoffel", 10013, "Speisefrühkartoffel", 11153, False, False, False, False, False, False, False, False, False, False, False, True)
            ' Zuckerrüben has Gruppe Hackfrüchte and its own KulturID 10014, separate from the
            ' 10013 that Kartoffel uses in the same Gruppe.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Hackfrüchte", "Zuckerrüben", 10014, "Zuckerrüben", 11154, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Hopfen, Stilllegung and Tabak each have a Gruppe whose text equals their Kultur,
            ' with their own KulturIDs 10015, 10022 and 10023.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Hopfen", "Hopfen", 10015, "Hopfen", 11155, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Kultur "Bohne" is used with three KulturIDs: 10016 here under Ackerbau, 10051 for
            ' the Gemüsebau Hülsengemüse rows, and 0 for Sojabohne grün 11610. Grouping by Kultur
            ' text merges these rows, while grouping by KulturID splits them into three groups.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Körnerleguminosen", "Bohne", 10016, "Sojabohne", 11156, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Gruppe and Kultur "Mais" also occur under Gemüsebau, with KulturID 10068 for
            ' Minimais and Zuckermais. The same texts appear under two OberGruppen with different
            ' KulturIDs, so Gruppe alone does not place a row.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Mais", "Mais", 10017, "Körnermais", 11157, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Öllein under Ölfrüchte and Faserlein 11123 under Faserpflanzen are separate Kulturen
            ' with KulturIDs 10018 and 10003, although both names refer to Lein.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Ölfrüchte", "Öllein", 10018, "Öllein", 11158, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Ölfrüchte", "Raps", 10019, "Sommerraps", 11159, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Ölfrüchte", "Raps", 10019, "Winterraps", 11160, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Ölfrüchte", "Senf", 10020, "Senf", 11161, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Ölfrüchte", "Sonnenblume", 10021, "Sonnenblume", 11162, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Stilllegung has the same flags as Brache 11101 but its own Gruppe, Kultur and
            ' KulturID 10022, while Brache uses 10001. Dauerbrache and the Rotationsbrache rows of
            ' the Vorfrucht block are further distinct Names.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Stilllegung", "Stilllegung", 10022, "Stilllegung", 11163, True, False, False, False, False, False, False, False, True, True, True, False)
            ' The two Tabak rows share KulturID 10023 and identical flags. They differ only in
            ' Name and Id.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Tabak", "Tabak", 10023, "Tabak B. und G.", 11164, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Tabak", "Tabak", 10023, "Tabak Virgin", 11165, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Previous-year crops: KulturID 10024 for all 17 rows. Standard, PKMg and RA are
            ' False, and only Nmin and NH4N are True. Names repeat current crops, such as
            ' Kartoffel 11171 against 11150 and Zuckerrüben 11182 against 11154, so Gruppe
            ' "Vorfrucht" is what tells a previous-year row apart.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Vorfrucht", "Hauptfrucht des Vorjahres", 10024, "Dauerbrache", 11166, False, False, False, False, False, False, False, False, True, True, False, False)
            ' Feldgras has no counterpart outside this block. Feldfuttergras ohne Klee 90034 and
            ' Weidelgras 90025 use Kultur Feldfuttergras and carry the standard flag set instead
            ' of Nmin and NH4N alone.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Vorfrucht", "Hauptfrucht des Vorjahres", 10024, "Feldgras", 11167, False, False, False, False, False, False, False, False, True, True, False, False)
            ' Gemüse is a Name here, whereas vegetable rows elsewhere carry OberGruppe Gemüsebau.
            ' An exact Name match on "Gemüse" finds only this Vorfrucht row.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Vorfrucht", "Hauptfrucht des Vorjahres", 10024, "Gemüse", 11168, False, False, False, False, False, False, False, False, True, True, False, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Vorfrucht", "Hauptfrucht des Vorjahres", 10024, "Getreide", 11169, False, False, False, False, False, False, False, False, True, True, False, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Vorfrucht", "Hauptfrucht des Vorjahres", 10024, "Grünland", 11170, False, False, False, False, False, False, False, False, True, True, False, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Vorfrucht", "Hauptfrucht des Vorjahres", 10024, "Kartoffel", 11171, False, False, False, False, False, False, False, False, True, True, False, False)
            ' Klee and Kleegras are separate Vorfrucht entries, 11172 and 11173. An exact Name
            ' match tells them apart. A prefix match on "Klee" returns both, and also Kleegras GPS
            ' 11105 and Kleegras 50% Klee 90011.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Vorfrucht", "Hauptfrucht des Vorjahres", 10024, "Klee", 11172, False, False, False, False, False, False, False, False, True, True, False, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Vorfrucht", "Hauptfrucht des Vorjahres", 10024, "Kleegras", 11173, False, False, False, False, False, False, False, False, True, True, False, False)
            ' The Name Kohlgemüse equals the Gruppe text of the Gemüsebau cabbage rows 11362 to
            ' 11387. Code that compares one value against both Name and Gruppe would match this
            ' row and all of those.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Vorfrucht", "Hauptfrucht des Vorjahres", 10024, "Kohlgemüse", 11174, False, False, False, False, False, False, False, False, True, True, False, False)
            ' The Name Körnerleguminosen equals the Gruppe text of Sojabohne 11156 and Sojabohne
            ' grün 11610. Only the property being compared separates this row from them.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Vorfrucht", "Hauptfrucht des Vorjahres", 10024, "Körnerleguminosen", 11175, False, False, False, False, False, False, False, False, True, True, False, False)
            ' This Körnermais and Körnermais 11157 share Name and OberGruppe but differ in Gruppe,
            ' Kultur, KulturID and flags. 11157 carries Standard with PKMg, while this row carries
            ' Nmin and NH4N only.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Vorfrucht", "Hauptfrucht des Vorjahres", 10024, "Körnermais", 11176, False, False, False, False, False, False, False, False, True, True, False, False)
            ' Luzerne also exists as the Futterleguminosen row 90036, with KulturID 0 and the
            ' standard flag set. An exact Name match on "Luzerne" returns two rows with different
            ' flags.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Vorfrucht", "Hauptfrucht des Vorjahres", 10024, "Luzerne", 11177, False, False, False, False, False, False, False, False, True, True, False, False)
            ' Raps is a Name here, while on 11159 and 11160 it is the Kultur. An exact Name match
            ' on "Raps" finds only this Vorfrucht row.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Vorfrucht", "Hauptfrucht des Vorjahres", 10024, "Raps", 11178, False, False, False, False, False, False, False, False, True, True, False, False)
            ' The two Rotationsbrache rows differ only by "mit" and "ohne" in Name and by Id.
            ' Their flags and grouping fields are equal.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Vorfrucht", "Hauptfrucht des Vorjahres", 10024, "Rotationsbrache mit Leguminosen", 11179, False, False, False, False, False, False, False, False, True, True, False, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Vorfrucht", "Hauptfrucht des Vorjahres", 10024, "Rotationsbrache ohne Leguminosen", 11180, False, False, False, False, False, False, False, False, True, True, False, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Vorfrucht", "Hauptfrucht des Vorjahres", 10024, "Silomais", 11181, False, False, False, False, False, False, False, False, True, True, False, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Vorfrucht", "Hauptfrucht des Vorjahres", 10024, "Zuckerrüben", 11182, False, False, False, False, False, False, False, False, True, True, False, False)
            ' Catch crops: KulturID 10025 for these 8 rows, with the same flag pattern as the
            ' Vorfrucht block. The Name contains two spaces before "mit" and is stored exactly so.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Zwischenfrucht", "Zwischenfrucht", 10025, "Futterleguminose  mit Nutzung", 11183, False, False, False, False, False, False, False, False, True, True, False, False)
            ' The Zwischenfrucht rows all share KulturID 10025 and one flag set. Name and Id carry
            ' every distinction between them, such as abgefroren or not, and the season in which
            ' the crop is eingearbeitet.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Zwischenfrucht", "Zwischenfrucht", 10025, "Leguminose abgefroren", 11184, False, False, False, False, False, False, False, False, True, True, False, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Zwischenfrucht", "Zwischenfrucht", 10025, "Leguminose nicht abgefroren im Frühjahr eingearbeitet", 11185, False, False, False, False, False, False, False, False, True, True, False, False)
            ' The Leguminose rows 11185 and 11186 write "im Frühjahr" and "im Herbst", while the
            ' Nichtleguminosen rows 11188 and 11189 leave out "im". Code that builds these Names
            ' from parts cannot use one template for both kinds.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Zwischenfrucht", "Zwischenfrucht", 10025, "Leguminose nicht abgefroren im Herbst eingearbeitet", 11186, False, False, False, False, False, False, False, False, True, True, False, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Zwischenfrucht", "Zwischenfrucht", 10025, "Nichtleguminosen abgefroren", 11187, False, False, False, False, False, False, False, False, True, True, False, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Zwischenfrucht", "Zwischenfrucht", 10025, "Nichtleguminosen nicht abgefroren Frühjahr eingearbeitet", 11188, False, False, False, False, False, False, False, False, True, True, False, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Zwischenfrucht", "Zwischenfrucht", 10025, "Nichtleguminosen nicht abgefroren Herbst eingearbeitet", 11189, False, False, False, False, False, False, False, False, True, True, False, False)
            ' Two rows end in "mit Nutzung": this one and Futterleguminose mit Nutzung 11183. Only
            ' 11183 has the double space, so an exact suffix match on " mit Nutzung" finds both,
            ' but a match on "Futterleguminose mit" with a single blank misses 11183.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Zwischenfrucht", "Zwischenfrucht", 10025, "Zwischenfrucht mit Nutzung", 11190, False, False, False, False, False, False, False, False, True, True, False, False)
            ' Names are stored exactly as written, including the double space here and trailing
            ' spaces such as "Baby Leaf Mangoldblätter  ", "Rettich Deutscher " and "Keltertrauben
            ' ". Exact string comparisons on Name must match those blanks.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Baby Leaf", 10026, "Baby Leaf  Salate", 11191, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Baby Leaf", 10026, "Baby Leaf Mangoldblätter  ", 11192, True, False, False, False, False, False, False, False, True, True, True, True)
            ' The Blattgemüse Baby Leaf rows 11191 to 11194 set Standard and all four analyses but
            ' no sampling option. Kultur "Baby Leaf" recurs under Gruppe Kohlgemüse with KulturID
            ' 10055 and as Baby Leaf mix 11609 with KulturID 0, so one Kultur text spans three
            ' KulturIDs.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Baby Leaf", 10026, "Baby Leaf Rote Beteblätter", 11193, True, False, False, False, False, False, False, False, True, True, True, True)
            ' Baby Leaf Spinat shares no sampling option with Spinat 11261, which sets Früh,
            ' Herbst and ÜberWinter. A prefix match on "Spinat" does not reach this row, because
            ' its Name starts with "Baby Leaf".
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Baby Leaf", 10026, "Baby Leaf Spinat", 11194, True, False, False, False, False, False, False, False, True, True, True, True)
            ' Brunnenkresse has KulturID 10027 for a single RA-only row. The Kresse rows 11422 and
            ' 91089 use Kultur Kresse instead, so no grouping field joins them with this row.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Brunnenkresse", 10027, "Brunnenkresse", 11195, False, False, False, False, False, False, False, False, False, False, False, True)
            ' Früh is the second flag. Here it is True while Herbst, the third, is False.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Chicoree", 10028, "Chicoree", 11196, True, True, False, False, False, False, False, False, True, True, True, True)
            ' Früh and Herbst are both True. Endivie Mix, under the same KulturID 10029, sets RA
            ' only.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Endivie", 10029, "Endivie", 11197, True, True, True, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Endivie", 10029, "Endivie Mix", 11198, False, False, False, False, False, False, False, False, False, False, False, True)
            ' Frisee, Radicchio and Zuckerhut repeat Endivie's flags exactly: Standard, Früh,
            ' Herbst and all four analyses. Within KulturID 10029, Endivie Mix is the single row
            ' that differs.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Endivie", 10029, "Frisee", 11199, True, True, True, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Endivie", 10029, "Radicchio", 11200, True, True, True, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Endivie", 10029, "Zuckerhut", 11201, True, True, True, False, False, False, False, False, True, True, True, True)
            ' Feldsalat sets Früh and Herbst together with RA. Feldsalat großblätterig 11602 later
            ' keeps Standard, Nmin, NH4N and PKMg but drops Früh, Herbst and RA, and carries
            ' KulturID 0.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Feldsalat", 10030, "Feldsalat", 11202, True, True, True, False, False, False, False, False, True, True, True, True)
            ' Nine rows are named "Sonstiges": 11203, 11266, 11360, 11373, 11426, 11432, 11459,
            ' 11509 and 11560. On each, Kultur repeats the Gruppe text, the KulturID is different,
            ' and the flags are Standard with Nmin, NH4N and PKMg. Name alone does not identify
            ' one of them, so Gruppe or Id must be added.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Blattgemüse", 10031, "Sonstiges", 11203, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Löwenzahn carries Standard with all four analyses but no sampling option, the same
            ' set as the Blattgemüse Baby Leaf rows.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Löwenzahn", 10032, "Löwenzahn", 11204, True, False, False, False, False, False, False, False, True, True, True, True)
            ' Within KulturID 10033, only the plain Mangold row has Standard. Schnittmangold and
            ' Stielmangold set RA alone. Mangold itself leaves RA False, so a filter on RA keeps
            ' the two variants and drops the plain row.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Mangold", 10033, "Mangold", 11205, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Mangold", 10033, "Schnittmangold", 11206, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Mangold", 10033, "Stielmangold", 11207, False, False, False, False, False, False, False, False, False, False, False, True)
            ' Gelber Portulak and Portulak share Kultur and KulturID 10034 but not flags: this row
            ' sets RA, while Portulak on the next row sets nothing. A prefix match on "Portulak"
            ' misses this row, because its Name starts with "Gelber".
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Portulak", 10034, "Gelber Portulak", 11208, False, False, False, False, False, False, False, False, False, False, False, True)
            ' All twelve flags are False, so any selection by flag never returns this row. The
            ' same holds for Gartenkresse 91089, the Wiese rows 90001 to 90005, Mähweide 90014 and
            ' 90015, and Weide mittelintensiv 90023.
            Add(New DateTime(2018, 6, 11), "Gemüsebau", "Blattgemüse", "Portulak", 10034, "Portulak", 11209, False, False, False, False, False, False, False, False, False, False, False, False)
            ' The plain Rucola row sets RA alone, while the three cut and grade rows below set
            ' Standard and sampling flags but not RA. A filter on RA and a filter on Standard
            ' therefore split KulturID 10035 into parts that do not overlap.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Rucola", 10035, "Rucola", 11210, False, False, False, False, False, False, False, False, False, False, False, True)
            ' The cuts of one crop carry their own flags. The first cut has Früh, Herbst and PKMg.
            ' The second cut, Id 11212, has none of these three.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Rucola", 10035, "Rucola Feinware 1. Schnitt", 11211, True, True, True, False, False, False, False, False, True, True, True, False)
            ' Standard, Nmin and NH4N alone also appear on Porree gesät 11434, the Spargel
            ' Standjahr rows, Schnittlauch 11529 to 11532, Anis 91005, Basilikum 91012,
            ' Johanniskraut 91091, Kornblume 91044, Kräuter 91048, Schafgarbe 91070 and Weide
            ' 90019.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Rucola", 10035, "Rucola Feinware 2. Schnitt", 11212, True, False, False, False, False, False, False, False, True, True, False, False)
            ' The fifth flag, ÜberWinter, is True here. It is only ever combined with Standard and
            ' the other sampling flags, never on a residue-only row.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Rucola", 10035, "Rucola Grobware", 11213, True, True, True, False, True, False, False, False, True, True, True, False)
            ' The Salate rows 11214 to 11260, 47 rows under KulturID 10036, fall into two sets.
            ' Nine rows carry Standard with Früh and Herbst: Batavia, the three Blattsalate rows,
            ' Eisbergsalat, Kopfsalat, Romana, Romana Salatherze and Salate mix. The other 38 set
            ' RA alone.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Batavia", 11214, True, True, True, False, False, False, False, False, True, True, True, False)
            ' The Bindesalat Names contain Romana text, but they are linked to the Romana rows
            ' 11232 and 11233 by Kultur only. A prefix match on "Romana" misses them.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Bindesalat (Romana-Salatherzen rot)", 11215, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Bindesalat (Romana-Salatherzen)", 11216, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Bindesalat Little Gem", 11217, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Bindesalat Romana mit Umblatt", 11218, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Bindesalat SalaRico", 11219, False, False, False, False, False, False, False, False, False, False, False, True)
            ' The singular "Blattsalat" Names, 11220 to 11224, set RA alone, while the plural
            ' "Blattsalate" rows 11225 to 11227 carry Standard, Früh, Herbst, Nmin, NH4N and PKMg.
            ' A prefix match on "Blattsalat" returns all eight rows with two opposite flag sets.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Blattsalat (Salanova grün)", 11220, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Blattsalat (Salanova Lollo Mix)", 11221, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Blattsalat (Salanova Mix)", 11222, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Blattsalat (Salanova rot)", 11223, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Blattsalat sonstige", 11224, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Blattsalate Grün", 11225, True, True, True, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Blattsalate Mix", 11226, True, True, True, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Blattsalate Rot", 11227, True, True, True, False, False, False, False, False, True, True, True, False)
            ' Eisbergsalat and Kopfsalat are the two Salate rows with both Standard and RA True.
            ' The other Standard rows in this Kultur leave RA False.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Eisbergsalat", 11228, True, True, True, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Kopfsalat", 11229, True, True, True, False, False, False, False, False, True, True, True, True)
            ' A prefix match on "Kopfsalat" returns 11229, 11230 and 11231. Only 11229 carries
            ' Standard; the two variants set RA alone.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Kopfsalat (Mix)", 11230, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Kopfsalat (rot)", 11231, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Romana", 11232, True, True, True, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Romana Salatherze", 11233, True, True, True, False, False, False, False, False, True, True, True, False)
            ' Name uses lower-case "mix" here and on Schnittsalat (Eichblatt mix) 11243 and Baby
            ' Leaf mix 11609, but "Mix" elsewhere, as on Blattsalate Mix 11226. A case-sensitive
            ' comparison treats these spellings as different.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Salate mix", 11234, True, True, True, False, False, False, False, False, True, True, True, False)
            ' The 26 Schnittsalat rows 11235 to 11260 all set RA alone. Their Names follow the
            ' form "Schnittsalat (variety colour)", but that form is text only, and no field holds
            ' variety or colour.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Schnittsalat (Batavia grün)", 11235, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Schnittsalat (Batavia Mix)", 11236, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Schnittsalat (Batavia rot)", 11237, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Schnittsalat (Bicolor)", 11238, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Schnittsalat (Crispy grün)", 11239, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Schnittsalat (Crispy Mix)", 11240, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Schnittsalat (Crispy rot)", 11241, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Schnittsalat (Eichblatt grün)", 11242, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Schnittsalat (Eichblatt mix)", 11243, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Schnittsalat (Eichblatt rot)", 11244, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Schnittsalat (Lollo Bionda)", 11245, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Schnittsalat (Lollo Mix)", 11246, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Schnittsalat (Lollo Rossa)", 11247, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Schnittsalat (Mix Grün)", 11248, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Schnittsalat (Mix Rot)", 11249, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Schnittsalat (Mix)", 11250, False, False, False, False, False, False, False, False, False, False, False, True)
            ' This Name contains a hyphen with a blank on each side inside the parentheses.
            ' Nothing normalises punctuation, so exact matches need the stored form.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Schnittsalat (Multi Leaf - Pflücksalat)", 11251, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Schnittsalat (Multi Leaf grün)", 11252, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Schnittsalat (Multi Leaf Mix)", 11253, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Schnittsalat (Multi Leaf rot)", 11254, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Schnittsalat (Novita)", 11255, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Schnittsalat (Pflücksalat Romana rot)", 11256, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Schnittsalat (Pflücksalat)", 11257, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Schnittsalat (Raisa grün)", 11258, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Schnittsalat (Raisa rot)", 11259, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Salate", 10036, "Schnittsalat (Tricolor)", 11260, False, False, False, False, False, False, False, False, False, False, False, True)
            ' ÜberWinter is True. The Industrie variant 11262 matches this row except that RA is
            ' False.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Spinat", 10037, "Spinat", 11261, True, True, True, False, True, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Spinat", 10037, "Spinat Industrie", 11262, True, True, True, False, True, False, False, False, True, True, True, False)
            ' Stielmus uses KulturID 10038 and carries Standard with all four analyses, but
            ' without Früh or Herbst, unlike the Spinat rows just above.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Blattgemüse", "Stielmus", 10038, "Stielmus", 11263, True, False, False, False, False, False, False, False, True, True, True, True)
            ' Standard is False here while Nmin, NH4N, PKMg and RA are True. In this table,
            ' analysis flags do not require Standard.
            Add(New DateTime(2018, 6, 11), "Gemüsebau", "Blattgemüse", "Postelein", 10039, "Postelein", 11264, False, False, False, False, False, False, False, False, True, True, True, True)
            ' The Fruchtgemüse KulturIDs 10040 to 10050 follow Kultur order within this Gruppe:
            ' Aubergine, Fruchtgemüse, Gurke, Kürbis, Melonen, Paprika, Peperoni, Pepino,
            ' Physalis, Tomaten, Zucchini.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Aubergine", 10040, "Aubergine", 11265, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Fruchtgemüse", 10041, "Sonstiges", 11266, True, False, False, False, False, False, False, False, True, True, True, False)
            ' The fourth flag, StarkerWuchs, is True together with Herbst. The sown variant 11268
            ' keeps both but drops PKMg and RA.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Gurke", 10042, "Einlegegurke", 11267, True, False, True, True, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Gurke", 10042, "Einlegegurke gesät", 11268, True, False, True, True, False, False, False, False, True, True, False, False)
            ' Landgurke and Schälgurke 11273 set Herbst without Früh or StarkerWuchs, together
            ' with all four analyses. Within Kultur Gurke, flags vary row by row: nine rows carry
            ' six different flag sets.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Gurke", 10042, "Landgurke", 11269, True, False, True, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Gurke", 10042, "Minigurke", 11270, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Gurke", 10042, "Salater", 11271, True, False, False, False, False, False, False, False, True, True, True, True)
            ' Salatgurke and Snack Gurke set RA alone, while Schlangengurke between them sets
            ' Standard with Nmin, NH4N and PKMg. Similar Names say nothing about flags.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Gurke", 10042, "Salatgurke", 11272, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Gurke", 10042, "Schälgurke", 11273, True, False, True, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Gurke", 10042, "Schlangengurke", 11274, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Gurke", 10042, "Snack Gurke", 11275, False, False, False, False, False, False, False, False, False, False, False, True)
            ' Seventeen rows use KulturID 10043. All of them carry Standard. All but 11276 set RA,
            ' and all but 11278 and 11282 set Nmin, NH4N and PKMg. This plain Kürbis row is
            ' therefore the one Kürbis entry without RA.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Kürbis", 10043, "Kürbis", 11276, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Kürbis rows share KulturID 10043 but are spread over this block, a second block
            ' further down and the final rows. Ids here are not in ascending order: 11599 comes
            ' before 11598, and 11611 before 11277.
            Add(New DateTime(2018, 4, 12), "Gemüsebau", "Fruchtgemüse", "Kürbis", 10043, "Kürbis Baby Bear", 11599, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2018, 4, 12), "Gemüsebau", "Fruchtgemüse", "Kürbis", 10043, "Kürbis Bischofsmütze", 11598, True, False, False, False, False, False, False, False, True, True, True, True)
            ' Ids 11611 and 11613 sit in this block, while no row uses 11612. Ids cannot be
            ' assumed consecutive when walking a numeric range.
            Add(New DateTime(2019, 8, 21), "Gemüsebau", "Fruchtgemüse", "Kürbis", 10043, "Kürbis Buttercup", 11611, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Kürbis", 10043, "Kürbis Butternut", 11277, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2019, 8, 21), "Gemüsebau", "Fruchtgemüse", "Kürbis", 10043, "Kürbis Chamäleon", 11613, True, False, False, False, False, False, False, False, True, True, True, True)
            ' Standard and RA are True while Nmin, NH4N and PKMg are False, unlike most Kürbis
            ' rows, which set all four analyses. Kürbis nicht essbare Schale 11282 has the same
            ' pattern.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Kürbis", 10043, "Kürbis essbare Schale", 11278, True, False, False, False, False, False, False, False, False, False, False, True)
            ' Melonen takes Id 11285, the next number after 11278. Ids 11279 to 11284 belong to
            ' Kürbis rows added much later in the constructor, so sorting by Id and taking
            ' insertion order give different sequences.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Melonen", 10044, "Melonen", 11285, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Melonen", 10044, "Wassermelonen", 11286, True, False, False, False, False, False, False, False, True, True, True, True)
            ' Eight rows start with "Zuckermelonen": 11287 to 11294. Charentais, Galiamelone and
            ' Honigmelone carry Standard with all four analyses. The other five set RA alone,
            ' including the plain Zuckermelonen row.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Melonen", 10044, "Zuckermelonen", 11287, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Melonen", 10044, "Zuckermelonen Cantalupo", 11288, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Melonen", 10044, "Zuckermelonen Charentais", 11289, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Melonen", 10044, "Zuckermelonen Galiamelone", 11290, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Melonen", 10044, "Zuckermelonen Honigmelone", 11291, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Melonen", 10044, "Zuckermelonen Netzmelone", 11292, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Melonen", 10044, "Zuckermelonen Ogen", 11293, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Melonen", 10044, "Zuckermelonen Tendralmelonen", 11294, False, False, False, False, False, False, False, False, False, False, False, True)
            ' Kultur Paprika, KulturID 10045, covers the 26 rows 11295 to 11320, including the
            ' seven Chili rows. Only Paprika 11302 carries Standard; the other 25 set RA alone.
            ' The Peperoni rows below have a separate Kultur and KulturID 10046.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Paprika", 10045, "Chili (gelb)", 11295, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Paprika", 10045, "Chili (grün)", 11296, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Paprika", 10045, "Chili (mix gelb)", 11297, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Paprika", 10045, "Chili (mix grün)", 11298, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Paprika", 10045, "Chili (mix rot)", 11299, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Paprika", 10045, "Chili (mix)", 11300, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Paprika", 10045, "Chili (rot)", 11301, False, False, False, False, False, False, False, False, False, False, False, True)
            ' Paprika leaves RA False, while its 25 siblings set only RA. In this Kultur, no row
            ' has both Standard and RA True.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Paprika", 10045, "Paprika", 11302, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Paprika", 10045, "Paprika (gelb)", 11303, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Paprika", 10045, "Paprika (grün)", 11304, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Paprika", 10045, "Paprika (mix gelb)", 11305, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Paprika", 10045, "Paprika (mix grün)", 11306, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Paprika", 10045, "Paprika (mix orange)", 11307, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Paprika", 10045, "Paprika (mix rot)", 11308, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Paprika", 10045, "Paprika (mix)", 11309, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Paprika", 10045, "Paprika (orange)", 11310, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Paprika", 10045, "Paprika (rot)", 11311, False, False, False, False, False, False, False, False, False, False, False, True)
            ' The nine "spitz" rows 11312 to 11320 differ from the plain colour rows only by the
            ' word "spitz" in Name. No field records the shape.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Paprika", 10045, "Paprika (spitz gelb)", 11312, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Paprika", 10045, "Paprika (spitz grün)", 11313, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Paprika", 10045, "Paprika (spitz mix gelb)", 11314, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Paprika", 10045, "Paprika (spitz mix grün)", 11315, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Paprika", 10045, "Paprika (spitz mix orange)", 11316, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Paprika", 10045, "Paprika (spitz mix rot)", 11317, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Paprika", 10045, "Paprika (spitz mix)", 11318, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Paprika", 10045, "Paprika (spitz orange)", 11319, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Paprika", 10045, "Paprika (spitz rot)", 11320, False, False, False, False, False, False, False, False, False, False, False, True)
            ' All six Peperoni rows 11321 to 11326 set RA alone. Their colour set differs from the
            ' Paprika one: there is a "mix gelb" row but no plain "gelb" row, and no orange at
            ' all.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Peperoni", 10046, "Peperoni (grün)", 11321, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Peperoni", 10046, "Peperoni (mix gelb)", 11322, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Peperoni", 10046, "Peperoni (mix grün)", 11323, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Peperoni", 10046, "Peperoni (mix rot)", 11324, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Peperoni", 10046, "Peperoni (mix)", 11325, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Peperoni", 10046, "Peperoni (rot)", 11326, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Pepino", 10047, "Pepino", 11327, False, False, False, False, False, False, False, False, False, False, False, True)
            ' Physalis has KulturID 10048 for one row. It sets Standard, Nmin and RA and leaves
            ' PKMg False.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Physalis", 10048, "Physalis", 11328, True, False, False, False, False, False, False, False, True, False, False, True)
            ' The Tomaten rows 11329 to 11347, 19 under KulturID 10049, set RA alone, except
            ' Strauchtomaten 11344 and Tomaten 11346, which add Standard, Nmin, NH4N and PKMg. A
            ' prefix match on "Strauchtomaten" returns 11344 and 11345, which carry different flag
            ' sets.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Tomaten", 10049, "Cherrystrauchtomaten", 11329, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Tomaten", 10049, "Cherrytomaten", 11330, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Tomaten", 10049, "Cherrytomaten gelb", 11331, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Tomaten", 10049, "Cherrytomaten orange", 11332, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Tomaten", 10049, "Coeur de Boeuf", 11333, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Tomaten", 10049, "Dattelcherrytomaten", 11334, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Tomaten", 10049, "Dattelcherrytomaten gelb", 11335, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Tomaten", 10049, "Dattelstrauchtomaten", 11336, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Tomaten", 10049, "Datteltomaten", 11337, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Tomaten", 10049, "Datteltomaten gelb", 11338, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Tomaten", 10049, "Eiertomaten", 11339, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Tomaten", 10049, "Fleischtomaten", 11340, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Tomaten", 10049, "Pflaumenstrauchtomaten", 11341, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Tomaten", 10049, "Romastrauchtomaten", 11342, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Tomaten", 10049, "Romatomaten", 11343, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Tomaten", 10049, "Strauchtomaten", 11344, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Tomaten", 10049, "Strauchtomaten Gelb", 11345, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Tomaten", 10049, "Tomaten", 11346, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Tomaten", 10049, "Tomaten gelb", 11347, False, False, False, False, False, False, False, False, False, False, False, True)
            ' Früh and Herbst are True for planted Zucchini. The sown variant 11349 drops Früh,
            ' PKMg and RA.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Zucchini", 10050, "Zucchini", 11348, True, True, True, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Zucchini", 10050, "Zucchini gesät", 11349, True, False, True, False, False, False, False, False, True, True, False, False)
            ' The Hülsengemüse Bohne rows use KulturID 10051. The mit Hülse and ohne Hülse rows
            ' set RA alone, while Buschbohne, Dicke Bohne and Stangenbohne carry Standard with all
            ' four analyses.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Hülsengemüse", "Bohne", 10051, "Bohnen mit Hülse", 11350, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Hülsengemüse", "Bohne", 10051, "Bohnen ohne Hülse", 11351, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Hülsengemüse", "Bohne", 10051, "Buschbohne", 11352, True, False, False, False, False, False, False, False, True, True, True, True)
            ' In this Name the parentheses hold three further names separated only by spaces.
            ' Nothing splits them, and they are stored as one string.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Hülsengemüse", "Bohne", 10051, "Dicke Bohne (Puffbohne Saubohne Pferdebohne)", 11353, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Hülsengemüse", "Bohne", 10051, "Stangenbohne", 11354, True, False, False, False, False, False, False, False, True, True, True, True)
            ' The Erbse rows share KulturID 10052. Markerbse adds Früh and Herbst, Zuckererbse
            ' carries Standard and the analyses without them, and the mit Hülse, ohne Hülse and
            ' Schalerbse rows set RA alone.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Hülsengemüse", "Erbse", 10052, "Erbse mit Hülse", 11355, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Hülsengemüse", "Erbse", 10052, "Erbse ohne Hülse", 11356, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Hülsengemüse", "Erbse", 10052, "Markerbse", 11357, True, True, True, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Hülsengemüse", "Erbse", 10052, "Schalerbse", 11358, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Hülsengemüse", "Erbse", 10052, "Zuckererbse", 11359, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Hülsengemüse", "Hülsengemüse", 10053, "Sonstiges", 11360, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Hülsengemüse", "Linsen", 10054, "Linsen", 11361, False, False, False, False, False, False, False, False, False, False, False, True)
            ' The four Kohlgemüse Baby Leaf rows, KulturID 10055, set Standard, Früh, Herbst and
            ' all four analyses, whereas the Blattgemüse Baby Leaf rows 11191 to 11194 set no
            ' sampling option. The same Kultur text carries different flags in each Gruppe.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kohlgemüse", "Baby Leaf", 10055, "Asia Salat", 11362, True, True, True, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kohlgemüse", "Baby Leaf", 10055, "Komatsuna", 11363, True, True, True, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kohlgemüse", "Baby Leaf", 10055, "Mizuna", 11364, True, True, True, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kohlgemüse", "Baby Leaf", 10055, "Seareptasenf", 11365, True, True, True, False, False, False, False, False, True, True, True, True)
            ' Kohlrabiblätter sits under Kultur Blattkohle with KulturID 10056, not under Kohlrabi
            ' 10061, so grouping by Kultur keeps it apart from the Kohlrabi rows.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kohlgemüse", "Blattkohle", 10056, "Kohlrabiblätter", 11366, False, False, False, False, False, False, False, False, False, False, False, True)
            ' Standard, Früh, Herbst, StarkerWuchs and ÜberWinter are all True, the largest set of
            ' sampling flags on any row without growth-speed flags. Brokkoli 11368 keeps Früh and
            ' StarkerWuchs but not Herbst or ÜberWinter.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kohlgemüse", "Blumenkohle", 10057, "Blumenkohl", 11367, True, True, True, True, True, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kohlgemüse", "Blumenkohle", 10057, "Brokkoli", 11368, True, True, False, True, False, False, False, False, True, True, True, True)
            ' This Name starts with a lower-case letter, as does übrige Schalenfrüchte 11596.
            ' Case-sensitive sorting or comparing treats these apart from capitalised Names. This
            ' row sets RA alone, unlike Blumenkohl.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kohlgemüse", "Blumenkohle", 10057, "farbiger Blumenkohl", 11369, False, False, False, False, False, False, False, False, False, False, False, True)
            ' Romanesko sets Früh but neither Herbst nor StarkerWuchs. Within KulturID 10057, the
            ' three rows with sampling flags each carry a different set.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kohlgemüse", "Blumenkohle", 10057, "Romanesko", 11370, True, True, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kohlgemüse", "Chinakohl", 10058, "Chinakohl", 11371, True, True, True, False, False, False, False, False, True, True, True, True)
            ' The sown variant drops Früh and RA but keeps PKMg, like Knollenfenchel gesät 11431,
            ' whereas Zucchini gesät and Einlegegurke gesät also drop PKMg. No rule derives a
            ' gesät row from its planted row; each row is written out.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kohlgemüse", "Chinakohl", 10058, "Chinakohl gesät", 11372, True, False, True, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kohlgemüse", "Kohlgemüse", 10059, "Sonstiges", 11373, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Plain Grünkohl sets RA alone, while the two harvest rows set Standard with Nmin,
            ' NH4N and PKMg and no RA.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kohlgemüse", "Grünkohl", 10060, "Grünkohl", 11374, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kohlgemüse", "Grünkohl", 10060, "Grünkohl Handernte", 11375, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kohlgemüse", "Grünkohl", 10060, "Grünkohl maschinelle Ernte", 11376, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kohlgemüse", "Kohlrabi", 10061, "Kohlrabi", 11377, True, True, True, False, False, False, False, False, True, True, True, True)
            ' The size threshold is part of Name, including the ">" character, and no numeric
            ' field holds it. Compared with Kohlrabi 11377, this row drops Früh, Herbst and RA.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kohlgemüse", "Kohlrabi", 10061, "Kohlrabi Knollen > 120 mm", 11378, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Schnell, MittelSchnell and Langsam are all True at once. The three growth-speed
            ' flags are not mutually exclusive in this data. The only rows that set any of them
            ' are the Kopfkohl rows (11379 to 11385) and Sommerzwiebel 11515, and each of those
            ' sets all three together.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kohlgemüse", "Kopfkohl", 10062, "Kopfkohl (Rotkohl und Weißkohl)", 11379, True, True, True, False, False, True, True, True, True, True, True, True)
            ' Rotkohl, Spitzkohl, Weißkohl and Wirsing copy all twelve flags of 11379 exactly.
            ' Rotkohl and Weißkohl also appear inside the Name of 11379, so a Contains match on
            ' "Weißkohl" returns 11379, 11383 and 11384.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kohlgemüse", "Kopfkohl", 10062, "Rotkohl", 11380, True, True, True, False, False, True, True, True, True, True, True, True)
            ' Growth-speed flags without Früh or Herbst. The Industrie rows do not simply copy the
            ' flags of the fresh-market row above.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kohlgemüse", "Kopfkohl", 10062, "Rotkohl Industrie", 11381, True, False, False, False, False, True, True, True, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kohlgemüse", "Kopfkohl", 10062, "Spitzkohl", 11382, True, True, True, False, False, True, True, True, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kohlgemüse", "Kopfkohl", 10062, "Weißkohl", 11383, True, True, True, False, False, True, True, True, True, True, True, True)
            ' Weißkohl Industrie differs from Weißkohl only in RA, while Rotkohl Industrie 11381
            ' also drops Früh and Herbst.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kohlgemüse", "Kopfkohl", 10062, "Weißkohl Industrie", 11384, True, True, True, False, False, True, True, True, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kohlgemüse", "Kopfkohl", 10062, "Wirsing", 11385, True, True, True, False, False, True, True, True, True, True, True, True)
            ' Pak Choi carries Standard and all four analyses, but no sampling option, under its
            ' own KulturID 10063.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kohlgemüse", "Pak Choi", 10063, "Pak Choi", 11386, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kohlgemüse", "Rosenkohl", 10064, "Rosenkohl", 11387, True, True, True, False, False, False, False, False, True, True, True, True)
            ' 34 fresh herbs under KulturID 10065, all residue only. Several Names, such as Dill,
            ' Beifuß and Basilikum, appear again under OberGruppe "Kräuter" with other Ids and
            ' flags.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kräuter", "Kräuter Frische", 10065, "Bärlauch", 11388, False, False, False, False, False, False, False, False, False, False, False, True)
            ' Basilikum here sets RA alone, while Basilikum 91012 under OberGruppe Kräuter sets
            ' Standard, Nmin and NH4N instead. An exact Name match returns both, and the two rows
            ' have no True flag in common.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kräuter", "Kräuter Frische", 10065, "Basilikum", 11389, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kräuter", "Kräuter Frische", 10065, "Beifuß", 11390, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kräuter", "Kräuter Frische", 10065, "Blätter Knollensellerie", 11391, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kräuter", "Kräuter Frische", 10065, "Blätter von Wurzelpetersilie", 11392, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kräuter", "Kräuter Frische", 10065, "Bohnenkraut", 11393, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kräuter", "Kräuter Frische", 10065, "Borretsch", 11394, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kräuter", "Kräuter Frische", 10065, "Currykraut", 11395, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kräuter", "Kräuter Frische", 10065, "Dill", 11396, False, False, False, False, False, False, False, False, False, False, False, True)
            ' The slash is part of the Name. Oregano 11408 is a separate row, and Dost 91031 under
            ' OberGruppe Kräuter sets PKMg alone. Three rows relate to this text, and they share
            ' no grouping field.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kräuter", "Kräuter Frische", 10065, "Dost/Oregano", 11397, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kräuter", "Kräuter Frische", 10065, "Estragon", 11398, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kräuter", "Kräuter Frische", 10065, "Kapuzinerkresse", 11399, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kräuter", "Kräuter Frische", 10065, "Kerbel", 11400, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kräuter", "Kräuter Frische", 10065, "Koriander", 11401, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kräuter", "Kräuter Frische", 10065, "Lavendel", 11402, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kräuter", "Kräuter Frische", 10065, "Liebstöckel", 11403, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kräuter", "Kräuter Frische", 10065, "Lorbeerblätter", 11404, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kräuter", "Kräuter Frische", 10065, "Majoran", 11405, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kräuter", "Kräuter Frische", 10065, "Melisse", 11406, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kräuter", "Kräuter Frische", 10065, "Minze", 11407, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kräuter", "Kräuter Frische", 10065, "Oregano", 11408, False, False, False, False, False, False, False, False, False, False, False, True)
            ' Pfefferminze appears here and as 91064 with the standard flag set. Minze 11407 is a
            ' third row whose Name ends this one, so a case-insensitive Contains match on "minze"
            ' returns all three.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kräuter", "Kräuter Frische", 10065, "Pfefferminze", 11409, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kräuter", "Kräuter Frische", 10065, "Pimpinelle", 11410, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kräuter", "Kräuter Frische", 10065, "Rosmarin", 11411, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kräuter", "Kräuter Frische", 10065, "Salbei", 11412, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kräuter", "Kräuter Frische", 10065, "Schnittknoblauch", 11413, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kräuter", "Kräuter Frische", 10065, "Schnittlauch", 11414, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kräuter", "Kräuter Frische", 10065, "Schnittpetersilie (glatt)", 11415, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kräuter", "Kräuter Frische", 10065, "Schnittpetersilie (kraus)", 11416, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kräuter", "Kräuter Frische", 10065, "Schnittsellerie", 11417, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kräuter", "Kräuter Frische", 10065, "Thymian", 11418, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kräuter", "Kräuter Frische", 10065, "Waldmeister", 11419, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kräuter", "Kräuter Frische", 10065, "Wermut", 11420, False, False, False, False, False, False, False, False, False, False, False, True)
            ' Zitronenmelisse appears here and as 91088 under Kultur Melisse, and Melisse 11406 is
            ' another separate row. A case-insensitive Contains match on "melisse" returns all
            ' three.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kräuter", "Kräuter Frische", 10065, "Zitronenmelisse", 11421, False, False, False, False, False, False, False, False, False, False, False, True)
            ' Kultur Kresse is shared with Gartenkresse 91089, which has OberGruppe Kräuter,
            ' KulturID 0 and no flags. Kapuzinerkresse 11399 and Brunnenkresse 11195 belong to
            ' other Kulturen.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kräuter", "Kresse", 10066, "Kresse", 11422, False, False, False, False, False, False, False, False, False, False, False, True)
            ' Sauerampfer is the one row of the Gemüsebau Gruppe Kräuter with Standard set. It
            ' carries Nmin, NH4N and PKMg but not RA.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Kräuter", "Sauerampfer", 10067, "Sauerampfer", 11423, True, False, False, False, False, False, False, False, True, True, True, False)
            ' The Gemüsebau Mais rows use KulturID 10068. Minimais sets RA alone, while Zuckermais
            ' adds Früh, Herbst and all four analyses.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Mais", "Mais", 10068, "Minimais", 11424, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Mais", "Mais", 10068, "Zuckermais", 11425, True, True, True, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Sonstige", "Sonstige", 10069, "Sonstiges", 11426, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Sprossen and Sprossgemüse are separate Gruppen. Sprossen holds only this RA-only
            ' row, with KulturID 10070.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Sprossen", "Sojasprossen", 10070, "Sojasprossen", 11427, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Sprossgemüse", "Artischocke", 10071, "Artischocke", 11428, True, False, False, False, False, False, False, False, True, True, True, True)
            ' Karde sits under Kultur Artischocke with the same KulturID 10071 but sets RA alone,
            ' while Artischocke carries Standard with all four analyses.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Sprossgemüse", "Artischocke", 10071, "Karde", 11429, False, False, False, False, False, False, False, False, False, False, False, True)
            ' Kultur Fenchel also labels the Arzneifenchel rows 91006 to 91008 under OberGruppe
            ' Kräuter, with KulturID 0. Grouping by Kultur text would mix these vegetable and herb
            ' rows.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Sprossgemüse", "Fenchel", 10072, "Knollenfenchel", 11430, True, True, True, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Sprossgemüse", "Fenchel", 10072, "Knollenfenchel gesät", 11431, True, False, True, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Sprossgemüse", "Sprossgemüse", 10073, "Sonstiges", 11432, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Porree sets Früh, Herbst and ÜberWinter with all four analyses. The gesät row keeps
            ' only Standard, Nmin and NH4N, and Porree kurz sets RA alone, so no flag is True on
            ' all three Porree rows.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Sprossgemüse", "Porree", 10074, "Porree", 11433, True, True, True, False, True, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Sprossgemüse", "Porree", 10074, "Porree gesät", 11434, True, False, False, False, False, False, False, False, True, True, False, False)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Sprossgemüse", "Porree", 10074, "Porree kurz", 11435, False, False, False, False, False, False, False, False, False, False, False, True)
            ' The Rhabarber rows 11436 to 11441 share KulturID 10075 but split into four flag
            ' sets. The plain row has RA, the first-year row has no RA, the three Austrieb rows
            ' have Standard only, and the planting row has PKMg only.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Sprossgemüse", "Rhabarber", 10075, "Rhabarber", 11436, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Sprossgemüse", "Rhabarber", 10075, "Rhabarber 1. Standjahr", 11437, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Standard is True while all four analysis flags are False, the opposite case to
            ' Postelein. Standard does not imply any analysis. This applies to the three Austrieb
            ' rows here and the three Erdbeeren rows 11603 to 11605.
            Add(New DateTime(2018, 5, 16), "Gemüsebau", "Sprossgemüse", "Rhabarber", 10075, "Rhabarber 2. Standjahr Austrieb", 11438, True, False, False, False, False, False, False, False, False, False, False, False)
            Add(New DateTime(2018, 5, 16), "Gemüsebau", "Sprossgemüse", "Rhabarber", 10075, "Rhabarber 3. Standjahr Austrieb", 11439, True, False, False, False, False, False, False, False, False, False, False, False)
            ' Year stages are written "2.", "3." and "ab 4." in Name, as in the Spargel rows. The
            ' stage exists only as Name text.
            Add(New DateTime(2018, 5, 16), "Gemüsebau", "Sprossgemüse", "Rhabarber", 10075, "Rhabarber ab 4. Standjahr Austrieb", 11440, True, False, False, False, False, False, False, False, False, False, False, False)
            ' Only PKMg is True. The "vor Pflanzung" rows for Rhabarber and Spargel, and the
            ' Spargel depth rows, all carry this single flag.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Sprossgemüse", "Rhabarber", 10075, "Rhabarber vor Pflanzung", 11441, False, False, False, False, False, False, False, False, False, False, True, False)
            ' Bleichspargel and Grünspargel set RA alone. No other Spargel row sets RA.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Sprossgemüse", "Spargel", 10076, "Bleichspargel", 11442, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Sprossgemüse", "Spargel", 10076, "Grünspargel", 11443, False, False, False, False, False, False, False, False, False, False, False, True)
            ' Jungpflanzenanzucht Spargel is the only Spargel row with PKMg together with
            ' Standard. It sets Nmin, NH4N and PKMg without RA.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Sprossgemüse", "Spargel", 10076, "Jungpflanzenanzucht Spargel", 11444, True, False, False, False, False, False, False, False, True, True, True, False)
            ' The depth ranges are part of the Name text only. No separate field holds them, and
            ' nothing here parses them.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Sprossgemüse", "Spargel", 10076, "Spargel 0-30 30-60 cm", 11445, False, False, False, False, False, False, False, False, False, False, True, False)
            ' The depth rows differ only in how many ranges their Name lists. Their flags are
            ' identical: PKMg alone.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Sprossgemüse", "Spargel", 10076, "Spargel 0-30 cm", 11446, False, False, False, False, False, False, False, False, False, False, True, False)
            ' The Spargel Standjahr rows set Standard, Nmin and NH4N but not PKMg, so they do not
            ' overlap with the PKMg-only Spargel rows. Pairs differ only by the number at the end
            ' of Name and by Id.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Sprossgemüse", "Spargel", 10076, "Spargel 1. Standjahr 15000", 11447, True, False, False, False, False, False, False, False, True, True, False, False)
            ' The Standjahr Ids run in pairs: stage 1 is 11447 and 11448, stage 2 is 11449 and
            ' 11450, and so on up to "ab 4." with 11453 and 11454. In each pair the lower Id holds
            ' 15000 and the higher one 20000. This pattern exists only in the data; no code
            ' computes an Id from stage and number.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Sprossgemüse", "Spargel", 10076, "Spargel 1. Standjahr 20000", 11448, True, False, False, False, False, False, False, False, True, True, False, False)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Sprossgemüse", "Spargel", 10076, "Spargel 2. Standjahr 15000", 11449, True, False, False, False, False, False, False, False, True, True, False, False)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Sprossgemüse", "Spargel", 10076, "Spargel 2. Standjahr 20000", 11450, True, False, False, False, False, False, False, False, True, True, False, False)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Sprossgemüse", "Spargel", 10076, "Spargel 3. Standjahr 15000", 11451, True, False, False, False, False, False, False, False, True, True, False, False)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Sprossgemüse", "Spargel", 10076, "Spargel 3. Standjahr 20000", 11452, True, False, False, False, False, False, False, False, True, True, False, False)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Sprossgemüse", "Spargel", 10076, "Spargel ab 4. Standjahr 15000", 11453, True, False, False, False, False, False, False, False, True, True, False, False)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Sprossgemüse", "Spargel", 10076, "Spargel ab 4. Standjahr 20000", 11454, True, False, False, False, False, False, False, False, True, True, False, False)
            ' The three vor Pflanzung Spargel rows list one, two or three depth ranges. Together
            ' with 11445 and 11446 they make five PKMg-only Spargel rows.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Sprossgemüse", "Spargel", 10076, "Spargel vor Pflanzung 0-30 30-60 60-90 cm", 11455, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Sprossgemüse", "Spargel", 10076, "Spargel vor Pflanzung 0-30 30-60 cm", 11456, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Sprossgemüse", "Spargel", 10076, "Spargel vor Pflanzung 0-30 cm", 11457, False, False, False, False, False, False, False, False, False, False, True, False)
            ' Stangensellerie has its own Kultur and KulturID 10077 and is not grouped with the
            ' Sellerie rows 11487 to 11490 under 10088.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Sprossgemüse", "Stangensellerie", 10077, "Stangensellerie", 11458, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Wurzel-Knollengemüse", 10078, "Sonstiges", 11459, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Kohlrübe", 10079, "Steckrübe", 11460, True, False, False, False, False, False, False, False, True, True, True, True)
            ' This Name contains a slash with a space on each side, unlike "Dost/Oregano" 11397.
            ' Exact matches must keep that spacing.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Kohlrübe", 10079, "Unterkohlrabi / Erdkohlrabi", 11461, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Meerrettich", 10080, "Meerrettich", 11462, True, False, False, False, False, False, False, False, True, True, True, True)
            ' The Möhren rows 11463 to 11469 share KulturID 10081. Babymöhre, Beta Sweet and
            ' Bundmöhre set Früh and Herbst with RA. Waschmöhre adds ÜberWinter. Industriemöhre
            ' drops Früh, Herbst and RA. Möhren and Snack Möhren set RA alone.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Möhren", 10081, "Babymöhre", 11463, True, True, True, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Möhren", 10081, "Beta Sweet", 11464, True, True, True, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Möhren", 10081, "Bundmöhre", 11465, True, True, True, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Möhren", 10081, "Industriemöhre", 11466, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Möhren", 10081, "Möhren", 11467, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Möhren", 10081, "Snack Möhren", 11468, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Möhren", 10081, "Waschmöhre", 11469, True, True, True, False, True, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Pastinake", 10082, "Pastinake", 11470, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Petersilienwurzel", 10083, "Petersilienwurzel", 11471, True, False, False, False, False, False, False, False, True, True, True, True)
            ' Radies and Eiszapfen share KulturID 10084 and identical flags: Standard, Früh,
            ' Herbst and all four analyses. Only Name and Id differ.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Radies", 10084, "Eiszapfen", 11472, True, True, True, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Radies", 10084, "Radies", 11473, True, True, True, False, False, False, False, False, True, True, True, True)
            ' A prefix match on "Rettich" returns 11475 to 11480 but not Bundrettich Rot 11474 or
            ' Schwarzer Rettich 11481. Of those six, only 11475 and 11476 carry Standard; the last
            ' four set RA alone.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Rettich", 10085, "Bundrettich Rot", 11474, True, True, True, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Rettich", 10085, "Rettich Deutscher ", 11475, True, True, True, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Rettich", 10085, "Rettich Japanischer Hybrid", 11476, True, True, True, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Rettich", 10085, "Rettich Japanischer Hybrid kurz", 11477, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Rettich", 10085, "Rettich Mix", 11478, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Rettich", 10085, "Rettich Rot", 11479, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Rettich", 10085, "Rettich Weiß", 11480, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Rettich", 10085, "Schwarzer Rettich", 11481, True, False, False, False, False, False, False, False, True, True, True, True)
            ' The Rote Bete rows under KulturID 10086 carry three flag sets: the plain row without
            ' RA, Bund with RA, and the gedämpft and roh rows with RA alone.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Rote Bete", 10086, "Rote Bete", 11482, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Rote Bete", 10086, "Rote Bete Bund", 11483, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Rote Bete", 10086, "Rote Bete gedämpft", 11484, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Rote Bete", 10086, "Rote Bete roh", 11485, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Schwarzwurzel", 10087, "Schwarzwurzel", 11486, True, False, False, False, False, False, False, False, True, True, True, True)
            ' Bundsellerie sets Früh without Herbst, while Knollensellerie sets both. Each has a
            ' "(nur Knolle)" companion that sets RA alone.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Sellerie", 10088, "Bundsellerie", 11487, True, True, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Sellerie", 10088, "Bundsellerie (nur Knolle)", 11488, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Sellerie", 10088, "Knollensellerie", 11489, True, True, True, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Sellerie", 10088, "Knollensellerie (nur Knolle)", 11490, False, False, False, False, False, False, False, False, False, False, False, True)
            ' The five Speiserübe rows 11491 to 11495 carry identical flags, Standard with all
            ' four analyses, so Name and Id are their only differences.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Speiserübe", 10089, "Herbstrübe", 11491, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Speiserübe", 10089, "Mairüben", 11492, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Speiserübe", 10089, "Stoppelrübe", 11493, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Speiserübe", 10089, "Teltower Rübchen", 11494, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Speiserübe", 10089, "Weiße Rübe", 11495, True, False, False, False, False, False, False, False, True, True, True, True)
            ' Süßkartoffel is not grouped with the Kartoffel rows: its Kultur is Süßkartoffel and
            ' its KulturID 10090, against Kartoffel's 10013 under Ackerbau.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Süßkartoffel", 10090, "Süßkartoffel", 11496, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Topinambur", 10091, "Topinambur", 11497, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Wurzel-Knollengemüse", "Weißer Meerkohl", 10092, "Weißer Meerkohl", 11498, False, False, False, False, False, False, False, False, False, False, False, True)
            ' The ten Zuchtpilze rows 11499 to 11508 all set RA alone under KulturID 10093. One of
            ' them is named Pilze, like its Kultur.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Zuchtpilze", "Pilze", 10093, "Austernsaitlinge", 11499, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Zuchtpilze", "Pilze", 10093, "Braunkappen", 11500, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Zuchtpilze", "Pilze", 10093, "Champignons braun", 11501, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Zuchtpilze", "Pilze", 10093, "Champignons weiß", 11502, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Zuchtpilze", "Pilze", 10093, "Kastanienseitlinge", 11503, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Zuchtpilze", "Pilze", 10093, "Morcheln", 11504, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Zuchtpilze", "Pilze", 10093, "Pfifferlinge", 11505, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Zuchtpilze", "Pilze", 10093, "Pilze", 11506, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Zuchtpilze", "Pilze", 10093, "Shii Take", 11507, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Zuchtpilze", "Pilze", 10093, "Steinpilz", 11508, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Zwiebelgemüse", "Zwiebelgemüse", 10094, "Sonstiges", 11509, True, False, False, False, False, False, False, False, True, True, True, False)
            ' ÜberWinter is True together with Früh. Winterheckenzwiebel 11520 and Winterzwiebel
            ' 11521 set ÜberWinter without Früh.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Zwiebelgemüse", "Zwiebel", 10095, "Bundzwiebel", 11510, True, True, False, False, True, False, False, False, True, True, True, True)
            ' The Zwiebel rows 11510 to 11521, twelve under KulturID 10095, cover Knoblauch and
            ' Schalotten as well as onions. Kultur, not Name, gathers them. Gemüsezwiebel and the
            ' three Speisezwiebel rows set RA alone.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Zwiebelgemüse", "Zwiebel", 10095, "Gemüsezwiebel", 11511, False, False, False, False, False, False, False, False, False, False, False, True)
            ' Knoblauch, Knoblauch frisch and Schalotten carry identical flags: Standard with all
            ' four analyses.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Zwiebelgemüse", "Zwiebel", 10095, "Knoblauch", 11512, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Zwiebelgemüse", "Zwiebel", 10095, "Knoblauch frisch", 11513, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Zwiebelgemüse", "Zwiebel", 10095, "Schalotten", 11514, True, False, False, False, False, False, False, False, True, True, True, True)
            ' Sommerzwiebel is the only row outside Kopfkohl that sets the three growth-speed
            ' flags.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Zwiebelgemüse", "Zwiebel", 10095, "Sommerzwiebel", 11515, True, True, True, False, False, True, True, True, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Zwiebelgemüse", "Zwiebel", 10095, "Speisezwiebel gelb", 11516, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Zwiebelgemüse", "Zwiebel", 10095, "Speisezwiebel rot", 11517, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Zwiebelgemüse", "Zwiebel", 10095, "Speisezwiebel weiß", 11518, False, False, False, False, False, False, False, False, False, False, False, True)
            ' Steckzwiebel carries Standard with Nmin, NH4N and PKMg, but no sampling option and
            ' no RA.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Zwiebelgemüse", "Zwiebel", 10095, "Steckzwiebel", 11519, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Zwiebelgemüse", "Zwiebel", 10095, "Winterheckenzwiebel", 11520, True, False, False, False, True, False, False, False, True, True, True, True)
            ' Winterzwiebel keeps ÜberWinter, Nmin and NH4N but drops the PKMg and RA that
            ' Winterheckenzwiebel on the row above sets.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Zwiebelgemüse", "Zwiebel", 10095, "Winterzwiebel", 11521, True, False, False, False, True, False, False, False, True, True, False, False)
            ' OberGruppe "Kräuter" starts here. It differs from Gruppe "Kräuter" under Gemüsebau.
            ' "Dill" now exists as 11396, 11522 and 91030, each with different flags.
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Dill", 10096, "Dill", 11522, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Dill Industrie carries exactly the flags of Dill 11522. The Industrie suffix changes
            ' nothing else here, unlike on the Kopfkohl Industrie rows.
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Dill", 10096, "Dill Industrie", 11523, True, False, False, False, False, False, False, False, True, True, True, False)
            ' The Petersilie rows under KulturID 10097 set Standard, Nmin, NH4N and PKMg, and none
            ' of them sets RA. The two "bis 1. Schnitt" rows add Früh, and the gesät one also adds
            ' ÜberWinter, which is the only difference between those two.
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Petersilie", 10097, "Petersilie gepflanzt bis 1. Schnitt", 11524, True, True, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Petersilie", 10097, "Petersilie gesät bis 1. Schnitt", 11525, True, True, False, False, True, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Petersilie", 10097, "Petersilie Industrie", 11526, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Petersilie", 10097, "Petersilie nach einem Schnitt", 11527, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Only PKMg is True. The other Schnittlauch rows set Standard, Nmin and NH4N without
            ' PKMg.
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Schnittlauch", 10098, "Schnittlauch", 11528, False, False, False, False, False, False, False, False, False, False, True, False)
            ' The four Schnittlauch rows 11529 to 11532 carry identical flags. Schnittlauch 11414
            ' under Gemüsebau sets RA alone, so the Name "Schnittlauch" matches 11414 and 11528,
            ' whose flags do not overlap.
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Schnittlauch", 10098, "Schnittlauch für Treiberei", 11529, True, False, False, False, False, False, False, False, True, True, False, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Schnittlauch", 10098, "Schnittlauch gepflanzt bis 1. Schnitt", 11530, True, False, False, False, False, False, False, False, True, True, False, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Schnittlauch", 10098, "Schnittlauch nach einem Schnitt", 11531, True, False, False, False, False, False, False, False, True, True, False, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Schnittlauch", 10098, "Schnittlauch gesät bis 1. Schnitt", 11532, True, False, False, False, False, False, False, False, True, True, False, False)
            ' The Beeren und Kleinobst rows 11533 to 11552 share KulturID 10099. Beerenobst and
            ' Beerenobst Neuanlage set Standard with Nmin, NH4N and PKMg and no RA, while most
            ' named berries add RA.
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Beeren und Kleinobst", 10099, "Beerenobst", 11533, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Beeren und Kleinobst", 10099, "Beerenobst Neuanlage", 11534, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Boysenbeeren is the one row of KulturID 10099 without Standard; it sets RA alone.
            ' Loganbeeren 11547 and Brombeere 11536 carry the full set.
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Beeren und Kleinobst", 10099, "Boysenbeeren", 11535, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Beeren und Kleinobst", 10099, "Brombeere", 11536, True, False, False, False, False, False, False, False, True, True, True, True)
            ' Erdbeeren is the only Obstbau row with Früh. The three later Erdbeeren rows 11603 to
            ' 11605 sit in the same Kultur with KulturID 0 and set Standard only, so a prefix
            ' match on "Erdbeeren" returns four rows with two KulturIDs.
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Beeren und Kleinobst", 10099, "Erdbeeren", 11537, True, True, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Beeren und Kleinobst", 10099, "Hagebutte", 11538, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Beeren und Kleinobst", 10099, "Heidelbeeren", 11539, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Beeren und Kleinobst", 10099, "Himbeeren", 11540, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Beeren und Kleinobst", 10099, "Holunder", 11541, True, False, False, False, False, False, False, False, True, True, True, True)
            ' Plain Johannisbeere leaves RA False, while the rot, schwarz and weiß rows set it. A
            ' prefix match on "Johannisbeere" returns all four.
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Beeren und Kleinobst", 10099, "Johannisbeere", 11542, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Beeren und Kleinobst", 10099, "Johannisbeere rot", 11543, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Beeren und Kleinobst", 10099, "Johannisbeere schwarz", 11544, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Beeren und Kleinobst", 10099, "Johannisbeere weiß", 11545, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Beeren und Kleinobst", 10099, "Kiwibeere", 11546, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Beeren und Kleinobst", 10099, "Loganbeeren", 11547, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Beeren und Kleinobst", 10099, "Maulbeere", 11548, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Beeren und Kleinobst", 10099, "Preiselbeeren", 11549, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Beeren und Kleinobst", 10099, "Sanddorn", 11550, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Beeren und Kleinobst", 10099, "Speierling", 11551, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Beeren und Kleinobst", 10099, "Stachelbeeren", 11552, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Feige", 10100, "Feige", 11553, False, False, False, False, False, False, False, False, False, False, False, True)
            ' The Kernobst rows 11554 to 11558, under KulturID 10101, set Standard with all four
            ' analyses, except the row named Kernobst, which leaves RA False. This Name starts
            ' with Ä, which sorts after Z in an ordinal comparison.
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Kernobst", 10101, "Äpfel", 11554, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Kernobst", 10101, "Birnen", 11555, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Kernobst", 10101, "Kernobst", 11556, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Kernobst", 10101, "Mispeln", 11557, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Kernobst", 10101, "Quitte", 11558, True, False, False, False, False, False, False, False, True, True, True, True)
            ' Kiwi has its own Kultur and KulturID 10102, while Kiwibeere 11546 belongs to Beeren
            ' und Kleinobst. A prefix match on "Kiwi" returns both.
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Kiwi", 10102, "Kiwi", 11559, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Obst", 10103, "Sonstiges", 11560, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Obst Neuanlage has KulturID 10104, and its Name equals its Kultur. Beerenobst
            ' Neuanlage 11534 is a separate row under 10099 with the same flags.
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Obst Neuanlage", 10104, "Obst Neuanlage", 11561, True, False, False, False, False, False, False, False, True, True, True, False)
            ' The four Reben rows 11562 to 11565 carry identical flags: Standard with Nmin, NH4N
            ' and PKMg, and no RA.
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Reben", 10105, "Reben", 11562, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Reben vor Pflanzung carries Standard with Nmin, NH4N and PKMg, unlike the vor
            ' Pflanzung rows of Rhabarber and Spargel, which set PKMg alone. The text "vor
            ' Pflanzung" in Name does not determine flags.
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Reben", 10105, "Reben vor Pflanzung", 11563, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Reben", 10105, "Rebschule", 11564, True, False, False, False, False, False, False, False, True, True, True, False)
            ' This Tafeltrauben row is under Kultur Reben, KulturID 10105. The coloured
            ' Tafeltrauben rows 11581 to 11583 are under Kultur Trauben, 10108, and set RA alone.
            ' A prefix match on "Tafeltrauben" returns four rows from two Kulturen.
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Reben", 10105, "Tafeltrauben", 11565, True, False, False, False, False, False, False, False, True, True, True, False)
            ' The Steinobst rows 11566 to 11577 are twelve under KulturID 10106. The three
            ' Pflaumen rows and Zwetschgen set RA alone. Aprikosen, the two Kirschen, Mirabelle,
            ' Nektarinen, Pfirsich and Renekloden set Standard with all four analyses. The row
            ' named Steinobst leaves RA False.
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Steinobst", 10106, "Aprikosen", 11566, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Steinobst", 10106, "Kirschen Sauer", 11567, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Steinobst", 10106, "Kirschen Süß", 11568, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Steinobst", 10106, "Mirabelle", 11569, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Steinobst", 10106, "Nektarinen", 11570, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Steinobst", 10106, "Pfirsich", 11571, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Steinobst", 10106, "Pflaumen blau", 11572, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Steinobst", 10106, "Pflaumen gelb", 11573, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Steinobst", 10106, "Pflaumen rot", 11574, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Steinobst", 10106, "Renekloden", 11575, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Steinobst", 10106, "Steinobst", 11576, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Steinobst", 10106, "Zwetschgen", 11577, False, False, False, False, False, False, False, False, False, False, False, True)
            ' The two Streuobstwiese rows differ only by Extensiv and Intensiv in Name and by Id.
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Streuobstwiese", 10107, "Streuobstwiese Extensiv", 11578, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Streuobstwiese", 10107, "Streuobstwiese Intensiv", 11579, True, False, False, False, False, False, False, False, True, True, True, False)
            ' PKMg is False while RA is True, unlike most Obstbau rows, where both are True. The
            ' Name ends in a space.
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Trauben", 10108, "Keltertrauben ", 11580, True, False, False, False, False, False, False, False, True, True, False, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Trauben", 10108, "Tafeltrauben blau", 11581, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Trauben", 10108, "Tafeltrauben rot", 11582, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Obst", "Trauben", 10108, "Tafeltrauben weiß", 11583, False, False, False, False, False, False, False, False, False, False, False, True)
            ' The twelve Schalenfrüchte rows 11584 to 11595 all set RA alone under KulturID 10109.
            ' The catch-all 11596 uses a separate Kultur and KulturID 10110 with the same flags.
            Add(New DateTime(2017, 4, 19), "Obstbau", "Schalenfrüchte", "Schalenfrüchte", 10109, "Erdnüsse", 11584, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Schalenfrüchte", "Schalenfrüchte", 10109, "Esskastanien (Maronen)", 11585, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Schalenfrüchte", "Schalenfrüchte", 10109, "Haselnüsse", 11586, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Schalenfrüchte", "Schalenfrüchte", 10109, "Kaschunüsse (Cashewnüsse)", 11587, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Schalenfrüchte", "Schalenfrüchte", 10109, "Kokosnüsse", 11588, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Schalenfrüchte", "Schalenfrüchte", 10109, "Macadamia", 11589, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Schalenfrüchte", "Schalenfrüchte", 10109, "Mandeln", 11590, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Schalenfrüchte", "Schalenfrüchte", 10109, "Paranüsse", 11591, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Schalenfrüchte", "Schalenfrüchte", 10109, "Pecan-Nüsse", 11592, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Schalenfrüchte", "Schalenfrüchte", 10109, "Pinienkerne", 11593, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Schalenfrüchte", "Schalenfrüchte", 10109, "Pistazien", 11594, False, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2017, 4, 19), "Obstbau", "Schalenfrüchte", "Schalenfrüchte", 10109, "Walnüsse", 11595, False, False, False, False, False, False, False, False, False, False, False, True)
            ' Name equals Kultur here, including the lower-case first letter, the parentheses and
            ' the slash.
            Add(New DateTime(2017, 4, 19), "Obstbau", "Schalenfrüchte", "übrige Schalenfrüchte (mit/ohne Schalen)", 10110, "übrige Schalenfrüchte (mit/ohne Schalen)", 11596, False, False, False, False, False, False, False, False, False, False, False, True)
            ' OberGruppe "Valnonia" shares KulturID 10069 with the Gemüsebau "Sonstiges" row, Id
            ' 11426. KulturID alone does not determine OberGruppe or Gruppe.
            Add(New DateTime(2018, 4, 12), "Valnonia", "Sonstige", "Sonstige", 10069, "Radieschenblätter", 11597, False, False, False, False, False, False, False, False, False, False, False, True)
            ' The Kürbis rows resume after the Valnonia row. Id 11600 follows 11598 and 11599,
            ' which were added far above, and 11601 is added much later, so insertion order does
            ' not follow Id here.
            Add(New DateTime(2018, 4, 12), "Gemüsebau", "Fruchtgemüse", "Kürbis", 10043, "Kürbis Gem Squash", 11600, True, False, False, False, False, False, False, False, True, True, True, True)
            ' Ids 11279 and 11280 fall between 11278 and 11285 by number, yet they are added after
            ' every Obstbau row.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Kürbis", 10043, "Kürbis Halloween", 11279, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Kürbis", 10043, "Kürbis Hokkaido", 11280, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2019, 8, 21), "Gemüsebau", "Fruchtgemüse", "Kürbis", 10043, "Kürbis Mikrowellenkürbis", 11614, True, False, False, False, False, False, False, False, True, True, True, True)

            ' From here on most rows pass 0 as KulturID. This row has Kultur "Feldsalat" like Id
            ' 11202, which carries KulturID 10030. Grouping by KulturID puts the two in different
            ' groups, while grouping by Kultur puts them together. Rows after this that name a
            ' Kultur from the first block can carry its nonzero id again: the trailing Kürbis rows
            ' use 10043.
            Add(New DateTime(2018, 5, 13), "Gemüsebau", "Blattgemüse", "Feldsalat", 0, "Feldsalat großblätterig", 11602, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2018, 5, 11), "Obstbau", "Obst", "Beeren und Kleinobst", 0, "Erdbeeren Frühjahr", 11603, True, False, False, False, False, False, False, False, False, False, False, False)
            Add(New DateTime(2018, 5, 11), "Obstbau", "Obst", "Beeren und Kleinobst", 0, "Erdbeeren nach Ernte", 11604, True, False, False, False, False, False, False, False, False, False, False, False)
            Add(New DateTime(2018, 5, 11), "Obstbau", "Obst", "Beeren und Kleinobst", 0, "Erdbeeren Pflanzung", 11605, True, False, False, False, False, False, False, False, False, False, False, False)
            ' OberGruppe "Valnonia" again, with KulturID 0 this time, while the Valnonia row 11597 uses
            ' 10069.
            Add(New DateTime(2017, 4, 19), "Valnonia", "Sonstige", "Sonstige", 0, "Kartoffellaub", 11606, False, False, False, False, False, False, False, False, False, False, False, True)
            ' Nmin, NH4N and RA are True without Standard, the same independence of Standard as
            ' Postelein.
            Add(New DateTime(2017, 4, 19), "Valnonia", "Sonstige", "Sonstige", 0, "Laub von Bundmöhren", 11607, False, False, False, False, False, False, False, False, True, True, False, True)
            ' Kerbelrübe is the single row of its Kultur and carries KulturID 0. Every other
            ' Wurzel-Knollengemüse Kultur above has a nonzero KulturID.
            Add(New DateTime(2017, 10, 24), "Gemüsebau", "Wurzel-Knollengemüse", "Kerbelrübe", 0, "Kerbelrübe", 11608, True, False, False, False, False, False, False, False, True, True, True, True)
            ' Baby Leaf mix repeats the flags of the Blattgemüse Baby Leaf rows 11191 to 11194 but
            ' carries KulturID 0 instead of 10026.
            Add(New DateTime(2017, 8, 14), "Gemüsebau", "Blattgemüse", "Baby Leaf", 0, "Baby Leaf mix", 11609, True, False, False, False, False, False, False, False, True, True, True, True)
            ' This is the one Gemüsebau row with Gruppe Körnerleguminosen. Sojabohne 11156 carries
            ' the same Gruppe and Kultur under Ackerbau, with KulturID 10016 and no RA, while this
            ' row also sets RA.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Körnerleguminosen", "Bohne", 0, "Sojabohne grün", 11610, True, False, False, False, False, False, False, False, True, True, True, True)
            ' From here the rows run in alphabetical order of Name, not Id order. Ids in the
            ' 90000s (OberGruppe Ackerbau, Futterpflanzen and Wildpflanze) interleave with ids in
            ' the 91000s (OberGruppe Kräuter). For example, Ackerbohne 90006 is followed by
            ' Ackerschachtelhalm Kraut 91001.
            Add(New DateTime(2018, 5, 19), "Ackerbau", "Futterpflanzen", "Wiese", 0, "1 Schnittnutzung", 90001, False, False, False, False, False, False, False, False, False, False, False, False)
            ' The five Wiese rows differ only in the leading digit of Name and in Id. "1
            ' Schnittnutzung" is singular and the others are plural, so code that builds these
            ' Names from a count needs that case.
            Add(New DateTime(2018, 5, 19), "Ackerbau", "Futterpflanzen", "Wiese", 0, "2 Schnittnutzungen", 90002, False, False, False, False, False, False, False, False, False, False, False, False)
            Add(New DateTime(2018, 5, 19), "Ackerbau", "Futterpflanzen", "Wiese", 0, "3 Schnittnutzungen", 90003, False, False, False, False, False, False, False, False, False, False, False, False)
            Add(New DateTime(2018, 5, 19), "Ackerbau", "Futterpflanzen", "Wiese", 0, "4 Schnittnutzungen", 90004, False, False, False, False, False, False, False, False, False, False, False, False)
            Add(New DateTime(2018, 5, 19), "Ackerbau", "Futterpflanzen", "Wiese", 0, "5 Schnittnutzungen", 90005, False, False, False, False, False, False, False, False, False, False, False, False)
            ' Ten Futterleguminosen rows, all with KulturID 0, carry Standard with Nmin, NH4N and
            ' PKMg: 90006, 90007, 90009, 90011, 90016, 90017, 90026, 90027, 90035 and 90036.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Futterpflanzen", "Futterleguminosen", 0, "Ackerbohne", 90006, True, False, False, False, False, False, False, False, True, True, True, False)
            ' This Kräuter row has no companion row with Standard. Its Kultur equals its Name, and
            ' it sets PKMg alone.
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Ackerschachtelhalm Kraut", 0, "Ackerschachtelhalm Kraut", 91001, False, False, False, False, False, False, False, False, False, False, True, False)
            ' Many Kräuter Kulturen have a base row and part rows. The base row, here Alant, sets
            ' Standard with Nmin and NH4N and usually PKMg. Each part row, such as Alant Kraut and
            ' Alant Wurzeln, sets PKMg alone. Some Kulturen, such as Malve and Ringelblume, have
            ' parts but no base row.
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Alant", 0, "Alant", 91002, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Alant", 0, "Alant Kraut", 91003, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Alant", 0, "Alant Wurzeln", 91004, False, False, False, False, False, False, False, False, False, False, True, False)
            ' This Futterleguminosen row sits among the Kräuter rows because the rows here follow
            ' Name order. The Name is stored exactly as written.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Futterpflanzen", "Futterleguminosen", 0, "Alexandtrinerklee", 90007, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Among the Ids in the 91000s, Anis is one of six rows that have Standard but not
            ' PKMg. The others are Basilikum 91012, Johanniskraut 91091, Kornblume 91044, Kräuter
            ' 91048 and Schafgarbe 91070. Anis has no part rows.
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Anis", 0, "Anis", 91005, True, False, False, False, False, False, False, False, True, True, False, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Fenchel", 0, "Arzneifenchel", 91006, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Fenchel", 0, "Arzneifenchel Früchte", 91007, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Fenchel", 0, "Arzneifenchel Kraut", 91008, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Baldrian", 0, "Baldrian", 91009, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Baldrian", 0, "Baldrian Kraut", 91010, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Baldrian", 0, "Baldrian Wurzeln", 91011, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Basilikum", 0, "Basilikum", 91012, True, False, False, False, False, False, False, False, True, True, False, False)
            ' Gruppe "Gewürzkräuter" with Kultur "Kräuter getrocknet", residue only. Beifuß also
            ' exists as 11390.
            Add(New DateTime(2017, 4, 19), "Kräuter", "Gewürzkräuter", "Kräuter getrocknet", 0, "Beifuß", 91013, False, False, False, False, False, False, False, False, False, False, False, True)
            ' Beinwell is a base row without part rows. Like Bohnenkraut, Borretsch and Kerbel
            ' below, it carries Standard, Nmin, NH4N and PKMg.
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Beinwell", 0, "Beinwell", 91014, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Bergarnika", 0, "Bergarnika", 91015, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Bergarnika", 0, "Bergarnika Blüten", 91016, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Bergarnika", 0, "Bergarnika Wurzeln", 91017, False, False, False, False, False, False, False, False, False, False, True, False)
            ' Part Names keep the form "Bibernelle Kleine- Kraut", with a hyphen followed by a
            ' space. This form recurs on the Brennessel and Malve rows and must be matched
            ' exactly.
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Bibernelle", 0, "Bibernelle", 91018, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Bibernelle", 0, "Bibernelle Kleine- Kraut", 91019, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Bibernelle", 0, "Bibernelle Kleine- Wurzeln", 91020, False, False, False, False, False, False, False, False, False, False, True, False)
            ' Part rows name the harvested part, such as Kraut, Wurzeln, Blüten, Samen, Früchte or
            ' Blühendes Kraut. The part exists only in Name; no field records it.
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Bockshornklee", 0, "Bockshornklee", 91021, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Bockshornklee", 0, "Bockshornklee Kraut", 91022, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Bockshornklee", 0, "Bockshornklee Samen", 91023, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Bohnenkraut", 0, "Bohnenkraut", 91024, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Borretsch", 0, "Borretsch", 91025, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Kultur Brennessel holds a base row and two parts for "Große-", and one part for
            ' "Kleine-" with no base row. A prefix match on "Brennessel Große-" returns three
            ' rows.
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Brennessel", 0, "Brennessel Große-", 91026, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Brennessel", 0, "Brennessel Große- nicht blühendes Kraut", 91027, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Brennessel", 0, "Brennessel Große- Wurzeln", 91028, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Brennessel", 0, "Brennessel Kleine- Blühendes Kraut", 91029, False, False, False, False, False, False, False, False, False, False, True, False)
            ' CCM is a Futtermais row with the standard set and KulturID 0. The only other row in
            ' Kultur Futtermais is Silomais (TM) 90018.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Futterpflanzen", "Futtermais", 0, "CCM", 90008, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Gewürzkräuter", "Kräuter getrocknet", 0, "Dill", 91030, False, False, False, False, False, False, False, False, False, False, False, True)
            ' Dost sets PKMg alone, like a part row, but its Name has no part suffix and no base
            ' row exists. Name and Kultur are both Dost.
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Dost", 0, "Dost", 91031, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Eibisch", 0, "Eibisch", 91032, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Eibisch", 0, "Eibisch Kraut", 91033, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Eibisch", 0, "Eibisch Wurzeln", 91034, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Engelwurz", 0, "Engelwurz", 91035, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Engelwurz", 0, "Engelwurz Kraut", 91036, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Engelwurz", 0, "Engelwurz Wurzeln", 91037, False, False, False, False, False, False, False, False, False, False, True, False)
            ' Erbsen  Grünmasse, Lupine  Grünmasse and Wicke  Grünmasse have two spaces before
            ' Grünmasse, while the Futterhafer, Futterkohl, Futterraps and Futterroggen Grünmasse
            ' rows have one. A suffix match on " Grünmasse" still finds all seven.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Futterpflanzen", "Futterleguminosen", 0, "Erbsen  Grünmasse", 90009, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Estragon Kraut has no base row under OberGruppe Kräuter. Estragon 11398 under
            ' Gemüsebau sets RA alone and has Kultur "Kräuter Frische", so no grouping field joins
            ' the two.
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Estragon", 0, "Estragon Kraut", 91038, False, False, False, False, False, False, False, False, False, False, True, False)
            ' Ids in the 90000s are not in insertion order. Feldfutter 90033 and Feldfuttergras
            ' 90034 come shortly after 90009, and Futtererbsen 90027 through Futterraps 90032 come
            ' before Futterroggen 90010, because the rows follow Name order.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Futterpflanzen", "Feldfutter", 0, "Feldfutter", 90033, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Feldfuttergras ohne Klee and Weidelgras 90025 share Kultur Feldfuttergras and the
            ' standard flag set.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Futterpflanzen", "Feldfuttergras", 0, "Feldfuttergras ohne Klee", 90034, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Futterpflanzen", "Futterleguminosen", 0, "Futtererbsen", 90027, True, False, False, False, False, False, False, False, True, True, True, False)
            ' The Futtergetreide rows 90028, 90029, 90010 and 90037 all carry the standard set
            ' with KulturID 0. Futtergerste and Sommerfuttergerste share no Gruppe, Kultur or
            ' KulturID with the Gerste rows 11126 to 11130.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Futterpflanzen", "Futtergetreide", 0, "Futtergerste", 90028, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Futterpflanzen", "Futtergetreide", 0, "Futterhafer Grünmasse", 90029, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Futterpflanzen", "Futterkohl", 0, "Futterkohl Grünmasse", 90030, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Futterpflanzen", "Futtermassenrüben", 0, "Futtermassenrüben", 90031, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Futterpflanzen", "Futterraps", 0, "Futterraps Grünmasse", 90032, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Futterpflanzen", "Futtergetreide", 0, "Futterroggen Grünmasse", 90010, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2018, 5, 23), "Kräuter", "Kräuter", "Kresse", 0, "Gartenkresse", 91089, False, False, False, False, False, False, False, False, False, False, False, False)
            ' This Name spells "Blühhorizont" with "hh", while Schafgarbe Blühorizont 91071 has a
            ' single "h". A Contains match on either spelling finds one of the two rows, not both.
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Goldrute", 0, "Goldrute Blühhorizont", 91090, False, False, False, False, False, False, False, False, False, False, True, False)
            ' Ids 91089 to 91092 sit between Estragon Kraut 91038 and Kamille 91039 because the
            ' rows follow Name order. The highest Id in the table, 91092, is added here, not last.
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Johanniskraut", 0, "Johanniskraut", 91091, True, False, False, False, False, False, False, False, True, True, False, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Johanniskraut", 0, "Johanniskraut Blühendes Kraut", 91092, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Kamille", 0, "Kamille", 91039, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Kamille", 0, "Kamille Blüten", 91040, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Kamille", 0, "Kamille Kraut", 91041, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Kerbel", 0, "Kerbel", 91042, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Futterpflanzen", "Futterleguminosen", 0, "Kleegras 50% Klee", 90011, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Koriander", 0, "Koriander", 91043, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Kornblume has three part rows: Blühendes Kraut, Blüten and Kraut. Its base row sets
            ' Standard, Nmin and NH4N without PKMg, so a filter on PKMg returns the three parts
            ' but not the base.
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Kornblume", 0, "Kornblume", 91044, True, False, False, False, False, False, False, False, True, True, False, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Kornblume", 0, "Kornblume Blühendes Kraut", 91045, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Kornblume", 0, "Kornblume Blüten", 91046, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Kornblume", 0, "Kornblume Kraut", 91047, False, False, False, False, False, False, False, False, False, False, True, False)
            ' Here OberGruppe, Gruppe, Kultur and Name are all "Kräuter". Comparing any one of
            ' these fields against that text matches this row, and matches on Gruppe or OberGruppe
            ' also return many other rows.
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Kräuter", 0, "Kräuter", 91048, True, False, False, False, False, False, False, False, True, True, False, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Kümmel", 0, "Kümmel", 91049, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Kümmel", 0, "Kümmel Früchte", 91050, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Kümmel", 0, "Kümmel Kraut", 91051, False, False, False, False, False, False, False, False, False, False, True, False)
            ' Liebstöckel 91052 carries the standard set, while Liebstöckel 11403 under Gemüsebau
            ' sets RA alone. An exact Name match finds both.
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Liebstöckel", 0, "Liebstöckel", 91052, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Liebstöckel", 0, "Liebstöckel nicht blühendes Kraut", 91053, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Liebstöckel", 0, "Liebstöckel Wurzeln", 91054, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Futterpflanzen", "Futterleguminosen", 0, "Lupine  Grünmasse", 90035, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Futterpflanzen", "Futterleguminosen", 0, "Luzerne", 90036, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Kultur Weide holds ten rows with three flag sets. PKMg alone is set on 90012, 90013,
            ' 90020, 90021, 90022 and 90024. No flag is set on 90014, 90015 and 90023. Weide 90019
            ' sets Standard with Nmin and NH4N.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Futterpflanzen", "Weide", 0, "Mähweide 1 Schnitt + Nachweide", 90012, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Futterpflanzen", "Weide", 0, "Mähweide 2 Schnitt + Beweidung", 90013, False, False, False, False, False, False, False, False, False, False, True, False)
            ' All flags are False, like the Wiese rows. "20 %" is Name text only.
            Add(New DateTime(2018, 5, 19), "Ackerbau", "Futterpflanzen", "Weide", 0, "Mähweide extensiv 20 % Weide", 90014, False, False, False, False, False, False, False, False, False, False, False, False)
            Add(New DateTime(2018, 5, 19), "Ackerbau", "Futterpflanzen", "Weide", 0, "Mähweide intensiv 20 % Weide", 90015, False, False, False, False, False, False, False, False, False, False, False, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Majoran", 0, "Majoran", 91055, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Malve and Ringelblume have three part rows each and no base row, so no row in these
            ' Kulturen carries Standard or Nmin.
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Malve", 0, "Malve Blaue- Blühendes Kraut", 91056, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Malve", 0, "Malve Blaue- Blüten", 91057, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Malve", 0, "Malve Blaue- Kraut", 91058, False, False, False, False, False, False, False, False, False, False, True, False)
            ' Muskateller Salbei, Mutterkraut, Schabzigerklee and Schöllkraut each consist of a
            ' single Blühendes Kraut row with PKMg alone.
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Muskateller Salbei", 0, "Muskateller Salbei Blühendes Kraut", 91059, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Mutterkraut", 0, "Mutterkraut Blühendes Kraut", 91060, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Nachtkerze", 0, "Nachtkerze", 91061, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Nachtkerze", 0, "Nachtkerze Kraut", 91062, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Nachtkerze", 0, "Nachtkerze Samen", 91063, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Pfefferminze", 0, "Pfefferminze", 91064, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Ringelblume", 0, "Ringelblume Blühendes Kraut", 91065, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Ringelblume", 0, "Ringelblume Blüten", 91066, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Ringelblume", 0, "Ringelblume Kraut", 91067, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Futterpflanzen", "Futterleguminosen", 0, "Rotklee", 90016, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Salbei 91068 carries the standard set, while Salbei 11412 under Gemüsebau sets RA
            ' alone, and Muskateller Salbei 91059 sits in its own Kultur.
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Salbei", 0, "Salbei", 91068, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Schabzigerklee", 0, "Schabzigerklee Blühendes Kraut", 91069, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Schafgarbe", 0, "Schafgarbe", 91070, True, False, False, False, False, False, False, False, True, True, False, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Schafgarbe", 0, "Schafgarbe Blühorizont", 91071, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Schlüsselblume", 0, "Schlüsselblume", 91072, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Schlüsselblume", 0, "Schlüsselblume Kraut", 91073, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Schlüsselblume", 0, "Schlüsselblume Wurzeln", 91074, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Schöllkraut", 0, "Schöllkraut Blühendes Kraut", 91075, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Futterpflanzen", "Futterleguminosen", 0, "Seradella", 90017, True, False, False, False, False, False, False, False, True, True, True, False)
            ' The parentheses are part of the Name. Silomais also starts two Energiepflanze Names
            ' and the Vorfrucht row 11181, so a prefix match on "Silomais" returns four rows from
            ' three Gruppen.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Futterpflanzen", "Futtermais", 0, "Silomais (TM)", 90018, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Futterpflanzen", "Futtergetreide", 0, "Sommerfuttergerste", 90037, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Kultur Sonnenhut spans the nine rows 91076 to 91084: three varieties, each with a
            ' base row carrying the standard set and two part rows with PKMg alone.
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Sonnenhut", 0, "Sonnenhut blasser", 91076, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Sonnenhut", 0, "Sonnenhut blasser Blühendes Kraut", 91077, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Sonnenhut", 0, "Sonnenhut blasser Wurzeln", 91078, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Sonnenhut", 0, "Sonnenhut roter", 91079, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Sonnenhut", 0, "Sonnenhut roter Blühendes Kraut", 91080, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Sonnenhut", 0, "Sonnenhut roter Wurzeln", 91081, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Sonnenhut", 0, "Sonnenhut schmalblättriger", 91082, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Sonnenhut", 0, "Sonnenhut schmalblättriger Blühendes Kraut", 91083, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Sonnenhut", 0, "Sonnenhut schmalblättriger Wurzeln", 91084, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Spitzwegerich", 0, "Spitzwegerich", 91085, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Steinklee", 0, "Steinklee gelber", 91086, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Thymian", 0, "Thymian", 91087, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Weide 90019 is the one row in Kultur Weide with Standard. It sets Nmin and NH4N too,
            ' but leaves PKMg False, although most of its siblings set PKMg alone.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Futterpflanzen", "Weide", 0, "Weide", 90019, True, False, False, False, False, False, False, False, True, True, False, False)
            ' Weide extensiv, Weide intensiv and Weide Mittel set PKMg alone, while Weide
            ' mittelintensiv 90023 sets nothing. "Mittel" with a capital letter and
            ' "mittelintensiv" in lower case are distinct Names.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Futterpflanzen", "Weide", 0, "Weide extensiv", 90020, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Futterpflanzen", "Weide", 0, "Weide intensiv", 90021, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Futterpflanzen", "Weide", 0, "Weide Mittel", 90022, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2018, 5, 19), "Ackerbau", "Futterpflanzen", "Weide", 0, "Weide mittelintensiv", 90023, False, False, False, False, False, False, False, False, False, False, False, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Futterpflanzen", "Weide", 0, "Weide Pferde", 90024, False, False, False, False, False, False, False, False, False, False, True, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Futterpflanzen", "Feldfuttergras", 0, "Weidelgras", 90025, True, False, False, False, False, False, False, False, True, True, True, False)
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Futterpflanzen", "Futterleguminosen", 0, "Wicke  Grünmasse", 90026, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Wildpflanze has Gruppe and Kultur Wildpflanze under Ackerbau. It carries the same
            ' flags as the Vorfrucht and Zwischenfrucht rows, Nmin and NH4N only, but with
            ' KulturID 0.
            Add(New DateTime(2017, 4, 19), "Ackerbau", "Wildpflanze", "Wildpflanze", 0, "Wildpflanze", 90038, False, False, False, False, False, False, False, False, True, True, False, False)
            ' Its Id 91088 is lower than the Gartenkresse and Johanniskraut Ids above, yet it is
            ' added after them, because Name order puts it last among these rows.
            Add(New DateTime(2017, 4, 19), "Kräuter", "Kräuter", "Melisse", 0, "Zitronenmelisse", 91088, True, False, False, False, False, False, False, False, True, True, True, False)
            ' Kürbis rows resume here with KulturID 10043, not 0 like the rows just above.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Kürbis", 10043, "Kürbis Muskat", 11281, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Kürbis", 10043, "Kürbis nicht essbare Schale", 11282, True, False, False, False, False, False, False, False, False, False, False, True)
            Add(New DateTime(2018, 4, 12), "Gemüsebau", "Fruchtgemüse", "Kürbis", 10043, "Kürbis Patisson", 11601, True, False, False, False, False, False, False, False, True, True, True, True)
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Kürbis", 10043, "Kürbis Spaghetti", 11283, True, False, False, False, False, False, False, False, True, True, True, True)
            ' Zierkürbis does not start with "Kürbis", so a prefix match on that text misses it.
            ' Kultur Kürbis and KulturID 10043 still place it in the group.
            Add(New DateTime(2017, 4, 19), "Gemüsebau", "Fruchtgemüse", "Kürbis", 10043, "Zierkürbis", 11284, True, False, False, False, False, False, False, False, True, True, True, True)
            ' Id 90099 falls numerically among the ids used by the Ackerbau fodder rows, although
            ' this row is Gemüsebau/Kürbis. Id ranges are therefore not tied to OberGruppe. A new
            ' row must avoid every existing Id, including this one, not only the ids in its own
            ' group's range.
            Add(New DateTime(2019, 9, 4), "Gemüsebau", "Fruchtgemüse", "Kürbis", 10043, "Kürbis Mini Muskat", 90099, True, False, False, False, False, False, False, False, True, True, True, True)
        End Sub

#End Region

        ''' <summary>
        ''' Every row passes all 18 arguments by position: DatenStand, OberGruppe, Gruppe, Kultur,
        ''' KulturID, Name, Id, then twelve flags in this order: Standard, Früh, Herbst,
        ''' StarkerWuchs, ÜberWinter, Schnell, MittelSchnell, Langsam, Nmin, NH4N, PKMg, RA. All
        ''' twelve flags are Boolean, so a row with two flags swapped or shifted still compiles and
        ''' silently stores the wrong flags. Check the count and order whenever a row is edited.
        ''' Nothing here validates anything: a zero KulturID, any date and any Name text are stored
        ''' as given.
        ''' </summary>
        Private Sub Add(Datum As DateTime, OG As String, G As String, K As String, KgID As Integer, Name As String, Id As Integer, Standard As Boolean, Früh As Boolean, Herbst As Boolean, Stark As Boolean, Winter As Boolean, Schnell As Boolean, Mittle As Boolean, Langsam As Boolean, Nmin As Boolean, NH4 As Boolean, PK As Boolean, RA As Boolean)
            ' Id is the key passed to MapObject.Add and is also stored on the element. Every Id in
            ' this table is distinct. Keep it that way, because Name is not unique:
            ' "Winterweizen", "Miscanthus", "Dill", "Beifuß" and "Sonstiges" each appear more than
            ' once. The ValnoniaKultur arguments follow Add's own order one for one.
            MapObject.Add(Id, New ValnoniaKultur(Datum, OG, G, K, KgID, Name, Id, Standard, Früh, Herbst, Stark, Winter, Schnell, Mittle, Langsam, Nmin, NH4, PK, RA))
        End Sub

        ''' <summary>
        ''' Plain data holder for one catalog row. All properties have public setters, and nothing
        ''' here makes an entry read-only after construction.
        ''' </summary>
        Public Class ValnoniaKultur
            Inherits StammdatenMaster.StammdatenElement

            ''' <summary>
            ''' Parameter names differ from property names in several places: OGruppe to OberGruppe,
            ''' KGID to KulturID, Stark to StarkerWuchs, Winter to ÜberWinter, Mittel to
            ''' MittelSchnell, NH4 to NH4N, PK to PKMg. The constructor only assigns. It has no
            ''' checks, defaults or derived values.
            ''' </summary>
            Public Sub New(Datum As DateTime, OGruppe As String, Gruppe As String, Kultur As String, KGID As Integer, Name As String, ID As Integer, Standard As Boolean, Früh As Boolean, Herbst As Boolean, Stark As Boolean, Winter As Boolean, Schnell As Boolean, Mittel As Boolean, Langsam As Boolean, Nmin As Boolean, NH4 As Boolean, PK As Boolean, RA As Boolean)
                ' Datum has a different name from DatenStand, so the unqualified name on the left
                ' resolves to the property without Me.
                DatenStand = Datum
                OberGruppe = OGruppe
                ' Me. is required here. VB names are case-insensitive, so the parameter Gruppe
                ' hides the property Gruppe, and a bare "Gruppe = Gruppe" would assign the
                ' parameter to itself and leave the property unset. The same holds for every other
                ' line below that writes through Me.
                Me.Gruppe = Gruppe
                Me.Kultur = Kultur
                ' KGID is the parameter and KulturID the property, so no Me. is needed. The value
                ' Add passes arrives unchanged, including the 0 that many later rows use.
                KulturID = KGID
                Me.Name = Name
                ' The parameter ID and the property Id are the same name to VB, which ignores
                ' case, so Me. selects the property. Name and Id are not declared in this class,
                ' so they come from StammdatenElement or a class above it.
                Me.Id = ID
                ' Each of the twelve flag lines writes its own auto-implemented property, and none
                ' reads another, so reordering them changes nothing.
                Me.Standard = Standard
                Me.Früh = Früh
                Me.Herbst = Herbst
                ' StarkerWuchs, ÜberWinter, MittelSchnell, NH4N and PKMg are assigned from
                ' parameters with different names, so these lines need no Me.
                StarkerWuchs = Stark
                ÜberWinter = Winter
                Me.Schnell = Schnell
                MittelSchnell = Mittel
                Me.Langsam = Langsam
                Me.Nmin = Nmin
                NH4N = NH4
                PKMg = PK
                Me.RA = RA
            End Sub

            ''' <summary>
            ''' Set per row, not for the whole table. Most rows share one value, and some rows carry
            ''' their own.
            ''' </summary>
            Public Property DatenStand As DateTime
            ''' <summary>
            ''' OberGruppe takes five values in this table: Ackerbau, Gemüsebau, Kräuter, Obstbau
            ''' and Valnonia.
            ''' </summary>
            Public Property OberGruppe As String
            ''' <summary>
            ''' Gruppe text repeats across OberGruppen. Kräuter appears under Gemüsebau and Kräuter,
            ''' Mais and Körnerleguminosen under Ackerbau and Gemüsebau, and Sonstige under
            ''' Gemüsebau and Valnonia. Pair Gruppe with OberGruppe to place a row.
            ''' </summary>
            Public Property Gruppe As String
            ''' <summary>
            ''' Kultur is free text with no link to KulturID. It can repeat the Gruppe, as on the
            ''' Sonstiges rows, and it can span Gruppen, as Baby Leaf does under Blattgemüse and
            ''' Kohlgemüse.
            ''' </summary>
            Public Property Kultur As String
            ''' <summary>
            ''' Nonzero values are shared by all rows of one Kultur in the first block. For example,
            ''' the five Gerste rows use 10006. Many later rows use 0, so 0 cannot be used to group
            ''' rows.
            ''' </summary>
            Public Property KulturID As Integer
            ''' <summary>
            ''' Independent of the analysis flags in this data. It can be False with analyses set,
            ''' or True with none.
            ''' </summary>
            Public Property Standard As Boolean
            ''' <summary>
            ''' Früh and Herbst are set independently. Frühkartoffel, Chicoree, Brokkoli, Romanesko,
            ''' Bundsellerie and Bundzwiebel set Früh without Herbst, while Einlegegurke, Landgurke
            ''' and Schälgurke set Herbst without Früh.
            ''' </summary>
            Public Property Früh As Boolean
            ''' <summary>
            ''' Every row with any flag from Früh to Langsam True also has Standard True. No row
            ''' without Standard carries a sampling or growth flag.
            ''' </summary>
            Public Property Herbst As Boolean
            ''' <summary>
            ''' Set on the Einlegegurke, Blumenkohl and Brokkoli rows.
            ''' </summary>
            Public Property StarkerWuchs As Boolean
            ''' <summary>
            ''' ÜberWinter is True on ten rows: Rucola Grobware, Spinat, Spinat Industrie,
            ''' Blumenkohl, Porree, Waschmöhre, Bundzwiebel, Winterheckenzwiebel, Winterzwiebel and
            ''' Petersilie gesät bis 1. Schnitt.
            ''' </summary>
            Public Property ÜberWinter As Boolean
            ''' <summary>
            ''' In this table Schnell, MittelSchnell and Langsam are either all True or all False on
            ''' a row.
            ''' </summary>
            Public Property Schnell As Boolean
            Public Property MittelSchnell As Boolean
            Public Property Langsam As Boolean
            ''' <summary>
            ''' Equal to NH4N on nearly every row. Physalis is the exception, with Nmin True and
            ''' NH4N False.
            ''' </summary>
            Public Property Nmin As Boolean
            Public Property NH4N As Boolean
            ''' <summary>
            ''' Set alone on the "vor Pflanzung", depth, "Kraut", "Wurzeln" and "Blüten" rows. Set
            ''' together with Nmin and NH4N on most standard rows.
            ''' </summary>
            Public Property PKMg As Boolean
            ''' <summary>
            ''' On many rows this is the only True flag. Those rows take part in no sampling option
            ''' and no other analysis.
            ''' </summary>
            Public Property RA As Boolean
        End Class

    End Class

End Namespace
