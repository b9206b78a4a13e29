' Seeds the base catalog with three kinds of records: predefined mineral fertilizers, farm manures
' and biomass inputs, and soil-nutrient class thresholds. Each Add routine builds one record with
' a fixed key, fills it from its arguments and resolves unit, type and soil-group codes through
' the SDaten lookup tables. The class-level speichern flag decides the outcome for every record
' alike. When it is set, the statements returned by Speichern are appended to Querys for later
' execution; otherwise the record goes straight into the in-memory map of its owning collection in
' BDaten or GDaten. WDung and BUStufen are pure data lists that call AddWirtDung and AddBUStufe
' once per row.
Imports Datenmodel.Datenbank

Namespace GrundDaten
    Partial Public Class LeerDBFuellen


        ''' <summary>
        ''' Builds one mineral fertilizer from a literal row. Id must be a GUID string that
        ''' Guid.Parse accepts, with or without braces; a malformed one throws a FormatException
        ''' before anything is stored or queued. DoEH and PrEH are integer codes resolved through
        ''' SDaten.DosierEH and SDaten.PreisEH.
        ''' </summary>
        Private Sub AddMineraldung(Id As String, Name As String, BWCode As String, Grundpreis As Double, Dichte As Double,
                                   DoEH As Integer, PrEH As Integer, N As Double, P As Double, K As Double, Mg As Double,
                                   Ca As Double, S As Double, Flüssig As Boolean, Blatt As Boolean, Org As Boolean)
            ' The owning collection is handed to the constructor, but the record only enters that
            ' collection's map through addToMap below, and only when speichern is off.
            Dim tmp As New Datenmodel.Betriebsmittel.MineralDuenger(BDaten.Mineralduenger)
            tmp.CreateNewId()
            ' The parsed literal replaces the id that CreateNewId produced, so the same input row
            ' yields the same key on every run.
            tmp.Id = Guid.Parse(Id)
            tmp.Name = Name
            tmp.BWCode = BWCode
            tmp.Grundpreis = Grundpreis
            tmp.Dichte = Dichte
            tmp.DosierEH = SDaten.DosierEH.getEinheit(DoEH)
            tmp.PreisEH = SDaten.PreisEH.getEinheit(PrEH)
            tmp.NGehalt = N
            tmp.PGehalt = P
            tmp.KGehalt = K
            tmp.MgGehalt = Mg
            tmp.CaGehalt = Ca
            tmp.SGehalt = S
            tmp.Fluessig = Flüssig
            tmp.BlattDuenger = Blatt
            tmp.Organisch = Org
            tmp.geloescht = True
            tmp.Standard = True
            ' Organic fertilizers get an N efficiency of 0.6 and all others 1.0; for example, Org
            ' = True stores 0.6 whatever the N content passed in.
            tmp.NWirksamkeit = If(Org, 0.6, 1.0)
            ' With speichern set, Speichern is called with False, False, Nothing and its returned
            ' statements are queued in Querys; on this path nothing is added to the map.
            If speichern Then
                Querys.AddRange(tmp.Speichern(False, False, Nothing))
            Else
                BDaten.Mineralduenger.addToMap(tmp)
            End If
        End Sub

        ''' <summary>
        ''' Lists the standard farm manures and biomass inputs, one AddWirtDung call per row, in the
        ''' argument order Id, Name, BWcode, DoEH, PrEH, Typ, N, P, K, Mg, BGTS, BGrest, TS, NTier,
        ''' NAcker, NGrün. Each Id literal becomes the record key, so each must be distinct. BWcode
        ''' values may repeat (feri, gpst, sugr, zuhi and others), and then several records resolve
        ''' to the same reference type.
        ''' </summary>
        Private Sub WDung()
            ' For this row the record gets NGehalt 3.485, PGehalt 1.8, KGehalt 6.4, MgGehalt 0,
            ' BiogasTSAbbau 0.6, BiogasGaerrest 0.97, TS 7.5, NTier 100, NwirkAcker 50 and
            ' NwirkGruenland 75. Both unit codes are 21 and the type code is 0.
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0002-000000000008}", "Gülle weibl.Jungvieh Grünl.mit 7.5 % TS", "gjg1", 21, 21, 0, 3.485, 1.8, 6.4, 0.0, 0.6, 0.97, 7.5, 100.0, 50, 75)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0002-000000000009}", "Gülle weibl.Jungvieh. GL. 10%TS", "gjg2", 21, 21, 0, 4.675, 2.4, 8.5, 0.0, 0.6, 0.97, 10.0, 100.0, 50, 75)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0002-000000000011}", "Gülle weibl.Jungvieh Acker.mit 7.5 % TS", "gja1", 21, 21, 0, 2.89, 1.7, 5.5, 0.0, 0.6, 0.97, 7.5, 100.0, 50, 75)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0002-000000000012}", "Gülle weibl.Jungvieh Acker.mit 10 % TS", "gja2", 21, 21, 0, 3.825, 2.3, 7.3, 0.0, 0.6, 0.97, 10.0, 100.0, 50, 75)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0002-000000000014}", "Gülle Milchvieh Grünl. mit 7.5 % TS", "gmg1", 21, 21, 0, 3.145, 1.3, 5.8, 0.0, 0.6, 0.97, 7.5, 100.0, 50, 75)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0002-000000000015}", "Gülle Milchvieh Grünl. mit 10.0 % TS", "gmg2", 21, 21, 0, 4.165, 1.7, 7.7, 0.0, 0.6, 0.97, 10.0, 100.0, 50, 75)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0002-000000000017}", "Gülle Milchvieh Ackerbau mit 7.5 % TS", "gma1", 21, 21, 0, 2.72, 1.1, 5.2, 0.0, 0.6, 0.97, 7.5, 100.0, 50, 75)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0002-000000000018}", "Gülle Milchvieh Ackerbau mit 10 % TS", "gma2", 21, 21, 0, 3.655, 1.5, 6.9, 0.0, 0.6, 0.97, 10.0, 100.0, 50, 75)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0002-000000000020}", "Gülle Bullenmast mit 7.5 % TS", "gbu1", 21, 21, 0, 3.4, 1.7, 3.8, 0.0, 0.6, 0.97, 7.5, 100.0, 50, 75)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0002-000000000021}", "Gülle Bullenmast mit 10.0 % TS", "gbu2", 21, 21, 0, 4.505, 2.3, 5.1, 0.0, 0.6, 0.97, 10.0, 100.0, 50, 75)
            ' From here on, the pig slurry rows use 60 and 80 for the arable and grassland N
            ' effects instead of the 50 and 75 used by the cattle slurry rows above.
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0002-000000000022}", "Gülle Schweinemast Univers. 5.0 % TS", "gss1", 21, 21, 0, 2.59, 2.1, 1.9, 0.0, 0.6, 0.97, 5.0, 100.0, 60, 80)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0002-000000000023}", "Gülle Schweinemast Univers. 7.5 % TS", "gss2", 21, 21, 0, 3.85, 3.1, 2.9, 0.0, 0.6, 0.97, 7.5, 100.0, 60, 80)
            ' The empty BWcode makes AddWirtDung skip the reference type lookup, so this record
            ' has no ReferenzTyp.
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0002-000000000024}", "Gülle Schweinemast Univers. 10 % TS", "", 21, 21, 0, 5.11, 4.1, 3.9, 0.0, 0.6, 0.97, 10.0, 100.0, 60, 80)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0002-000000000025}", "Gülle Schweinemast angep.F.5.0 % TS", "gmr1", 21, 21, 0, 2.24, 1.5, 1.9, 0.0, 0.6, 0.97, 5.0, 100.0, 60, 80)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0002-000000000026}", "Gülle Schweinemast angep.F.7.5 % TS", "gmr2", 21, 21, 0, 3.36, 2.3, 2.9, 0.0, 0.6, 0.97, 7.5, 100.0, 60, 80)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0002-000000000028}", "Gülle Schweinezucht Univers. 5.0 % TS", "gzs1", 21, 21, 0, 2.73, 2.3, 1.9, 0.0, 0.6, 0.97, 5.0, 100.0, 60, 80)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0002-000000000029}", "Gülle Schweinezucht Univers. 7.5 % TS", "gzs2", 21, 21, 0, 4.13, 3.5, 2.9, 0.0, 0.6, 0.97, 7.5, 100.0, 60, 80)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0002-000000000031}", "Gülle Schweinezucht angep.F.5.0 % TS", "gzr1", 21, 21, 0, 2.17, 1.8, 1.8, 0.0, 0.6, 0.97, 5.0, 100.0, 60, 80)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0002-000000000032}", "Gülle Schweinezucht angep.F.7.5 % TS", "gzr2", 21, 21, 0, 3.29, 2.7, 2.7, 0.0, 0.6, 0.97, 7.5, 100.0, 60, 80)
            ' The solid manure rows use 22 for both unit codes instead of 21, and their NTier
            ' varies per row instead of staying at 100. This holds until the two Jauche rows,
            ' which go back to 21 and 100.
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0002-000000000038}", "Rindermist", "feri", 22, 22, 0, 3.92, 3.3, 8.8, 0.0, 0.54, 0.89, 25.0, 91.0, 25, 50)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0002-000000000039}", "Rindermist (Tiefstreu)", "feri", 22, 22, 0, 3.64, 2.9, 9.9, 0.0, 0.54, 0.89, 25.0, 88.0, 25, 50)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0002-000000000040}", "Schweinemist Normalfütterung", "fesn", 22, 22, 0, 6.175, 7.8, 7.7, 0.0, 0.71, 0.93, 25.0, 93.0, 30, 50)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0002-000000000041}", "Schweinemist nährstoffang. Fütterung", "fesa", 22, 22, 0, 5.07, 6.0, 7.5, 0.0, 0.71, 0.93, 25.0, 93.0, 30, 50)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0002-000000000042}", "Schafmist", "fesc", 22, 22, 0, 5.115, 5.0, 14.0, 0.0, 0.54, 0.89, 25.0, 79.0, 30, 50)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0002-000000000043}", "Pferdemist", "fepf", 22, 22, 0, 3.135, 3.4, 9.7, 0.0, 0.62, 0.79, 25.0, 68.0, 30, 50)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0002-000000000045}", "Hühnertrockenkot", "trhü", 22, 22, 0, 14.76, 17.1, 13.8, 0.0, 0.59, 0.79, 50.0, 100.0, 90, 90)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0002-000000000051}", "Putenmist", "pmhä", 22, 22, 0, 14.4, 20.5, 19.0, 0.0, 0.62, 0.79, 55.0, 95.0, 30, 50)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0002-000000000052}", "Putenmist, N / Pred.Fütterung", "pher", 22, 22, 0, 12.6, 13.1, 19.0, 0.0, 0.62, 0.79, 55.0, 95.0, 30, 50)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0002-000000000053}", "Rinderjauche", "jari", 21, 21, 0, 2.8, 0.2, 8.0, 0.0, 0.6, 0.99, 1.0, 100.0, 90, 90)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0002-000000000054}", "Schweinejauche Universalmast", "jasc", 21, 21, 0, 2.6, 0.7, 4.0, 0.0, 0.6, 0.99, 1.0, 100.0, 90, 90)
            ' Getreidestroh sets NTier and both N-effect values to 0, as every Typ -999 row below
            ' also does.
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0002-000000000056}", "Getreidestroh", "gstr", 22, 22, 0, 5.0, 3.0, 14.0, 0.0, 0.52, 0.58, 88.0, 0.0, 0, 0)
            ' The four rows with Typ -998 pass zero for N, P, K and Mg and zero for both N
            ' effects, so these records hold no nutrient figures of their own.
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000005}", "Biogas-Gärrest (nach Analyse)", "gäfl", 21, 21, -998, 0.0, 0.0, 0.0, 0.0, 1.0, 1.0, 8.0, 100.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000007}", "Gülle (nach Analyse)", "", 21, 21, -998, 0.0, 0.0, 0.0, 0.0, 0.6, 0.97, 8.0, 100.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000008}", "Jauche (nach Analyse)", "", 21, 21, -998, 0.0, 0.0, 0.0, 0.0, 0.6, 0.99, 2.0, 100.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000009}", "Festmist (nach Analyse)", "", 22, 22, -998, 0.0, 0.0, 0.0, 0.0, 0.8, 0.95, 25.0, 100.0, 0, 0)
            ' Every row with Typ -999 sets NTier, NAcker and NGrün to 0 and differs from the
            ' others only in nutrients, biogas factors and TS.
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000041}", "Silomais (grün. frisch)", "smaf", 22, 22, -999, 4.48, 1.89, 5.3, 0.0, 0.24, 0.75, 33.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000042}", "Maissilage", "fmasi", 22, 22, -999, 4.48, 1.89, 5.3, 0.0, 0.24, 0.75, 33.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000043}", "Körnermais 10% RP", "kmai", 22, 22, -999, 13.8, 8.0, 5.0, 0.0, 0.1, 0.37, 86.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000044}", "Sudangras (Teigreife. 2 Schnitte)", "sugr", 22, 22, -999, 2.16, 1.84, 3.04, 0.0, 0.34, 0.84, 20.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000045}", "Sudangras -Silage", "sugr", 22, 22, -999, 2.7, 2.3, 3.8, 0.0, 0.34, 0.86, 25.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000046}", "Zuckerhirse (Milch- bis Teigreife)", "zuhi", 22, 22, -999, 3.5, 1.7, 5.2, 0.0, 0.34, 0.84, 22.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000047}", "Zuckerhirse - Silage", "zuhi", 22, 22, -999, 3.98, 1.93, 5.91, 0.0, 0.34, 0.86, 25.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000048}", "Ganzpfl.Weizen (Milch-Teigreife)", "gpsw", 22, 22, -999, 4.9, 2.0, 4.1, 0.0, 0.36, 0.78, 35.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000049}", "GPS Weizen - Silage", "gpsw", 22, 22, -999, 5.6, 2.29, 4.69, 0.0, 0.36, 0.74, 40.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000050}", "Ganzpfl. Triticale (Milch-Teigreife)", "gpst", 22, 22, -999, 3.9, 2.1, 4.8, 0.0, 0.36, 0.78, 35.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000051}", "GPS Triticale -Silage", "gpst", 22, 22, -999, 4.46, 2.4, 5.49, 0.0, 0.36, 0.74, 40.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000052}", "Ganzpflanze Hafer (Milchreife)", "gpsh", 22, 22, -999, 5.3, 2.2, 9.4, 0.0, 0.36, 0.78, 35.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000053}", "GPS Hafer -Silage", "gpsh", 22, 22, -999, 6.06, 2.51, 10.74, 0.0, 0.36, 0.74, 40.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000054}", "Ganzpfl. Getreide (angewelkt f.Sil.)", "gpst", 22, 22, -999, 3.77, 1.71, 5.04, 0.0, 0.36, 0.78, 30.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000055}", "GPS Getreide - Silage", "gpst", 22, 22, -999, 4.39, 2.0, 5.88, 0.0, 0.36, 0.74, 35.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000056}", "Grünroggen (angewelkt f. Silage)", "grro", 22, 22, -999, 3.9, 2.1, 4.8, 0.0, 0.36, 0.78, 35.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000057}", "Ganzpfl. Sonnenblume (Zitronenreife)", "gpss", 22, 22, -999, 4.7, 1.2, 9.8, 0.0, 0.36, 0.74, 23.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000058}", "GPS Sonnenblumen - Silage", "gpss", 22, 22, -999, 5.52, 1.41, 11.5, 0.0, 0.28, 0.84, 27.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000059}", "Sonnenblumen/Mais (Ganzpflanze)", "gpsm", 22, 22, -999, 3.4, 1.7, 7.2, 0.0, 0.28, 0.81, 28.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000060}", "Sonnenblumen/Mais - Silage", "gpsm", 22, 22, -999, 4.01, 2.0, 8.49, 0.0, 0.28, 0.8, 33.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000061}", "Weizen 12%RP. Korn", "cwei", 22, 22, -999, 18.1, 8.0, 6.0, 0.0, 0.28, 0.1, 86.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000062}", "Wintergerste. 12% RP. Korn", "wger", 22, 22, -999, 16.5, 8.0, 6.0, 0.0, 0.22, 0.1, 86.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000063}", "S.Futtergerste. 12% RP. Korn", "fger", 22, 22, -999, 16.5, 8.0, 6.0, 0.0, 0.22, 0.1, 86.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000064}", "Roggen. 11% RP. Korn", "wrog", 22, 22, -999, 15.1, 8.0, 6.0, 0.0, 0.22, 0.1, 86.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000065}", "Hafer. 11% RP. Korn", "hafe", 22, 22, -999, 15.1, 8.0, 6.0, 0.0, 0.22, 0.1, 86.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000066}", "Wintertriticale. 12% RP. Korn", "trit", 22, 22, -999, 16.5, 8.0, 6.0, 0.0, 0.22, 0.1, 86.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000067}", "Getreidestroh-Zukauf (für Biogas)", "fgstr", 22, 22, -999, 5.0, 3.0, 17.0, 0.0, 0.52, 0.58, 86.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000068}", "Kartoffeln (Knollen)", "kart", 22, 22, -999, 3.5, 1.4, 6.0, 0.0, 0.1, 0.8, 22.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000069}", "Gehaltsrüben. (Rübe)", "grüb", 22, 22, -999, 1.8, 0.9, 5.0, 0.0, 0.09, 0.89, 15.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000071}", "Massenrüben. (Rübe)", "früb", 22, 22, -999, 1.4, 0.7, 4.5, 0.0, 0.09, 0.89, 12.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000073}", "Zuckerrüben. (Rübe)", "zrüb", 22, 22, -999, 1.8, 1.0, 2.5, 0.0, 0.05, 0.77, 23.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000075}", "Weidelgras (angewelkt f. Silage)", "fagra", 22, 22, -999, 7.2, 2.4, 9.75, 0.0, 0.27, 0.78, 30.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000076}", "Weidelgras - Silage", "fagra", 22, 22, -999, 7.92, 2.64, 10.73, 0.0, 0.27, 0.76, 33.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000077}", "Kleegras (50:50. angewelkt f.Silage)", "fkg55", 22, 22, -999, 9.08, 2.15, 9.9, 0.0, 0.27, 0.76, 33.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000078}", "Kleegras (50:50) - Silage", "fkg55", 22, 22, -999, 9.63, 2.28, 10.5, 0.0, 0.27, 0.74, 35.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000079}", "Futterzwischenfrüchte", "fzwol", 22, 22, -999, 3.5, 1.1, 4.5, 0.0, 0.27, 0.85, 20.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000080}", "Futterzw.früchte mit Leguminosen", "fzwml", 22, 22, -999, 3.5, 1.1, 4.5, 0.0, 0.27, 0.85, 20.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000081}", "Grasschnitt (angewelkt f. Silage)", "fgrl4", 22, 22, -999, 9.45, 3.5, 10.5, 0.0, 0.27, 0.74, 35.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000082}", "Grassilage", "fgrsi", 22, 22, -999, 9.99, 3.7, 11.1, 0.0, 0.27, 0.73, 37.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000083}", "Rasenschnitt (frisch)", "gpst", 22, 22, -999, 5.6, 2.0, 6.0, 0.0, 0.27, 0.85, 20.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000084}", "Silphie", "dusi", 22, 22, -999, 2.4, 1.1, 6.2, 0.0, 0.25, 0.75, 27.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000110}", "CCM", "ccmi", 22, 22, -999, 10.0, 5.0, 4.0, 0.0, 0.21, 0.53, 60.0, 0.0, 0, 0)
            ' The last rows return to Typ 0 with their own NTier and N-effect values; the straw
            ' rows among them set these values to 0 again.
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000111}", "Festmist Kaninchen", "feka", 22, 22, 0, 18.0, 19.0, 45.0, 0.0, 0.54, 0.89, 30.0, 68.0, 30, 30)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000118}", "Festmist Ziegen", "fezi", 22, 22, 0, 5.2, 3.6, 12.8, 0.0, 0.54, 0.89, 25.0, 79.0, 25, 25)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000138}", "Hanfstroh", "hstr", 22, 22, 0, 4.0, 3.0, 8.0, 0.0, 0.52, 0.58, 86.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000141}", "Körnermaisstroh", "kstr", 22, 22, 0, 9.0, 2.0, 20.0, 0.0, 0.52, 0.58, 86.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000142}", "Hühnermist (Einstreu)", "mihü", 22, 22, 0, 22.0, 18.0, 16.0, 0.0, 0.59, 0.79, 50.0, 100.0, 30, 30)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000143}", "Putenhähne Putenmist (Einstreu) N/P-reduz.", "phär", 22, 22, 0, 21.9, 14.0, 25.0, 0.0, 0.62, 0.79, 55.0, 93.0, 30, 30)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000146}", "Putenhennen Putenmist (Einstreu)", "pmhe", 22, 22, 0, 17.6, 17.0, 16.0, 0.0, 0.62, 0.79, 55.0, 95.0, 30, 30)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000147}", "Rapsstroh", "rstr", 22, 22, 0, 7.0, 4.0, 23.5, 0.0, 0.52, 0.58, 86.0, 0.0, 0, 0)
            AddWirtDung("{AAAAAAAA-AAAA-AAAA-0057-000000000148}", "Saatmaisstroh", "sstr", 22, 22, 0, 14.4, 2.0, 20.0, 0.0, 0.52, 0.58, 86.0, 0.0, 0, 0)
        End Sub

        ''' <summary>
        ''' Builds one farm manure record. Unlike AddMineraldung, it sets neither the Standard flag
        ''' nor an N efficiency. The arable and grassland N effects arrive as integers and NTier as
        ''' a Double, while the type code is resolved through SDaten.WirtschaftsduengerTyp. A
        ''' malformed Id throws in Guid.Parse before anything is stored.
        ''' </summary>
        Private Sub AddWirtDung(Id As String, Name As String, BWcode As String, DoEH As Integer, PrEH As Integer, Typ As Integer, N As Double, P As Double, K As Double, Mg As Double,
                                BGTS As Double, BGrest As Double, TS As Double, NTier As Double, NAcker As Integer, NGrün As Integer)
            Dim tmp As New Datenmodel.Betriebsmittel.WirtschaftsDuenger(BDaten.Wirtschftsduenger)
            tmp.CreateNewId()
            tmp.Id = Guid.Parse(Id)
            tmp.Name = Name
            ' IsNullOrWhiteSpace guards the lookup. An empty, blank or Nothing code leaves
            ' ReferenzTyp at its default instead of querying SDaten.ReferenzTyp.
            If Not String.IsNullOrWhiteSpace(BWcode) Then
                tmp.ReferenzTyp = SDaten.ReferenzTyp.GetElement(BWcode)
            End If
            tmp.DosierEH = SDaten.DosierEH.getEinheit(DoEH)
            tmp.PreisEH = SDaten.PreisEH.getEinheit(PrEH)
            ' Typ is looked up exactly as passed, including the negative codes -998 and -999 that
            ' WDung uses.
            tmp.WirtschaftsduengerTyp = SDaten.WirtschaftsduengerTyp.GetElement(Typ)
            tmp.NGehalt = N
            tmp.PGehalt = P
            tmp.KGehalt = K
            tmp.MgGehalt = Mg
            ' BGTS and BGrest are stored unchanged as the fractions given; WDung passes values
            ' from 0.05 up to 1.0 for these two.
            tmp.BiogasTSAbbau = BGTS
            tmp.BiogasGaerrest = BGrest
            tmp.TS = TS
            tmp.NTier = NTier
            tmp.NwirkAcker = NAcker
            tmp.NwirkGruenland = NGrün
            tmp.geloescht = True
            ' Same split as in AddMineraldung: when speichern is set the statements are queued in
            ' Querys, otherwise the record is registered in BDaten.Wirtschftsduenger.
            If speichern Then
                Querys.AddRange(tmp.Speichern(False, False, Nothing))
            Else
                BDaten.Wirtschftsduenger.addToMap(tmp)
            End If
        End Sub

        ''' <summary>
        ''' Lists fifteen soil-nutrient classes: stages A to E for each of the soil groups 1, 2 and
        ''' 3, with ids 1 to 15 running group by group. Within a group, the P, K and Mg thresholds
        ''' rise from A to D. P is 5, 12, 24 and 34 in every group, while the K and Mg values grow
        ''' with the group number.
        ''' </summary>
        Private Sub BUStufen()
            ' Id 1 becomes stage A of group 1 with PSchwelle 5, KSchwelle 4 and MgSchwelle 2. The
            ' letter A recurs at ids 6 and 11, with K values of 6 and 10 and Mg values of 3 and 5.
            AddBUStufe(1, "A", 5, 4, 2, 1)
            AddBUStufe(2, "B", 12, 9, 4, 1)
            AddBUStufe(3, "C", 24, 15, 9, 1)
            AddBUStufe(4, "D", 34, 25, 12, 1)
            ' Stage E uses 20000 for all three thresholds, a bound far above every D value in the
            ' table.
            AddBUStufe(5, "E", 20000, 20000, 20000, 1)
            AddBUStufe(6, "A", 5, 6, 3, 2)
            AddBUStufe(7, "B", 12, 14, 7, 2)
            AddBUStufe(8, "C", 24, 25, 13, 2)
            AddBUStufe(9, "D", 34, 35, 18, 2)
            AddBUStufe(10, "E", 20000, 20000, 20000, 2)
            AddBUStufe(11, "A", 5, 10, 5, 3)
            AddBUStufe(12, "B", 12, 20, 10, 3)
            AddBUStufe(13, "C", 24, 30, 15, 3)
            AddBUStufe(14, "D", 34, 40, 20, 3)
            AddBUStufe(15, "E", 20000, 20000, 20000, 3)
        End Sub

        ''' <summary>
        ''' Builds one class record. The key is derived from the integer Id by
        ''' KeyFunktionen.GetUUIDfromValue with UUIDArt.BUStufe, so the same Id gives the same key
        ''' on each run without a literal GUID. BoArt is resolved through SDaten.BodenartGruppe.
        ''' </summary>
        Private Sub AddBUStufe(Id As Integer, Stufe As String, P As Integer, K As Integer, Mg As Integer, BoArt As Integer)
            Dim tmp As New BUStufenDaten.BUStufe(GDaten.BUSufen)
            tmp.CreateNewId()
            ' The derived key replaces the one that CreateNewId produced, just as the parsed GUIDs
            ' do in the fertilizer routines.
            tmp.Id = Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.BUStufe, Id, Nothing)
            tmp.Stufe = Stufe
            tmp.PSchwelle = P
            tmp.KSchwelle = K
            tmp.MgSchwelle = Mg
            tmp.BodenartGruppe = SDaten.BodenartGruppe.GetElement(BoArt)
            ' When speichern is set the statements are queued in Querys; otherwise the record is
            ' added to GDaten.BUSufen rather than to BDaten like the fertilizers.
            If speichern Then
                Querys.AddRange(tmp.Speichern(False, False, Nothing))
            Else
                GDaten.BUSufen.addToMap(tmp)
            End If
        End Sub
    End Class

End Namespace
