' Seeds the catch-crop and variety master data used when an empty database is filled.
' ZwichenFrüchte and Sorten each list fixed entries and hand them to AddZF or AddSorte, which
' build one object per entry, replace its fresh Id with a fixed Guid and set units and attributes.
' The shared speichern flag decides where each entry goes: when set, what Speichern returns is
' appended to Querys in call order; otherwise the object goes into the map of
' BDaten.Zwischenfruechte or BDaten.Saatgut. Variety groups are looked up in GDaten.KulturGruppen,
' so that collection must already hold the referenced groups when Sorten runs.
Imports Datenmodel.Stuff

Namespace GrundDaten
    Partial Public Class LeerDBFuellen

        ''' <summary>
        ''' Registers each catch crop under its fixed number. The third argument marks winter-hardy
        ''' crops. The optional fourth argument gives a legume share and is passed only for Klee
        ''' (100), Kleegras (60), Serradella (100) and Wicken (100); every other entry keeps the
        ''' default of 0. The numbers feed the Guid derivation in AddZF, so changing one gives that
        ''' crop a different stored key.
        ''' </summary>
        Private Sub ZwichenFrüchte()
            AddZF(1, "Ölrettich", False)
            AddZF(2, "Senf", False)
            AddZF(4, "Phacelia", False)
            AddZF(5, "Klee", False, 100)
            AddZF(6, "Kleegras", False, 60)
            AddZF(7, "Grünhafer", False)
            AddZF(8, "Getreide", False)
            AddZF(9, "Sonnenblumen", False)
            AddZF(10, "Stoppelrüben", False)
            AddZF(11, "Sereptasenf", False)
            AddZF(12, "Sommerraps", False)
            AddZF(13, "Sommerrübsen", False)
            ' Entries 14 to 18, from Grünroggen to Weidelgras, are the only ones passed as
            ' winter-hardy.
            AddZF(14, "Grünroggen", True)
            AddZF(15, "Markstammkohl (WH)", True)
            AddZF(16, "Winterrübsen (WH)", True)
            AddZF(17, "Winterraps", True)
            AddZF(18, "Weidelgras (WH)", True)
            AddZF(19, "Serradella", False, 100)
            AddZF(20, "Buchweizen", False)
            AddZF(21, "Wicken", False, 100)
            AddZF(22, "Ramtillkraut", False)

        End Sub

        ''' <summary>
        ''' Builds one catch crop, owned by the BDaten.Zwischenfruechte collection passed to its
        ''' constructor. The dosing unit and the price unit are both looked up by the symbol "kg".
        ''' </summary>
        Private Sub AddZF(Id As Integer, Name As String, Winterhart As Boolean, Optional LeguAnteil As Integer = 0)
            Dim z As New Betriebsmittel.Zwischenfrucht(BDaten.Zwischenfruechte)
            ' The Id that CreateNewId assigns is replaced on the next line, so the stored key is
            ' always the derived one.
            z.CreateNewId()
            ' The Guid comes from the kind UUIDArt.Zwischenfrucht plus the caller's number, for
            ' example 5 for Klee, and not from CreateNewId.
            z.Id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Zwischenfrucht, Id)
            z.Name = Name
            z.DosierEH = SDaten.DosierEH.getEinheit("kg")
            z.PreisEH = SDaten.PreisEH.getEinheit("kg")
            z.Winterhart = Winterhart
            ' The share is applied only when it is above zero. Kleegras passes 60 and gets
            ' Leguminosenanteil 60. Senf passes nothing, skips the branch and keeps whatever the
            ' new object holds.
            If LeguAnteil > 0 Then
                z.Leguminosenanteil = LeguAnteil
            End If
            ' speichern chooses between two modes. In the first, the result of Speichern(False,
            ' False) is collected in Querys for later execution. In the second, the object is only
            ' registered in the map. In the first branch addToMap is not called here.
            If speichern Then
                Querys.AddRange(z.Speichern(False, False))
            Else
                BDaten.Zwischenfruechte.addToMap(z)
            End If
        End Sub

        ''' <summary>
        ''' Registers the varieties. The first block passes Guid strings written out in full, and
        ''' the later blocks pass integer numbers that AddSorte turns into Guids; both routes end in
        ''' the same string overload. The last argument is the group number. Names need not be
        ''' unique because the Id is the key, so Resi appears under group 401 and again under 413.
        ''' </summary>
        Private Sub Sorten()
            ' "[entfällt]" uses group 0, so AddSorte skips the KulturGruppe lookup for it but
            ' still stores Gruppe = 0.
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000000001}", "[entfällt]", 0)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001001}", "Akane", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001002}", "Alkmene", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001003}", "Ariwa", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001004}", "Autento", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001005}", "Boskoop", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001006}", "Braeburn", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001007}", "Collina", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001008}", "Cybele", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001009}", "Delbarestivale", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001010}", "Discovery", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001011}", "Elise", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001012}", "Elstar", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001013}", "Finkenwerder", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001014}", "Fuji", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001015}", "Gala", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001016}", "Golden Delicious", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001017}", "Gold Rush", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001018}", "Holsteiner Cox", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001019}", "Idared", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001020}", "Jonagold", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001021}", "Kanzi", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001022}", "Nela", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001023}", "Opal", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001024}", "Pinova", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001025}", "Pilot", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001026}", "Redfree", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001027}", "Rubinette", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001028}", "Rubinola", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001029}", "Sansa", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001030}", "Santana", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001031}", "Topaz", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001033}", "Shampion", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001034}", "Fiesta", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001035}", "Melrose", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001036}", "Undine", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001040}", "Red Delicious", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001041}", "Arlet", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001042}", "Cox Orange", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001043}", "Gerlinde", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001044}", "Gloster", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001045}", "Hana", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001046}", "Luna", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001047}", "Mantet", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001048}", "Milwa", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001049}", "Rewena", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001050}", "Sirius", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001051}", "Sommerregent", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001052}", "Summerred", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001053}", "Glockenapfel", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001054}", "Sansa", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001056}", "Ingrid Marie", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001057}", "Antaris", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001061}", "Alexander Lukas", 402)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001062}", "Bürgermeister", 402)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001063}", "Clapps Liebling", 402)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001064}", "Comice", 402)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001065}", "Concorde", 402)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001066}", "Condo", 402)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001067}", "Conference", 402)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001068}", "Gute Luise", 402)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001069}", "Harrow Delight", 402)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001070}", "Harrow Sweet", 402)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001071}", "Hortensia", 402)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001072}", "Novembra", 402)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001073}", "Vereinsdechants", 402)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001081}", "Karneol", 412)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001082}", "Schattenmorelle", 412)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001083}", "Topas", 412)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001084}", "Vowi", 412)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001091}", "Bühler", 413)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001092}", "Cacaks Fruchtbare", 413)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001093}", "Cacaks Frühe", 413)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001094}", "Cacaks Julia", 413)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001095}", "Cacaks Schöne", 413)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001096}", "Elena", 413)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001097}", "Ersinger", 413)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001098}", "Fellenberg", 413)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001099}", "Hanita", 413)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001100}", "Ortenauer", 413)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001101}", "Presenta", 413)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001102}", "President", 413)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001105}", "Reanda", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001106}", "Relinda", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001107}", "Retina", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001108}", "Renora", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001109}", "Resi", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001110}", "Rebella", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001111}", "Rosana", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001112}", "Piros", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001113}", "Florina", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001115}", "Natyra", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001120}", "Ananasrenette", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001121}", "Berlepsch", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001123}", "Maribel", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001124}", "Shalimar", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001125}", "Williams", 402)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001126}", "Diva", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001127}", "Pink Kiss", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001128}", "Wellant", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001130}", "Galant", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001131}", "Remo", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001133}", "Mars", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001134}", "Dalinbel", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001135}", "Hilde", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001137}", "Apple 14", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001138}", "Apple 48", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001139}", "PRI037", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001141}", "Zari", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001143}", "Cameo", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001145}", "Lotos", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001146}", "Ladina", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001147}", "Galiwa", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001148}", "Otava", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001149}", "Allurel", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001151}", "Rubelit", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001153}", "Deljonka", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001154}", "Summercrisp", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001155}", "Xenia", 402)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001156}", "SweeTango", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001158}", "Fräulein", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001159}", "Pirouette", 401)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000001160}", "Dalinco", 401)
            ' From here the entries use group 67, and the Guid strings start a new range in their
            ' last segment (2001 onward instead of 1001 onward).
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000002001}", "Verdi", 67)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000002002}", "Rumba", 67)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000002003}", "Falco", 67)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000002004}", "Sonstation", 67)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000002005}", "Faith", 67)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000002006}", "Cadenza", 67)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000002007}", "Sonata", 67)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000002008}", "Elsante", 67)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000002009}", "Twist", 67)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000002010}", "Clery", 67)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000002011}", "Asia", 67)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000002012}", "Malvina", 67)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000002013}", "Rosaria", 67)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000002014}", "Ostera", 67)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000002015}", "Ravellia", 67)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000002016}", "Glorielle", 67)
            AddSorte("{AAAAAAAA-AAAA-AAAA-0005-000000002017}", "Rendezvous", 67)

            ' From here the numbers go through the integer overload. For example, 1401 becomes the
            ' Guid derived for UUIDArt.Sorte and 1401, turned into text, and then parsed back in
            ' the string overload.
            AddSorte(1401, "Abate Fetel", 402)
            AddSorte(1403, "Apfelgut B18", 402)
            AddSorte(1404, "Apfelgut B30", 402)
            AddSorte(1405, "Carmen", 402)
            AddSorte(1407, "Champirac", 402)
            AddSorte(1412, "Dessertnaja", 402)
            AddSorte(1413, "Fred", 402)
            AddSorte(1414, "Frühe von Trévoux", 402)
            AddSorte(1415, "Gellerts Butterbirne", 402)
            AddSorte(1416, "Gerburg", 402)
            AddSorte(1417, "Gräfin Gepa", 402)
            AddSorte(1418, "Gräfin von Paris", 402)
            AddSorte(1420, "Harrow Crisp", 402)
            AddSorte(1422, "Harrow Gold", 402)
            AddSorte(1425, "Isolda", 402)
            AddSorte(1426, "Kaiser Alexander", 402)
            AddSorte(1428, "Packhams Triumph", 402)
            AddSorte(1429, "Pierre Corneille", 402)
            AddSorte(1430, "Schöne Helene", 402)
            AddSorte(1431, "Talgar beauty", 402)
            AddSorte(1432, "Thimo", 402)
            AddSorte(1433, "Uta", 402)

            ' This block uses the same integer route, with numbers from 1701 on and group 413 for
            ' every entry.
            AddSorte(1701, "Topfirst", 413)
            AddSorte(1702, "Aprimira", 413)
            AddSorte(1703, "Auerbacher", 413)
            AddSorte(1710, "Franzi", 413)
            AddSorte(1712, "Hanka", 413)
            AddSorte(1713, "Haroma", 413)
            AddSorte(1715, "Herman", 413)
            AddSorte(1716, "Jofella", 413)
            AddSorte(1717, "Jojo", 413)
            AddSorte(1718, "Julika", 413)
            AddSorte(1719, "Juna", 413)
            AddSorte(1720, "Katinka", 413)
            AddSorte(1721, "Moni", 413)
            AddSorte(1722, "Nancy Mirabelle", 413)
            AddSorte(1726, "Resi", 413)
            AddSorte(1727, "Tegera", 413)
            AddSorte(1728, "Top", 413)
            AddSorte(1729, "Topend Plus", 413)
            AddSorte(1730, "Topfive", 413)
            AddSorte(1731, "Tophit Plus", 413)
            AddSorte(1732, "Topking", 413)
            AddSorte(1733, "Topper", 413)
            AddSorte(1734, "Toptaste", 413)
            AddSorte(1735, "Valjevka", 413)
            AddSorte(1736, "Vroni", 413)

        End Sub
        ''' <summary>
        ''' Integer overload: derives the Guid from UUIDArt.Sorte and the number, converts it to
        ''' text and delegates. Every variety, whatever form its Id is given in, is therefore built
        ''' by the string overload below.
        ''' </summary>
        Private Sub AddSorte(Id As Integer, Name As String, Gruppe As Integer)
            AddSorte(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Sorte, Id).ToString, Name, Gruppe)
        End Sub
        ''' <summary>
        ''' Builds one variety owned by BDaten.Saatgut. Id must be in a format that
        ''' System.Guid.Parse accepts, such as the braced form used above; any other text throws a
        ''' FormatException before the object is stored or queued.
        ''' </summary>
        Private Sub AddSorte(ByVal Id As String, ByVal Name As String, ByVal Gruppe As Integer)
            Dim z As New Datenmodel.Betriebsmittel.Sorten.Sorte(BDaten.Saatgut)
            ' As in AddZF, the generated Id is replaced at once by the parsed one.
            z.CreateNewId()
            z.Id = System.Guid.Parse(Id)
            z.Name = Name
            ' Only groups above 1 are linked. For 401, the key is derived from
            ' UUIDArt.KulturGruppe and 401, and its Value indexes GDaten.KulturGruppen, so that
            ' group has to be present there. Gruppe itself is stored as the raw number in every
            ' case.
            If Gruppe > 1 Then
                z.KulturGruppe = Me.GDaten.KulturGruppen(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.KulturGruppe, Gruppe).Value)
            End If
            z.Gruppe = Gruppe
            ' Gewichtung is set to 1 for every seeded variety, because the lists carry no
            ' per-entry weight.
            z.Gewichtung = 1
            ' Unlike catch crops, which use "kg", varieties get the units registered under the
            ' symbol "?" for both price and dosing.
            z.PreisEH = SDaten.PreisEH.getEinheit("?")
            z.DosierEH = SDaten.DosierEH.getEinheit("?")
            ' Same two modes as in AddZF, with BDaten.Saatgut as the map.
            If speichern Then
                Querys.AddRange(z.Speichern(False, False))
            Else
                BDaten.Saatgut.addToMap(z)
            End If
        End Sub

    End Class
End Namespace
