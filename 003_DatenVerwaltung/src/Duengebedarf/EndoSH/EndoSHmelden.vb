' Builds an endo XML document with fertiliser-requirement data for the current business and year,
' then writes it to a file the user picks. SammelRechnung, EinzelRechnung and EndoExport all lead
' to ModellErstellen. ModellErstellen loads a crop table from a semicolon CSV into KulturListe. It
' turns each field into a schlag with soil test, previous-year N and a numbered list of anbau
' entries, then asks DüngerlistenEintragen to describe the fertilisers used. AnbauErstellen and
' its helpers share the class fields: they fill WDungliste and MDungliste, record unmatched crops
' in UnbekannteKulturen, and move follow fields whose vegetable flag differs from their
' predecessor into KulturWechselListe. ModellErstellen then calls itself once for those fields,
' writing into the same XEndo, so the root and KulturListe must exist before that nested call.
Imports Datenmodel
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.Buchen
Imports Datenmodel.GrundDaten.Schlaege
Imports System.IO
Imports System.Windows.Forms
Imports System.Xml.Serialization

Namespace Duengebedarf.EndoSH
    ''' <summary>
    ''' Per-run state lives in the instance fields below. ModellErstellen and its helpers read and
    ''' write it in a fixed order: table load, field loop, nested call, fertiliser list, save.
    ''' </summary>
    Public Class EndoSHmelden
        Inherits DuengebedarfMaster

        ''' <summary>
        ''' Catch-crop name and crop Id produced by GetZF and copied into the catch-crop anbau.
        ''' </summary>
        Class ZfNDS
            Property Name As String
            Property FruchtID As String
        End Class

        ''' <summary>
        ''' One row of the crop CSV as read by ListenLesen. A single instance can be registered
        ''' under up to six keys of KulturListe.
        ''' </summary>
        Class KulturNDS
            Property Name As String
            Property FruchtGruppe As String
            Property FruchtKlasse As String
            Property ErnteRest As String
            Property FruchtID As String
            ''' <summary>
            ''' Set for vegetable rows and also for strawberry rows. AnbauErstellen compares it
            ''' between consecutive fields to detect a switch of cultivation area.
            ''' </summary>
            Property IstGemüse As Boolean

            Property IstKohl As Boolean
            Property IstErdbeere As Boolean
            Property IstGrünland As Boolean
            Property RPnormal As Double
            ''' <summary>
            ''' True when the CSV's column 39 holds a number. It selects the autumn-sowing entry and
            ''' the autumn-N credit in AnbauErstellen.
            ''' </summary>
            Property HerbstBedarf As Boolean

        End Class

        ''' <summary>
        ''' Result of one AnbauErstellen call: the entries to append, the last running number used
        ''' and the matched crop. The caller passes that crop on as predecessor for the next follow
        ''' field.
        ''' </summary>
        Class AnbauRückgabe
            Public AnbauListe As New List(Of anbau)
            Public WgGefunden As Boolean
            Public AnbauTyp As AnbauTypen
            Public LfdNr As Integer
            Public HKultur As KulturNDS
        End Class
        ''' <summary>
        ''' Role of an AnbauErstellen call. The calls here pass Hauptfrucht or WeiterErmitteln;
        ''' KulturbereichWechselZweite marks a result whose field was moved to KulturWechselListe.
        ''' </summary>
        Enum AnbauTypen
            Herbstansaat
            Hauptfrucht
            ZweiteFrucht
            ZwischenFrucht
            WeiterErmitteln
            KulturbereichWechselZweite
        End Enum

        ''' <summary>
        ''' Organic and mineral fertilisers seen in current-year bookings. AnbauErstellen adds each
        ''' one only once, and DüngerlistenEintragen turns them into the duenger list.
        ''' </summary>
        Dim WDungliste As New List(Of WirtschaftsDuenger)
        Dim MDungliste As New List(Of MineralDuenger)
        ''' <summary>
        ''' Root of the XML document. A top-level ModellErstellen call creates it anew, and the
        ''' nested call for KulturWechselListe fields writes into the same object.
        ''' </summary>
        Dim XEndo As endo
        ''' <summary>
        ''' Set by DüngerlistenEintragen when an organic fertiliser has no ReferenzTyp. While it is
        ''' set, ModellErstellen shows no save dialog.
        ''' </summary>
        Dim AbbruchKriteriumGefunden As Boolean


        ''' <summary>
        ''' Follow fields whose vegetable flag differs from the preceding field's crop. The field
        ''' loop fills this list, and the fields are exported afterwards as separate schlag entries.
        ''' </summary>
        Dim KulturWechselListe As New List(Of GrundDaten.Schlaege.Schlag)
        ''' <summary>
        ''' Crop table keyed by the integer Ids from the CSV. Lookups use Hauptkultur.AltId and
        ''' Vorkultur.AltId.
        ''' </summary>
        Dim KulturListe As New Dictionary(Of Integer, KulturNDS)

        ''' <summary>
        ''' Builds and saves the export for this one field, then runs the base class's own
        ''' single-field step.
        ''' </summary>
        Public Overrides Sub EinzelRechnung(value As GrundDaten.Schlaege.Schlag, Optional Satz As GrundDaten.Saetze.Satz = Nothing)


            _EinzelRechnung(value, Satz)
            MyBase.EinzelRechnung(value, Satz)
        End Sub

        Private Function _EinzelRechnung(value As GrundDaten.Schlaege.Schlag, Optional Satz As GrundDaten.Saetze.Satz = Nothing)
            ModellErstellen(New List(Of GrundDaten.Schlaege.Schlag) From {value})


        End Function

        ''' <summary>
        ''' Runs the export for the given fields. ModellErstellen filters the list again, keeping
        ''' displayed fields with NutzNummer 0.
        ''' </summary>
        Public Overrides Sub SammelRechnung(Liste As List(Of GrundDaten.Schlaege.Schlag))

            ModellErstellen(Liste)

        End Sub
        ''' <summary>
        ''' Passes on the displayed fields of the current business and harvest year whose main crop
        ''' category key is not X.
        ''' </summary>
        Public Sub EndoExport()
            SammelRechnung((From S In DModell.Grunddaten.Schlaege.SchlagListe.Values
                           Where S.Erntejahr = DModell.AktuellesJahr AndAlso S.Betrieb Is DModell.AktuellerBetrieb AndAlso S.Anzeigen AndAlso S.Hauptkultur.Kulturgruppe.KulturKategorie.Key <> "X").ToList)
        End Sub
        ''' <summary>
        ''' Only creates a BerechnungErgebnis for the field from Ergebnis and tags it with the
        ''' Endo_SH model; the XML itself is produced by ModellErstellen.
        ''' </summary>
        Protected Friend Overrides Sub Rechnen(Schlag As GrundDaten.Schlaege.Schlag, Optional Satz As GrundDaten.Saetze.Satz = Nothing)
            Dim BE As New BerechnungErgebnis(Ergebnis, Schlag)
            BE.Modell = DuengungsModelle.Endo_SH
        End Sub

        ''' <summary>
        ''' File name of the crop table. ListenLesen joins it with the current directory and a
        ''' Duengebedarf folder.
        ''' </summary>
        Public Overrides ReadOnly Property DateiPfad As String
            Get
                Return "FruchtartenNDS_2021.csv"
            End Get
        End Property


        ''' <summary>
        ''' Called with Kulturwechsel False from the entry points, it builds the whole document,
        ''' asks for a file, writes it and returns Nothing. Called with True by itself for
        ''' KulturWechselListe, it only builds schlag entries into the existing XEndo and returns
        ''' them. In that mode it neither reloads the CSV nor creates a new root.
        ''' </summary>
        Private Function ModellErstellen(Schlaege As List(Of GrundDaten.Schlaege.Schlag), Optional Kulturwechsel As Boolean = False) As List(Of schlag)

            ' Clearing happens before the field loop because AnbauErstellen appends to
            ' KulturWechselListe during this run. The nested call must keep both the list and the
            ' loaded table.
            If Kulturwechsel = False Then
                KulturWechselListe.Clear()
                ListenLesen()
            End If


            Dim Schlgliste As List(Of GrundDaten.Schlaege.Schlag)


            If Kulturwechsel = True Then
                Schlgliste = Schlaege
            Else
                ' Only displayed first-use fields, ordered by field number. Later uses of a field
                ' are reached through FolgeSchlag inside the loop instead.
                Schlgliste = (From S In Schlaege Where S.Anzeigen AndAlso S.NutzNummer = 0 Order By S.SchlagNr).ToList
            End If

            Dim IstKompost As Boolean
            Dim IstMist As Boolean
            Dim IstMineralDuenger As Boolean
            Dim IstDuengeverbot As Boolean

            If Not Kulturwechsel Then
                ' Header and contact data are written once per top-level run; the nested call
                ' keeps them.
                XEndo = New endo
                XEndo.version = "Dube2.2"
                XEndo.betrieb = New betrieb
                XEndo.betrieb.ansprechpartner = New ansprechpartner
                XEndo.betrieb.ansprechpartner.adresse = New adresse
                XEndo.betrieb.ansprechpartner.adresse.email = DModell.AktuellerBetrieb.Kontakt.Email
                XEndo.betrieb.ansprechpartner.adresse.telefonnummer = DModell.AktuellerBetrieb.Kontakt.Telefon
                XEndo.betrieb.ansprechpartner.adresse.faxnummer = DModell.AktuellerBetrieb.Kontakt.Fax
                ' The business number is trimmed and its first two characters are dropped. A value
                ' shorter than two characters after trimming makes Substring throw
                ' ArgumentOutOfRangeException.
                XEndo.betrieb.betriebsnummer = DModell.AktuellerBetrieb.BetriebsNummer.Trim.Substring(2)
                ' With the support configuration, a fixed number replaces the one just computed.
                If DModell.IstSupportConfig Then
                    XEndo.betrieb.betriebsnummer = "27603999LWK9080002"
                End If

                XEndo.betrieb.betriebsstaette = New betriebsstaette
                XEndo.betrieb.betriebsstaette.adresse = New adresse
                XEndo.betrieb.betriebsstaette.adresse.nachname = DModell.AktuellerBetrieb.Kontakt.Name
                XEndo.betrieb.betriebsstaette.adresse.vorname = DModell.AktuellerBetrieb.Kontakt.Vorname
                XEndo.betrieb.betriebsstaette.adresse.ort = DModell.AktuellerBetrieb.Kontakt.Ort
                XEndo.betrieb.betriebsstaette.adresse.plz = DModell.AktuellerBetrieb.Kontakt.PLZ
                XEndo.betrieb.betriebsstaette.adresse.strasse = DModell.AktuellerBetrieb.Kontakt.Strasse
                XEndo.duengebedarf = New duengebedarf
                XEndo.duengebedarf.bezugsjahr = DModell.AktuellesJahr
                XEndo.duengebedarf.duengejahrbeginn = duengejahrbeginn.JANUAR
            End If


            ' The schlag entries of this call; in the nested call this list is the return value.
            Dim SchlagListe As New List(Of schlag)

            For Each Schlag In Schlgliste

                Dim einSchlag As New schlag
                einSchlag.schlagname = Schlag.Name
                If Kulturwechsel Then
                    ' In the nested call every field counts as restricted and reports a
                    ' restriction of 0 with its Specified flag set.
                    IstDuengeverbot = True
                    ' Nested fields get NutzNummer * 1000 + SchlagNr, so use 3 of field 42 becomes
                    ' 3042. This keeps them apart from first-use numbers, which are the plain
                    ' SchlagNr, as long as SchlagNr stays below 1000.
                    einSchlag.schlagnummer = (Schlag.NutzNummer * 1000) + Schlag.SchlagNr
                    einSchlag.nrestriktionkgproha = 0
                    einSchlag.nrestriktionkgprohaSpecified = True
                Else
                    einSchlag.schlagnummer = Schlag.SchlagNr
                End If

                einSchlag.flaeche = Schlag.Flaeche
                einSchlag.flik = Schlag.FLIK
                einSchlag.nkulisse = Schlag.Nitratgebiet
                ' The xxxSpecified flags follow the XmlSerializer convention: when False, the
                ' matching optional element is left out of the XML.
                einSchlag.nkulisseSpecified = True

                einSchlag.pkulisse = Schlag.Phosphatgebiet
                einSchlag.pkulisseSpecified = True

                ' IstDuengeverbot and IstKompost are declared outside the loop, so one field is
                ' enough to set the business-wide flag written after the loop.
                If Schlag.DuenegeVerbot > 0 OrElse Schlag.GuelleVerbot > 0 Then
                    IstDuengeverbot = True
                    ' All areas are in ha (FlaecheAr is the area cut down to whole ar). Example:
                    ' Flaeche 2 and bans adding up to 0.5 give 170 / 2 * 1.5 = 127.5. If Flaeche
                    ' is 0, the Double result is infinite and CDec throws OverflowException.
                    einSchlag.nrestriktionkgproha = Math.Round(CDec(170 / Schlag.Flaeche * (Schlag.FlaecheAr - (Schlag.DuenegeVerbot + Schlag.GuelleVerbot))), 6)
                    einSchlag.nrestriktionkgprohaSpecified = True


                End If

                Dim IstHB As Boolean
                ' Any catch-crop setting other than keine sets the flag passed on to
                ' OrganischeVorjahresduengung.
                If Schlag.ZwischenfruchtAnbau <> ZwischenfruchtAnbau.keine Then
                    IstHB = True
                End If


                Dim WgVorjahr = Schlag.OrganischeVorjahresduengung(IstHB)

                If Not IsNothing(WgVorjahr) Then
                    Dim VorJahresDuengung As Decimal = 0
                    Dim KompostNvorein1Jahr As Decimal = 0
                    Dim KompostNvorein2Jahr As Decimal = 0
                    Dim KompostNvorein3Jahr As Decimal = 0


                    ' Sums N from the returned details. Compost is split by booking year one, two
                    ' or three years back; other organic and all mineral fertiliser go into one
                    ' total. Compost from any other year is not counted at all.
                    For Each WG In WgVorjahr.DetailListe


                        Dim WD As WirtschaftsDuenger = TryCast(WG.Detail.Mittel, WirtschaftsDuenger)
                        Dim MD As MineralDuenger = TryCast(WG.Detail.Mittel, MineralDuenger)

                        If Not WD Is Nothing Then
                            If WD.ReferenzTyp.IstKompost Then
                                ' The year comes from the collective booking's first date. Compost
                                ' from one year before the current year goes to the one-year
                                ' total, and compost from three years before goes to the
                                ' three-year total.
                                If WG.Detail.Sammelbuchung.FirstDate.Year = (DModell.AktuellesJahr - 1) Then
                                    KompostNvorein1Jahr = KompostNvorein1Jahr + (WG.Detail.Menge * WD.NGehalt)

                                ElseIf WG.Detail.Sammelbuchung.FirstDate.Year = (DModell.AktuellesJahr - 2) Then
                                    KompostNvorein2Jahr = KompostNvorein2Jahr + (WG.Detail.Menge * WD.NGehalt)

                                ElseIf WG.Detail.Sammelbuchung.FirstDate.Year = (DModell.AktuellesJahr - 3) Then
                                    KompostNvorein3Jahr = KompostNvorein3Jahr + (WG.Detail.Menge * WD.NGehalt)
                                End If
                            Else
                                ' Organic N is Menge times NGehalt, so 20 at 4 gives 80.
                                VorJahresDuengung = VorJahresDuengung + (WG.Detail.Menge * WD.NGehalt)

                            End If
                        Else
                            If Not MD Is Nothing Then
                                ' Mineral N uses GrundMenge and a percent content: 300 at 27 gives
                                ' 300 * 27 / 100 = 81.
                                VorJahresDuengung = VorJahresDuengung + (WG.Detail.GrundMenge * MD.NGehalt / 100)
                            End If
                        End If


                    Next

                    ' Only positive totals are written, so a field without such bookings carries
                    ' none of these elements.
                    If VorJahresDuengung > 0 Then
                        einSchlag.norgduengungvorjahr = VorJahresDuengung
                        einSchlag.norgduengungvorjahrSpecified = True
                    End If

                    If KompostNvorein1Jahr > 0 Then
                        einSchlag.nkompostvoreinemjahr = KompostNvorein1Jahr
                        einSchlag.nkompostvoreinemjahrSpecified = True
                        IstKompost = True
                    End If

                    If KompostNvorein2Jahr > 0 Then
                        einSchlag.nkompostvorzweijahren = KompostNvorein2Jahr
                        einSchlag.nkompostvorzweijahrenSpecified = True
                        IstKompost = True
                    End If

                    If KompostNvorein3Jahr > 0 Then
                        einSchlag.nkompostvordreijahren = KompostNvorein3Jahr
                        einSchlag.nkompostvordreijahrenSpecified = True
                        IstKompost = True
                    End If


                End If
                ' Nutzungsart follows the crop category key: A is arable, F grassland, and G or H
                ' horticulture.
                Select Case Schlag.Hauptkultur.Kulturgruppe.KulturKategorie.Key
                    Case "A"
                        einSchlag.nutzungsart = nutzungsart.ACKER
                    Case "F"
                        einSchlag.nutzungsart = nutzungsart.GRUENLAND
                    Case "G", "H"
                        einSchlag.nutzungsart = nutzungsart.GARTENBAU
                    Case Else
                        ' Other keys still count as horticulture when the crop group Id contains
                        ' this fixed fragment; all remaining keys get KEINEAUFZEICHNUNGSPFLICHT.
                        If Schlag.Hauptkultur.Kulturgruppe.Id.ToString.Contains("-0008-000000000067") Then
                            einSchlag.nutzungsart = nutzungsart.GARTENBAU
                        Else
                            einSchlag.nutzungsart = nutzungsart.KEINEAUFZEICHNUNGSPFLICHT
                        End If
                End Select

                Dim BodenUntersuchungsListe As New List(Of bodenuntersuchung)


                ' Only the first soil-test assignment is exported. Without one, the field gets an
                ' empty bodenuntersuchungen array.
                Dim BU = Schlag.BodenUntersuchungsZuordnungen.FirstOrDefault
                If Not BU Is Nothing Then
                    Dim Bodendaten As New bodenuntersuchung
                    Bodendaten.phwert = BU.Probe.pHWert
                    ' P and K are rounded to five decimals, while the oxide values are passed
                    ' through as stored.
                    Bodendaten.gehaltp = Math.Round(BU.Probe.PGehalt, 5)
                    Bodendaten.gehaltp2o5 = BU.Probe.P2O5Gehalt
                    Bodendaten.gehaltk = Math.Round(BU.Probe.KGehalt, 5)

                    Bodendaten.gehaltkSpecified = True

                    Bodendaten.gehaltk2o = BU.Probe.K2OGehalt
                    Bodendaten.gehaltk2oSpecified = True

                    ' Mg and MgO are written only for a positive Mg content. MgO is Mg times
                    ' 1.658, so 6 becomes 9.948.
                    If BU.Probe.MgGehalt > 0 Then
                        Bodendaten.gehaltmg = BU.Probe.MgGehalt
                        Bodendaten.gehaltmgSpecified = True

                        Bodendaten.gehaltmgo = BU.Probe.MgGehalt * 1.658
                        Bodendaten.gehaltmgoSpecified = True

                    End If
                    Bodendaten.analysedatum = BU.Probe.Datum
                    Bodendaten.analysenr = BU.Probe.ProbenNr
                    ' Humus comes from the sample if positive, else from the field if positive.
                    ' Otherwise the property keeps whatever the new object holds.
                    If BU.Probe.Humus > 0 Then
                        Bodendaten.humusgehalt = BU.Probe.Humus
                    Else
                        If Schlag.Humusgehalt > 0 Then
                            Bodendaten.humusgehalt = Schlag.Humusgehalt
                        End If
                    End If

                    ' Upper bounds are inclusive: 4 is HUMUSARM, 8 is STARK_HUMOS, 8.1 is
                    ' SEHR_STARK_HUMOS, 30 is ANMOORIG and 30.1 is NIEDERMOOR.
                    If Bodendaten.humusgehalt <= 4 Then
                        Bodendaten.humusklasse = humusklasse.HUMUSARM
                    ElseIf Bodendaten.humusgehalt <= 8 Then
                        Bodendaten.humusklasse = humusklasse.STARK_HUMOS
                    ElseIf Bodendaten.humusgehalt <= 15 Then
                        Bodendaten.humusklasse = humusklasse.SEHR_STARK_HUMOS
                    ElseIf Bodendaten.humusgehalt <= 30 Then
                        Bodendaten.humusklasse = humusklasse.ANMOORIG
                    Else
                        Bodendaten.humusklasse = humusklasse.NIEDERMOOR
                    End If

                    ' Without a soil type on the sample, a fixed group name is sent.
                    If Not BU.Probe.Bodenart Is Nothing Then
                        Bodendaten.bodenartgruppe = BU.Probe.Bodenart.Name

                    Else
                        Bodendaten.bodenartgruppe = "lehmiger Sand"
                    End If

                    BodenUntersuchungsListe.Add(Bodendaten)

                End If

                einSchlag.bodenuntersuchungen = BodenUntersuchungsListe.ToArray


                SchlagListe.Add(einSchlag)

                Dim AnbauListe As New List(Of anbau)


                ' The main call returns the preceding-crop, autumn or catch-crop entries and the
                ' entry for the crop itself, numbered from 1 up to ANR.LfdNr.
                Dim ANR = AnbauErstellen(Schlag, AnbauTypen.Hauptfrucht, Nothing)

                AnbauListe.AddRange(ANR.AnbauListe)
                Dim AnbauNR = ANR.LfdNr

                ' If the main crop was not found, HKultur is Nothing, the comparison yields
                ' Nothing and the If is skipped. Grassland main crops skip the follow fields as
                ' well.
                If ANR.HKultur?.IstGrünland = False Then
                    ' Schlag is reassigned to walk the FolgeSchlag chain of this field only. The
                    ' outer For Each still moves to the next list element afterwards.
                    While Not Schlag.FolgeSchlag Is Nothing
                        Schlag = Schlag.FolgeSchlag
                        ' The walk stops at a follow use (NutzNummer above 0) whose harvest year
                        ' lies after the current year. Follow fields with NutzNummer 0 do not stop
                        ' it.
                        If Schlag.NutzNummer > 0 AndAlso Schlag.Erntejahr > DModell.AktuellesJahr Then
                            Exit While
                        End If

                        ' The previous result's crop is the predecessor, so each follow field is
                        ' compared with the one directly before it. After a switch or an unknown
                        ' crop the predecessor is Nothing, and no comparison is made.
                        ANR = AnbauErstellen(Schlag, AnbauTypen.WeiterErmitteln, ANR.HKultur)
                        ' Only the first returned entry is kept and numbered on from the main
                        ' call. For example, main LfdNr 3 gives 4, and the next follow field gets
                        ' 5.
                        If ANR.AnbauListe.Count > 0 Then
                            AnbauNR = AnbauNR + 1
                            Dim AbNR = ANR.AnbauListe(0)
                            AbNR.lfdnr = AnbauNR
                            AnbauListe.Add(AbNR)
                        End If



                    End While

                End If
                einSchlag.anbauten = AnbauListe.ToArray
            Next
            ' In the nested call this is the object the top-level call stores below before
            ' recursing. Restriction and compost flags found for KulturWechselListe fields are
            ' therefore added to it rather than replacing it.
            Dim BtEb As betriebsdaten = If(Kulturwechsel, XEndo.duengebedarf.betriebsdaten, New betriebsdaten)

            If IstKompost Then
                BtEb.kompostausgebracht = True

            End If
            If IstMist Then
                BtEb.andereduengerausgebracht = True
            End If
            If IstDuengeverbot Then
                BtEb.duengungsoderbeweidungseinschraenkungen = True
            End If
            ' This assignment must come before the nested call, which reads the object back from
            ' XEndo.
            XEndo.duengebedarf.betriebsdaten = BtEb

            If Kulturwechsel = False Then
                If KulturWechselListe.Count > 0 Then
                    ' ToList passes a copy because AnbauErstellen may append to KulturWechselListe
                    ' during the nested run, and changing a List while For Each walks it throws.
                    ' The nested call skips this block, so there is only one level of recursion.
                    SchlagListe.AddRange(ModellErstellen(KulturWechselListe.ToList, True))
                End If
            End If


            If Kulturwechsel Then
                Return SchlagListe
            Else
                XEndo.duengebedarf.schlaege = SchlagListe.ToArray

                DüngerlistenEintragen()
                ' If ShowUnbekannteKulturen returns False, the run ends without writing a file.
                If Not ShowUnbekannteKulturen() Then
                    Return Nothing
                End If

                ' DüngerlistenEintragen has just reset this flag and sets it again for any organic
                ' fertiliser without ReferenzTyp.
                If AbbruchKriteriumGefunden = False Then
                    Dim SaveDialog As New SaveFileDialog
                    SaveDialog.Filter = "EndoSH-XML|*.xml"
                    SaveDialog.RestoreDirectory = True
                    ' The suggested file name carries the current year.
                    SaveDialog.FileName = $"EndoSHExport{DModell.AktuellesJahr}.xml"
                    If SaveDialog.ShowDialog() = DialogResult.OK Then
                        Dim XmlSerial As New XmlSerializer(GetType(endo))


                        ' FileMode.Create replaces an existing file of the same name.
                        Using fs As FileStream = File.Open(SaveDialog.FileName(), FileMode.Create)
                            XmlSerial.Serialize(fs, XEndo)

                        End Using

                        ' The serialised text is read back and written again so that two text
                        ' replacements can be applied to it.
                        Dim myFile As StreamReader = File.OpenText(SaveDialog.FileName())

                        Dim myString As String = myFile.ReadToEnd()
                        myFile.Close()


                        Dim SW = File.CreateText(SaveDialog.FileName)
                        ' For years before 2022, the element for autumn N is given the other name.
                        If DModell.AktuellesJahr < 2022 Then
                            myString = myString.Replace("n-ausnutzung-aus-herbstduengung", "n-verfuegbar-aus-herbstduengung")
                        End If
                        ' If the text holds exactly this declaration, it is replaced by one naming
                        ' UTF-8; otherwise the text is written unchanged. File.CreateText writes
                        ' UTF-8 and overwrites the file.
                        SW.Write(myString.Replace("<?xml version=""1.0""?>", $"<?xml version=""1.0""  encoding=""UTF-8""?>"))
                        SW.Close()

                    End If

                End If
                ' The top-level call returns Nothing on every path; only the nested call's list is
                ' used by a caller.
                Return Nothing
            End If

        End Function




        ''' <summary>
        ''' Builds the anbau entries for one field: a preceding-crop entry for a first arable main
        ''' crop, an autumn-sowing or catch-crop entry, then the entry for the crop itself. It also
        ''' collects current-year fertilisations, adds new fertilisers to WDungliste and MDungliste,
        ''' notes unknown crops, and diverts vegetable/non-vegetable switches to KulturWechselListe.
        ''' </summary>
        Private Function AnbauErstellen(PSchlag As GrundDaten.Schlaege.Schlag, AnbauTyp As AnbauTypen, Voranbau As KulturNDS) As AnbauRückgabe
            Dim AR As New AnbauRückgabe
            Dim eadn As New anbau
            Dim HauptKultur As KulturNDS = Nothing
            Dim VorKultur As KulturNDS = Nothing

            Dim IstGemüse As Boolean
            Dim Anbaunummer As Integer


            ' An unknown AltId leaves HauptKultur Nothing. The crop is then recorded as unknown,
            ' and no entry for it is appended.
            If KulturListe.ContainsKey(PSchlag.Hauptkultur.AltId) Then
                HauptKultur = KulturListe(PSchlag.Hauptkultur.AltId)
            End If


            Dim Duengungen As New List(Of duengung)
            Dim NausherbstduengungAnrechnen As Double

            For Each BZ In PSchlag.BuchungsZuordnungen.Values
                ' Deleted assignments, deleted collective bookings and deleted details are all
                ' skipped.
                If BZ.geloescht = False AndAlso BZ.Sammelbuchung.geloescht = False Then
                    For Each Detail In BZ.Sammelbuchung.Details
                        If Detail.geloescht = False Then
                            ' Bookings of the current year become duengung entries; earlier ones
                            ' can only feed the autumn N credit below.
                            If BZ.Datum.Year = DModell.AktuellesJahr Then


                                If TypeOf Detail.Mittel Is WirtschaftsDuenger Then
                                    If Not WDungliste.Contains(CType(Detail.Mittel, WirtschaftsDuenger)) Then
                                        WDungliste.Add(CType(Detail.Mittel, WirtschaftsDuenger))
                                    End If
                                    Dim NeueDuengung As New duengung
                                    NeueDuengung.aufbringdatum = BZ.Datum.Date
                                    NeueDuengung.duengerbezeichnung = Detail.Mittel.Name
                                    NeueDuengung.duengerbezeichnungbetrieb = Detail.Mittel.Name
                                    NeueDuengung.naehrstofftraegerart = naehrstofftraegerart.WIRTSCHAFTSDUENGER
                                    ' The per-ha amount is GrundMenge / 1000, scaled by the share
                                    ' of the field that was spread. For example, 20000 spread on 2
                                    ' of 4 ha gives 20 * 2 / 4 = 10.
                                    NeueDuengung.mengeineinheitnaehrstofftraegerproha = (Detail.GrundMenge / 1000) * BZ.Einsatzflaeche / BZ.Schlag.Flaeche


                                    Dim WirtschaftsDFD As WirtschaftsDuenger = CType(Detail.Mittel, WirtschaftsDuenger)


                                    If WirtschaftsDFD.IstMist Then
                                        NeueDuengung.mistduengung = True
                                    Else
                                        NeueDuengung.mistduengung = False
                                    End If
                                    NeueDuengung.mistduengungSpecified = True


                                    ' Entries with the same date and the same fertiliser name are
                                    ' merged by adding their amounts, so two 10 entries on one day
                                    ' become 20.
                                    Dim DuengungInListe = (From D In Duengungen Where D.aufbringdatum = NeueDuengung.aufbringdatum AndAlso D.duengerbezeichnungbetrieb = NeueDuengung.duengerbezeichnungbetrieb).FirstOrDefault
                                    If IsNothing(DuengungInListe) Then
                                        Duengungen.Add(NeueDuengung)
                                    Else
                                        DuengungInListe.mengeineinheitnaehrstofftraegerproha += NeueDuengung.mengeineinheitnaehrstofftraegerproha

                                    End If

                                ElseIf TypeOf Detail.Mittel Is MineralDuenger Then
                                    If Not MDungliste.Contains(CType(Detail.Mittel, MineralDuenger)) Then
                                        MDungliste.Add(CType(Detail.Mittel, MineralDuenger))
                                    End If
                                    Dim NeueDuengung As New duengung
                                    NeueDuengung.aufbringdatum = BZ.Datum.Date
                                    NeueDuengung.duengerbezeichnung = Detail.Mittel.Name
                                    NeueDuengung.duengerbezeichnungbetrieb = Detail.Mittel.Name
                                    NeueDuengung.naehrstofftraegerart = naehrstofftraegerart.MINERALDUENGER
                                    ' Mineral amounts divide GrundMenge by 100 instead, so 300
                                    ' spread on the whole field gives 3.
                                    NeueDuengung.mengeineinheitnaehrstofftraegerproha = (Detail.GrundMenge / 100) * BZ.Einsatzflaeche / BZ.Schlag.Flaeche
                                    'Nicht schön, geht aber  so

                                    NeueDuengung.mistduengung = False
                                    NeueDuengung.mistduengungSpecified = True


                                    ' Mineral entries merge on date and duengerbezeichnung, which
                                    ' holds the same name as duengerbezeichnungbetrieb.
                                    Dim DuengungInListe = (From D In Duengungen Where D.aufbringdatum = NeueDuengung.aufbringdatum AndAlso D.duengerbezeichnung = NeueDuengung.duengerbezeichnung).FirstOrDefault
                                    If IsNothing(DuengungInListe) Then
                                        Duengungen.Add(NeueDuengung)
                                    Else
                                        DuengungInListe.mengeineinheitnaehrstofftraegerproha += NeueDuengung.mengeineinheitnaehrstofftraegerproha

                                    End If


                                End If

                            Else
                                ' This applies only to a main-crop call with a known crop needing
                                ' autumn N. Organic fertiliser booked in the previous year then
                                ' counts towards nausnutzungausherbstduengung.
                                If AnbauTyp = AnbauTypen.Hauptfrucht AndAlso Not HauptKultur Is Nothing AndAlso HauptKultur.HerbstBedarf AndAlso BZ.Datum.Year = DModell.AktuellesJahr - 1 AndAlso TypeOf Detail.Mittel Is WirtschaftsDuenger Then

                                    Dim WD = CType(Detail.Mittel, WirtschaftsDuenger)
                                    ' The credit is Nwirksam times GrundMenge / 1000, so 2.5 and
                                    ' 20000 add 50.
                                    NausherbstduengungAnrechnen = NausherbstduengungAnrechnen + (WD.Nwirksam("A", 0) * Detail.GrundMenge / 1000)

                                End If
                            End If
                        End If
                    Next
                End If
            Next



            If Not IsNothing(HauptKultur) Then

                ' If the predecessor has a different vegetable flag, the field is handed to
                ' KulturWechselListe and returns no entries and no HKultur. The chain walk then
                ' continues without a predecessor.
                If Not Voranbau Is Nothing Then
                    If Voranbau.IstGemüse <> HauptKultur.IstGemüse Then
                        KulturWechselListe.Add(PSchlag)

                        AR.AnbauTyp = AnbauTypen.KulturbereichWechselZweite
                        Return AR
                    End If
                End If
                AR.HKultur = HauptKultur

                ' The preceding-crop entry, numbered 1, exists only for a first arable main crop.
                ' Grassland, vegetables, strawberries and follow fields do not get one.
                If HauptKultur.IstGrünland = False AndAlso
                    AnbauTyp <> AnbauTypen.WeiterErmitteln AndAlso
                    HauptKultur.IstErdbeere = False AndAlso
                    HauptKultur.IstGemüse = False Then
                    Dim Vanbau = VorkulturErmitteln(PSchlag, HauptKultur)
                    Anbaunummer = 1
                    Vanbau.lfdnr = Anbaunummer

                    AR.AnbauListe.Add(Vanbau)
                End If

                If HauptKultur.IstGrünland Then
                    eadn.fruchtklasse = fruchtklasse.GRUENLAND

                    Dim Leg As String
                    ' Legume share bands: 5 and 5.005 give 0-5 %, 10 gives 6-10 %, 20 gives 11-20
                    ' %, and 20.5 gives 21-100 %.
                    If PSchlag.Leguminosenanteil < 5.01 Then
                        Leg = "0-5 %"
                    ElseIf PSchlag.Leguminosenanteil < 10.01 Then
                        Leg = "6-10 %"
                    ElseIf PSchlag.Leguminosenanteil < 20.01 Then
                        Leg = "11-20 %"
                    Else
                        Leg = "21-100 %"
                    End If
                    eadn.leguminosenanteil = Leg

                    ' IstGemüse here decides whether the crop's own entry is appended at the end;
                    ' it is set for grassland too.
                    IstGemüse = True
                ElseIf HauptKultur.IstGemüse OrElse HauptKultur.IstErdbeere Then
                    eadn.fruchtklasse = fruchtklasse.GARTENBAU

                    ' folie becomes True only for early-forced fields, but it is always marked as
                    ' specified, so False is written otherwise.
                    If PSchlag.IstVerfrueht Then
                        eadn.folie = True
                    End If
                    eadn.folieSpecified = True

                    If VorKultur Is Nothing Then
                        ' VorKultur is assigned only here, so the preceding crop comes from the
                        ' field's Vorkultur. An unknown one leaves gartenbauvorfrucht unset.
                        If KulturListe.ContainsKey(PSchlag.Vorkultur.AltId) Then
                            VorKultur = KulturListe(PSchlag.Vorkultur.AltId)
                        End If
                    End If
                    If Not VorKultur Is Nothing Then
                        eadn.gartenbauvorfrucht = GetVorfruchtGemüse(VorKultur)
                    End If

                    eadn.kulturfolge = 1
                    ' Follow fields are numbered by their use, so NutzNummer 2 gives kulturfolge 2
                    ' and vorkulturlfdnr 1. They are appended only if NutzNummer is above 0 and
                    ' the harvest year is the current one.
                    If AnbauTyp = AnbauTypen.WeiterErmitteln Then
                        eadn.fruchtklasse = fruchtklasse.GARTENBAU
                        If PSchlag.NutzNummer > 0 AndAlso PSchlag.Erntejahr = DModell.AktuellesJahr Then
                            IstGemüse = True
                        End If

                        eadn.vorkulturlfdnr = PSchlag.NutzNummer - 1
                        eadn.kulturfolge = PSchlag.NutzNummer
                    Else
                        IstGemüse = True
                    End If
                    eadn.kulturfolgeSpecified = True
                    eadn.anbauflaeche = PSchlag.Flaeche
                    eadn.anbauflaecheSpecified = True

                Else

                    ' Arable follow fields become ZWEITEFRUCHT under the same use and year
                    ' condition, while first calls give ERSTEFRUCHT.
                    If AnbauTyp = AnbauTypen.WeiterErmitteln Then

                        eadn.fruchtklasse = fruchtklasse.ZWEITEFRUCHT

                        If PSchlag.NutzNummer > 0 AndAlso PSchlag.Erntejahr = DModell.AktuellesJahr Then
                            IstGemüse = True

                        End If


                    Else
                        eadn.fruchtklasse = fruchtklasse.ERSTEFRUCHT
                        IstGemüse = True

                    End If

                End If
                eadn.fruchtklasseSpecified = True

                'Herbstansaat ermitteln
                If PSchlag.NutzNummer <= 0 Then


                    ' Autumn handling runs only for first-use fields. Crops with autumn need get
                    ' an autumn-sowing entry with the next number; others may get a catch crop.
                    If HauptKultur.HerbstBedarf Then
                        Dim HA = HerbstAnsaatErmitteln(PSchlag, HauptKultur, PSchlag.Erntejahr)

                        Anbaunummer = Anbaunummer + 1

                        HA.lfdnr = Anbaunummer
                        AR.AnbauListe.Add(HA)

                    Else

                        Dim ZF = ZwischenfruchtErmitteln(PSchlag, PSchlag.Erntejahr)

                        ' For vegetables, the catch crop only supplies the gartenbauvorfrucht
                        ' text, replacing any value set from Vorkultur above. Other crops get a
                        ' catch-crop entry carrying the same current-year fertilisations as the
                        ' main entry.
                        If HauptKultur.IstGemüse Then
                            If Not ZF Is Nothing Then
                                eadn.gartenbauvorfrucht = ZF.ernterueckstand.ToString
                            End If
                        Else

                            If Not ZF Is Nothing Then
                                Anbaunummer = Anbaunummer + 1
                                ZF.lfdnr = Anbaunummer

                                ZF.duengungen = New anbauDuengungen
                                ZF.duengungen.duengung = Duengungen.ToArray

                                AR.AnbauListe.Add(ZF)

                            End If
                        End If
                    End If
                End If

                eadn.fruchtart = HauptKultur.FruchtID
                eadn.fruchtartbezeichnung = HauptKultur.Name
                eadn.ertrag = PSchlag.RealErtrag


                ' Yield falls back from the real yield to the field's yield and then to the crop's
                ' default, each time the value is 0.
                If eadn.ertrag = 0 Then
                    eadn.ertrag = PSchlag.Ertrag
                End If
                If eadn.ertrag = 0 Then
                    eadn.ertrag = PSchlag.Hauptkultur.Ertrag
                End If

                eadn.ertragSpecified = True

                eadn.bezugszeitraum = DModell.AktuellesJahr


                ' The crude-protein share is sent only when the table gives a positive value.
                If HauptKultur.RPnormal > 0 Then
                    eadn.rpgehaltprozent = (HauptKultur.RPnormal)
                    eadn.rpgehaltprozentSpecified = True
                End If


                ' Harvest residue is set only when the table has a residue entry. A crop name
                ' containing Stroh marks it ABGEFAHREN; otherwise it is VERBLEIBT.
                If Not String.IsNullOrWhiteSpace(HauptKultur.ErnteRest) Then
                    If PSchlag.Hauptkultur.Name.Contains("Stroh") Then
                        eadn.ernterueckstand = ernterueckstand.ABGEFAHREN
                    Else
                        eadn.ernterueckstand = ernterueckstand.VERBLEIBT
                    End If
                    eadn.ernterueckstandSpecified = True
                End If
            Else
                ' Each unknown crop is listed once in UnbekannteKulturen. eadn then stays unfilled
                ' and is not appended.
                If Not UnbekannteKulturen.Contains(PSchlag.Hauptkultur) Then
                    UnbekannteKulturen.Add(PSchlag.Hauptkultur)
                End If

            End If

            ' Nmin is attached to main-crop calls, ZweiteFrucht calls and any horticulture entry,
            ' and only when the field has a current Nmin value.
            If AnbauTyp = AnbauTypen.Hauptfrucht OrElse AnbauTyp = AnbauTypen.ZweiteFrucht OrElse eadn.fruchtklasse = fruchtklasse.GARTENBAU Then

                Dim AktuellerNmin = PSchlag.AktuellerNmin
                If Not IsNothing(AktuellerNmin) Then
                    eadn.nmin = AktuellerNmin.NminWert.Value
                    eadn.nminSpecified = True
                End If
            End If


            ' For a main crop needing autumn N, the credit is written even when it is 0.
            ' WgGefunden is set only for a positive credit.
            If Not IsNothing(HauptKultur) AndAlso HauptKultur.HerbstBedarf AndAlso AnbauTyp = AnbauTypen.Hauptfrucht Then

                eadn.nausnutzungausherbstduengung = Math.Round(NausherbstduengungAnrechnen, 5)
                eadn.nausnutzungausherbstduengungSpecified = True
                If NausherbstduengungAnrechnen > 0 Then
                    AR.WgGefunden = True
                End If
            End If

            ' Every entry gets a duengungen element. With no fertilisations and a year after 2021,
            ' it states that none took place.
            Dim DuengerUd As New anbauDuengungen

            eadn.duengungen = DuengerUd


            If Duengungen.Count > 0 Then
                eadn.duengungen.duengung = Duengungen.ToArray

            Else
                If DModell.AktuellesJahr > 2021 Then
                    eadn.duengungen.keineaktiveduengung = True
                    eadn.duengungen.keineaktiveduengungSpecified = True

                End If

            End If

            ' The crop's own entry takes the next number, e.g. preceding crop 1, autumn sowing 2,
            ' main crop 3. A vegetable main crop without extra entries gets 1.
            Anbaunummer = Anbaunummer + 1

            eadn.lfdnr = Anbaunummer
            AR.LfdNr = Anbaunummer


            ' Entries not flagged above, such as unknown crops or follow fields of other years,
            ' are dropped, although LfdNr has still advanced.
            If IstGemüse Then
                AR.AnbauListe.Add(eadn)
            End If

            Return AR

        End Function


        ''' <summary>
        ''' Builds the autumn-sowing entry for a crop with autumn need from the main crop's data and
        ''' a sowing-date class.
        ''' </summary>
        Private Function HerbstAnsaatErmitteln(Schlag As GrundDaten.Schlaege.Schlag, HKult As KulturNDS, Jahr As Integer) As anbau

            Dim BZs = (From BE As BuchungsZuordnung In Schlag.BuchungsZuordnungen.Values Where BE.Anzeigen AndAlso BE.Sammelbuchung.Bereich = BuchungsBereich.Ernte)
            Dim adn As New anbau
            adn.fruchtklasse = fruchtklasse.HERBSTANSAAT
            adn.fruchtklasseSpecified = True
            adn.fruchtart = HKult.FruchtID
            adn.fruchtartbezeichnung = HKult.Name
            adn.ertrag = Schlag.Ertrag
            adn.ertragSpecified = True
            If Not String.IsNullOrWhiteSpace(HKult.ErnteRest) Then
                If Schlag.Hauptkultur.Name.Contains("Stroh") Then
                    adn.ernterueckstand = ernterueckstand.ABGEFAHREN
                Else
                    adn.ernterueckstand = ernterueckstand.VERBLEIBT
                End If

                adn.ernterueckstandSpecified = True
            End If

            adn.ertrag = Schlag.Ertrag
            ' The period joins the previous and the given year with a slash.
            adn.bezugszeitraum = Jahr - 1 & "/" & Jahr


            ' The default sowing class depends on the crop group code: BRSNW gets nach1509, all
            ' others nach0110. A matching harvest-area booking can override it below.
            If Schlag.Hauptkultur.Kulturgruppe.PSCode = "BRSNW" Then
                adn.aussaattermin = aussaattermin.nach1509
            Else
                adn.aussaattermin = aussaattermin.nach0110
            End If


            For Each be In BZs

                For Each BD In be.Sammelbuchung.Details
                    Dim ZF = TryCast(BD, BeDetail)
                    If Not ZF Is Nothing Then
                        If Not ZF.IstZwischenfrucht Then
                            ' Non-catch-crop details in harvest-area bookings dated before the
                            ' current year set the sowing class. If there are several, the last
                            ' one read wins.
                            If be.Datum.Year < DModell.AktuellesJahr Then

                                adn.aussaattermin = GetAussaattermin(be)

                            End If
                        End If
                    End If
                Next


            Next

            adn.aussaatterminSpecified = True


            Return adn
        End Function
        ''' <summary>
        ''' Builds the previous-year preceding-crop entry. It uses the linked previous field if
        ''' there is one, else the field's Vorkultur.
        ''' </summary>
        Private Function VorkulturErmitteln(Schlag As GrundDaten.Schlaege.Schlag, HKult As KulturNDS) As anbau

            Dim VorKultur As KulturNDS

            Dim vadn As New anbau
            vadn.bezugszeitraum = DModell.AktuellesJahr - 1

            Dim VSchlag = Schlag.Vorschlag

            If Not IsNothing(VSchlag) Then
                If KulturListe.ContainsKey(VSchlag.Hauptkultur.AltId) Then
                    VorKultur = KulturListe(VSchlag.Hauptkultur.AltId)
                    ' For a vegetable main crop, the class comes from the table's FruchtKlasse
                    ' text; otherwise it comes from the vegetable, strawberry, cabbage and
                    ' grassland flags.
                    If Not HKult Is Nothing AndAlso HKult.IstGemüse Then

                        If VorKultur.FruchtKlasse = "Nebenfrucht" Then

                            vadn.fruchtklasse = fruchtklasse.GARTENBAUVORFRUCHTGARTENBAU
                        ElseIf VorKultur.FruchtKlasse = "Hauptfrucht" Then
                            vadn.fruchtklasse = fruchtklasse.GARTENBAUVORFRUCHTACKERBAU
                        Else
                            vadn.fruchtklasse = fruchtklasse.GARTENBAUVORFRUCHTGRUENLAND

                        End If
                    Else
                        If VorKultur.IstGemüse OrElse VorKultur.IstErdbeere OrElse VorKultur.IstKohl Then
                            vadn.fruchtklasse = fruchtklasse.VORFRUCHTGARTENBAU
                        ElseIf VorKultur.IstGrünland Then
                            vadn.fruchtklasse = fruchtklasse.GRUENLAND
                        Else
                            vadn.fruchtklasse = fruchtklasse.VORFRUCHTACKERBAU

                        End If
                    End If

                    ' Residue defaults to VERBLEIBT when the table has no residue entry, unlike
                    ' the main-crop entry, where it stays unspecified.
                    If Not String.IsNullOrWhiteSpace(VorKultur.ErnteRest) Then
                        If VSchlag.Hauptkultur.Name.Contains("Stroh") Then
                            vadn.ernterueckstand = ernterueckstand.ABGEFAHREN
                        Else
                            vadn.ernterueckstand = ernterueckstand.VERBLEIBT
                        End If
                    Else
                        vadn.ernterueckstand = ernterueckstand.VERBLEIBT
                    End If
                    vadn.ernterueckstandSpecified = True


                    vadn.fruchtklasseSpecified = True
                    vadn.fruchtart = VorKultur.FruchtID
                    vadn.fruchtartbezeichnung = VorKultur.Name
                    ' Uses the same yield fallback as the main crop, taken from the previous
                    ' field.
                    vadn.ertrag = VSchlag.RealErtrag
                    If vadn.ertrag = 0 Then
                        vadn.ertrag = VSchlag.Ertrag
                    End If
                    If vadn.ertrag = 0 Then
                        vadn.ertrag = VSchlag.Hauptkultur.Ertrag
                    End If
                    vadn.ertragSpecified = True

                Else
                    ' An unknown previous crop is listed, and the entry keeps only its period.
                    If Not UnbekannteKulturen.Contains(VSchlag.Hauptkultur) Then
                        UnbekannteKulturen.Add(VSchlag.Hauptkultur)
                    End If
                End If
            Else


                ' Without a previous field, the field's Vorkultur is used. If it is unknown, it is
                ' listed and the table entry with key 1 is used instead; that key must exist, or
                ' the lookup throws KeyNotFoundException.
                If KulturListe.ContainsKey(Schlag.Vorkultur.AltId) Then
                    VorKultur = KulturListe(Schlag.Vorkultur.AltId)
                Else
                    If Not UnbekannteKulturen.Contains(Schlag.Vorkultur) Then
                        UnbekannteKulturen.Add(Schlag.Vorkultur)
                    End If
                    VorKultur = KulturListe(1)
                End If

                If Not HKult Is Nothing AndAlso HKult.IstGemüse Then

                    If VorKultur.FruchtKlasse = "Nebenfrucht" Then

                        vadn.fruchtklasse = fruchtklasse.GARTENBAUVORFRUCHTGARTENBAU
                    ElseIf VorKultur.FruchtKlasse = "Hauptfrucht" Then
                        vadn.fruchtklasse = fruchtklasse.GARTENBAUVORFRUCHTACKERBAU
                    Else
                        vadn.fruchtklasse = fruchtklasse.GARTENBAUVORFRUCHTGRUENLAND
                    End If

                Else

                    ' In this branch the class always follows the FruchtKlasse text: Nebenfrucht,
                    ' Hauptfrucht, or grassland for anything else.
                    If VorKultur.FruchtKlasse = "Nebenfrucht" Then
                        vadn.fruchtklasse = fruchtklasse.VORFRUCHTGARTENBAU
                    ElseIf VorKultur.FruchtKlasse = "Hauptfrucht" Then
                        vadn.fruchtklasse = fruchtklasse.VORFRUCHTACKERBAU
                    Else
                        vadn.fruchtklasse = fruchtklasse.GRUENLAND
                    End If

                End If

                If Not String.IsNullOrWhiteSpace(VorKultur.ErnteRest) Then
                    If Schlag.Vorkultur.Name.Contains("Stroh") Then
                        vadn.ernterueckstand = ernterueckstand.ABGEFAHREN
                    Else
                        vadn.ernterueckstand = ernterueckstand.VERBLEIBT
                    End If
                Else
                    vadn.ernterueckstand = ernterueckstand.VERBLEIBT

                End If

                vadn.ernterueckstandSpecified = True


                vadn.fruchtklasseSpecified = True
                vadn.fruchtart = VorKultur.FruchtID
                vadn.fruchtartbezeichnung = VorKultur.Name
                ' The yield is the Vorkultur's own value, without the fallback used above.
                vadn.ertrag = Schlag.Vorkultur.Ertrag
                vadn.ertragSpecified = True
            End If
            Return vadn
        End Function
        ''' <summary>
        ''' Returns Nothing when the field has no catch crop. Otherwise it returns a catch-crop
        ''' entry whose residue follows the incorporation setting and whose type and sowing class
        ''' come from catch-crop bookings.
        ''' </summary>
        Private Function ZwischenfruchtErmitteln(Schlag As GrundDaten.Schlaege.Schlag, Jahr As Integer) As anbau


            Dim zadn As anbau = Nothing
            Dim HG = Schlag.ZwischenfruchtAnbau

            If HG <> ZwischenfruchtAnbau.keine Then

                zadn = New anbau
                zadn.fruchtklasse = fruchtklasse.HERBSTANSAAT
                zadn.fruchtklasseSpecified = True


                zadn.bezugszeitraum = Jahr - 1 & "/" & Jahr

                ' Spring incorporation, autumn incorporation and use-with-removal each map to
                ' their residue value; any other setting counts as ABGEFROREN.
                Select Case HG
                    Case ZwischenfruchtAnbau.Leguminose_eingearbeitet_Frühjahr, ZwischenfruchtAnbau.NichtLegu_eingearbeitet_Frühjahr
                        zadn.ernterueckstand = ernterueckstand.NICHT_ABGEFROREN_EINARBEITUNG_FRUEHJAHR
                    Case ZwischenfruchtAnbau.Legumionse_eingearbeitet_Herbst, ZwischenfruchtAnbau.NichtLegu_eingearbeitet_Herbst
                        zadn.ernterueckstand = ernterueckstand.NICHT_ABGEFROREN_EINARBEITUNG_HERBST
                    Case ZwischenfruchtAnbau.Leguminose_mit_Nutzung, ZwischenfruchtAnbau.NichtLegu_mit_Nutzung
                        zadn.ernterueckstand = ernterueckstand.ABGEFAHREN
                    Case Else
                        zadn.ernterueckstand = ernterueckstand.ABGEFROREN
                End Select

                zadn.ernterueckstandSpecified = True

                ' Every catch crop gets the fixed yield of 150.
                zadn.ertrag = 150
                zadn.ertragSpecified = True

                ' Without a matching catch-crop booking, name, type and sowing class stay unset.
                ' If there are several, the last one wins.
                Dim BZs = (From BE As BuchungsZuordnung In Schlag.BuchungsZuordnungen.Values Where BE.Anzeigen AndAlso BE.Sammelbuchung.Bereich = BuchungsBereich.Ernte)


                For Each be In BZs

                    For Each BD In be.Sammelbuchung.Details
                        Dim ZF = TryCast(BD, BeDetail)
                        If Not ZF Is Nothing Then
                            If ZF.IstZwischenfrucht Then
                                Dim ZFF = TryCast(BD.Mittel, Zwischenfrucht)
                                If Not ZFF Is Nothing Then
                                    Dim ZFN = GetZF(ZFF)

                                    zadn.fruchtartbezeichnung = ZFN.Name
                                    zadn.fruchtart = ZFN.FruchtID
                                    zadn.aussaattermin = GetAussaatterminZwischenfrucht(be)
                                    zadn.aussaatterminSpecified = True
                                End If
                            End If
                        End If
                    Next
                Next
            End If

            Return zadn

        End Function
        ''' <summary>
        ''' Turns WDungliste and MDungliste into the document's fertiliser list. An organic
        ''' fertiliser without ReferenzTyp stops the list and blocks the file save.
        ''' </summary>
        Private Sub DüngerlistenEintragen()

            Dim Dungliste As New List(Of duenger)
            Dim unvolleriste As New List(Of WirtschaftsDuenger)
            ' Reset on each run, so an earlier stop does not block this one by itself.
            AbbruchKriteriumGefunden = False


            For Each DD In WDungliste
                Dim ndüng As duenger

                If IsNothing(DD.ReferenzTyp) Then
                    AbbruchKriteriumGefunden = True
                    unvolleriste.Add(DD)
                Else


                    ndüng = New duenger
                    ndüng.artderwerte = artderwerte.ANALYSE
                    ndüng.duengerbezeichnungbetrieb = DD.Name
                    ' Digestate gets a liquid or solid label by the type Id; other categories use
                    ' the category text itself.
                    If DD.ReferenzTyp.KategorieNDS = "Gärrest" Then


                        If DD.ReferenzTyp.Id = "gäfl" Then
                            ndüng.duengerbezeichnung = "Gärrest flüssig <15%TS"
                        Else
                            ndüng.duengerbezeichnung = "Gärrest fest ≥15% TS"
                        End If

                    Else
                        ndüng.duengerbezeichnung = DD.ReferenzTyp.KategorieNDS
                    End If
                    ' Enum.Parse needs the category text to match a dunggruppe member name, or it
                    ' throws ArgumentException.
                    ndüng.dunggruppe = CType([Enum].Parse(GetType(dunggruppe), DD.ReferenzTyp.KategorieNDS), dunggruppe)
                    ndüng.dunggruppeSpecified = True

                    ndüng.naehrstofftraegerart = naehrstofftraegerart.WIRTSCHAFTSDUENGER
                    ' Liquid dosing units give kgcbm; all others give kgt.
                    If DD.DosierEH.istFluessig Then
                        ndüng.einheit = einheitnaehrstofftraeger.kgcbm

                    Else
                        ndüng.einheit = einheitnaehrstofftraeger.kgt

                    End If
                    ndüng.gehaltNgesamt = CDec(DD.NGehalt)
                    ndüng.gehaltP2O5 = CDec(DD.PGehalt)

                    ' Without a stored NH4 content, the effective N from Nwirksam is sent instead.
                    If DD.NH4Gehalt > 0 Then
                        ndüng.gehaltNH4 = CDec(DD.NH4Gehalt)
                    Else
                        ndüng.gehaltNH4 = CDec(DD.Nwirksam("A", 0))

                    End If
                    ndüng.gehaltNH4Specified = True

                    ndüng.anteiltrockensubstanz = CDec(DD.TS)

                    Dungliste.Add(ndüng)
                End If
            Next

            ' The user is asked whether to complete the data, and Yes raises OnDuengerunvoll with
            ' the incomplete fertilisers. Either way, the mineral list and
            ' dokumentationderduengung are skipped.
            If AbbruchKriteriumGefunden Then
                If MsgBox("Es wurden Wirtschaftsdünger ohne Kategorie gefunden. Es kann deshalb keine EndoSH-Exportdatei erstellt werden." + vbNewLine + vbNewLine + "Sollen die Werte jetzt nach bearbeitet werden?", vbYesNo + vbCritical, "ProFlura") = MsgBoxResult.Yes Then
                    OnDuengerunvoll(unvolleriste)
                End If

                Exit Sub

            End If

            For Each MD In MDungliste
                Dim ndüng As New duenger
                ndüng.artderwerte = artderwerte.ANALYSE
                ndüng.duengerbezeichnung = MD.Name
                ndüng.duengerbezeichnungbetrieb = MD.Name
                ndüng.naehrstofftraegerart = naehrstofftraegerart.MINERALDUENGER
                ' Liquid mineral fertilisers use kghl; others use kgdt.
                If MD.Fluessig Then
                    ndüng.einheit = einheitnaehrstofftraeger.kghl

                Else
                    ndüng.einheit = einheitnaehrstofftraeger.kgdt

                End If

                ndüng.gehaltNgesamt = CDec(MD.NGehalt)

                ndüng.gehaltP2O5 = CDec(MD.PGehalt)
                ' The group depends on which of N, P and K reach 1: 15/15/15 is NPK, 27/0/0
                ' without Mg is nitrogen, and 0/0/40 is potash. The Mg test is strict, so Mg
                ' exactly 1 with no N, P or K falls through to Kalkdünger, as does all zero.
                If MD.NGehalt >= 1 AndAlso MD.PGehalt >= 1 AndAlso MD.KGehalt >= 1 Then
                    ndüng.mineralduengergruppe = mineralduengergruppe.NPKDünger

                ElseIf MD.NGehalt >= 1 AndAlso MD.PGehalt >= 1 AndAlso MD.KGehalt < 1 Then
                    ndüng.mineralduengergruppe = mineralduengergruppe.NPDünger
                ElseIf MD.NGehalt >= 1 AndAlso MD.PGehalt < 1 AndAlso MD.KGehalt >= 1 Then
                    ndüng.mineralduengergruppe = mineralduengergruppe.NKDünger
                ElseIf MD.NGehalt >= 1 AndAlso MD.PGehalt < 1 AndAlso MD.KGehalt < 1 AndAlso MD.MgGehalt >= 1 Then
                    ndüng.mineralduengergruppe = mineralduengergruppe.NMGDünger
                ElseIf MD.NGehalt >= 1 AndAlso MD.PGehalt < 1 AndAlso MD.KGehalt < 1 AndAlso MD.MgGehalt < 1 Then
                    ndüng.mineralduengergruppe = mineralduengergruppe.Stickstoffdünger
                ElseIf MD.NGehalt < 1 AndAlso MD.PGehalt >= 1 AndAlso MD.KGehalt >= 1 Then
                    ndüng.mineralduengergruppe = mineralduengergruppe.PKDünger
                ElseIf MD.NGehalt < 1 AndAlso MD.PGehalt < 1 AndAlso MD.KGehalt >= 1 Then
                    ndüng.mineralduengergruppe = mineralduengergruppe.Kalidünger
                ElseIf MD.NGehalt < 1 AndAlso MD.PGehalt >= 1 AndAlso MD.KGehalt < 1 Then
                    ndüng.mineralduengergruppe = mineralduengergruppe.Phosphatdünger
                ElseIf MD.NGehalt < 1 AndAlso MD.PGehalt < 1 AndAlso MD.KGehalt < 1 AndAlso MD.MgGehalt > 1 Then
                    ndüng.mineralduengergruppe = mineralduengergruppe.MgDünger
                Else
                    ndüng.mineralduengergruppe = mineralduengergruppe.Kalkdünger
                End If
                ndüng.mineralduengergruppeSpecified = True


                Dungliste.Add(ndüng)
            Next

            ' dokumentationderduengung is created only if at least one fertiliser was listed.
            If Dungliste.Count > 0 Then
                XEndo.dokumentationderduengung = New dokumentationderduengung
                XEndo.dokumentationderduengung.duengemittel = Dungliste.ToArray()

            End If
        End Sub
        ''' <summary>
        ''' Loads the crop table: semicolon fields without quotes, header row skipped, and one
        ''' KulturNDS per row whose column 43 is numeric.
        ''' </summary>
        Private Sub ListenLesen()
            Dim ZeilenNr As Integer = 0
            KulturListe.Clear()

            ' The path depends on Environment.CurrentDirectory at the time of the call.
            Dim NDSTxt As String = IO.Path.Combine(System.Environment.CurrentDirectory, "Duengebedarf", DateiPfad)


            Using parser As New Microsoft.VisualBasic.FileIO.TextFieldParser(NDSTxt, System.Text.Encoding.UTF7)
                With parser
                    .SetDelimiters(";")
                    .HasFieldsEnclosedInQuotes = False
                    ' The header row is read and discarded.
                    Dim ZeileHeader As String() = parser.ReadFields
                    ZeilenNr += 1


                    While Not .EndOfData

                        Dim ZeileWerte As String() = parser.ReadFields

                        ' Rows with a non-numeric Id in column 43 are skipped. A kept row with
                        ' fewer than 49 fields throws IndexOutOfRangeException.
                        If IsNumeric(ZeileWerte(43)) Then

                            Dim KulturNDS As New KulturNDS
                            KulturNDS.Name = ZeileWerte(4)
                            KulturNDS.FruchtGruppe = ZeileWerte(5)
                            KulturNDS.FruchtKlasse = ZeileWerte(6)

                            If Not String.IsNullOrWhiteSpace(ZeileWerte(7)) Then
                                KulturNDS.ErnteRest = ZeileWerte(7)
                            End If

                            KulturNDS.FruchtID = ZeileWerte(11)
                            ' Column 12 marks vegetables, and column 26 marks cabbage, grassland
                            ' or strawberries; strawberries also count as vegetables.
                            If ZeileWerte(12) = "Gemüseanbau" Then
                                KulturNDS.IstGemüse = True
                            End If

                            If ZeileWerte(26) = "Kohlarten" Then
                                KulturNDS.IstKohl = True
                            ElseIf ZeileWerte(26) = "Grünland" Then
                                KulturNDS.IstGrünland = True
                            ElseIf ZeileWerte(26) = "Erdbeeren" Then
                                KulturNDS.IstErdbeere = True
                                KulturNDS.IstGemüse = True
                            End If

                            ' Dictionary.Add throws ArgumentException when a key repeats, whether
                            ' within a row or across rows.
                            KulturListe.Add(CInt(ZeileWerte(43)), KulturNDS)

                            ' These values are set after the first Add. KulturNDS is a class, so
                            ' every key refers to this same object and sees them.
                            If IsNumeric(ZeileWerte(36)) Then
                                KulturNDS.RPnormal = CDbl(ZeileWerte(36))
                            End If
                            ' Any number in column 39 marks autumn need; the number itself is not
                            ' used.
                            If IsNumeric(ZeileWerte(39)) Then
                                KulturNDS.HerbstBedarf = True
                            End If
                            ' Columns 44 to 48 hold further Ids that map to the same crop.
                            If IsNumeric(ZeileWerte(44)) Then
                                KulturListe.Add(CInt(ZeileWerte(44)), KulturNDS)
                            End If
                            If IsNumeric(ZeileWerte(45)) Then
                                KulturListe.Add(CInt(ZeileWerte(45)), KulturNDS)
                            End If
                            If IsNumeric(ZeileWerte(46)) Then
                                KulturListe.Add(CInt(ZeileWerte(46)), KulturNDS)
                            End If
                            If IsNumeric(ZeileWerte(47)) Then
                                KulturListe.Add(CInt(ZeileWerte(47)), KulturNDS)
                            End If
                            If IsNumeric(ZeileWerte(48)) Then
                                KulturListe.Add(CInt(ZeileWerte(48)), KulturNDS)
                            End If

                        End If

                    End While
                End With
            End Using
        End Sub


        ''' <summary>
        ''' Catch-crop sowing class by booking date: months before 9, or month 9 before day 15, give
        ''' bis1509; day 15 of month 9 and later give nach1509.
        ''' </summary>
        Private Function GetAussaatterminZwischenfrucht(Buchung As BuchungsZuordnung) As aussaattermin
            Dim Datum As Date = Buchung.Datum

            Dim AT As aussaattermin


            If Datum.Month < 9 Then
                AT = aussaattermin.bis1509
            ElseIf Datum.Month = 9 AndAlso Datum.Day < 15 Then
                AT = aussaattermin.bis1509
            Else
                AT = aussaattermin.nach1509
            End If
            Return AT
        End Function

        ''' <summary>
        ''' Autumn sowing class. BRSNW crops split like catch crops at day 15 of month 9. Other
        ''' crops count up to day 1 of month 10 as bis0110 and anything later as nach0110.
        ''' </summary>
        Private Function GetAussaattermin(Buchung As BuchungsZuordnung) As aussaattermin
            Dim Datum As Date = Buchung.Datum

            Dim AT As aussaattermin

            ' The crop group is read from the booking's own field.
            If Buchung.Schlag.Hauptkultur.Kulturgruppe.PSCode = "BRSNW" Then

                If Datum.Month < 9 Then
                    AT = aussaattermin.bis1509
                ElseIf Datum.Month = 9 AndAlso Datum.Day < 15 Then
                    AT = aussaattermin.bis1509
                Else
                    AT = aussaattermin.nach1509
                End If

            Else
                If Datum.Month < 10 Then
                    AT = aussaattermin.bis0110
                ElseIf Datum.Month = 10 And Datum.Day = 1 Then
                    AT = aussaattermin.bis0110
                Else
                    AT = aussaattermin.nach0110

                End If
            End If


            Return AT
        End Function

        ''' <summary>
        ''' Maps a preceding crop to the horticulture text. Cabbage, vegetables or strawberries, and
        ''' grassland are checked before the crop group.
        ''' </summary>
        Private Function GetVorfruchtGemüse(Kultur As KulturNDS) As String
            If Kultur.IstKohl Then
                Return "Kohlgemüse"
            ElseIf Kultur.IstGemüse OrElse Kultur.IstErdbeere Then
                Return "Gemüse ohne Kohlarten"
            ElseIf Kultur.IstGrünland Then
                Return "Grünland"
            Else
                ' Contains is case-sensitive, so a group such as Wintergetreide matches, but one
                ' written Getreide with a capital G does not.
                If Kultur.FruchtGruppe.Contains("getreide") Then
                    Return "Getreide"
                ElseIf Kultur.FruchtGruppe.Contains("Körnerleguminosen") Then
                    Return "Körnerleguminosen"
                ElseIf Kultur.FruchtGruppe = "Mais" Then
                    If Kultur.Name.Contains("Silo") Then
                        Return "Silomais"
                    Else
                        Return "Körnermais"
                    End If
                ElseIf Kultur.FruchtGruppe = "Feldfutterbau" Then
                    ' One fixed FruchtID counts as Klee, and names containing klee or luzerne in
                    ' any letter case give Kleegras.
                    If Kultur.FruchtID = "Feldgras020" Then
                        Return "Klee"
                    ElseIf Kultur.Name.ToLower.Contains("klee") OrElse Kultur.Name.ToLower.Contains("luzerne") Then
                        Return "Kleegras"
                    Else
                        Return "Feldgras"
                    End If
                ElseIf Kultur.FruchtGruppe = "ÖL-/ Faserpflanzen" Then
                    If Kultur.Name.ToLower.Contains("raps") Then
                        Return "Raps"
                    Else
                        Return "Sonstige Haupt-/Zwischenfrucht nicht i. d. Liste"
                    End If
                Else
                    Return "Sonstige Haupt-/Zwischenfrucht nicht i. d. Liste"
                End If
            End If
        End Function

        ''' <summary>
        ''' Maps a catch crop to a table name and Id. It reads the fifth dash-separated part of the
        ''' crop's Id and falls back to legume share when that part is not numeric.
        ''' </summary>
        Function GetZF(ZF As Zwischenfrucht) As ZfNDS
            Dim zfneu As New ZfNDS
            ' An Id with fewer than five dash-separated parts makes axd(4) throw
            ' IndexOutOfRangeException.
            Dim axd As String() = ZF.Id.ToString.Split("-"c)
            If IsNumeric(axd(4)) Then
                ' Numbers not listed, such as 3, leave Name and FruchtID as Nothing.
                Select Case CInt(axd(4))

                    Case 1
                        zfneu.Name = "ZF-Ölrettich"
                        zfneu.FruchtID = "ZFrucht011"
                    Case 2, 11
                        zfneu.Name = "ZF-Senf"
                        zfneu.FruchtID = "ZFrucht013"
                    Case 4
                        zfneu.Name = "ZF-Phacelia"
                        zfneu.FruchtID = "ZFrucht012"
                    Case 5, 19
                        zfneu.Name = "ZF Gründüngung >75% Leguminosen"
                        zfneu.FruchtID = "ZFrucht034"
                    Case 6
                        zfneu.Name = "ZF-Kleegras"
                        zfneu.FruchtID = "ZFrucht009"
                    Case 7, 8, 9, 10, 18, 22
                        zfneu.Name = "ZF Gründüngung ohne Leguminosen"
                        zfneu.FruchtID = "ZFrucht028"
                    Case 12, 17
                        zfneu.Name = "ZF-Raps"
                        zfneu.FruchtID = "ZFrucht005"
                    Case 13, 15, 16
                        zfneu.Name = "ZF-Winterrübsen"
                        zfneu.FruchtID = "ZFrucht006"
                    Case 14
                        zfneu.Name = "ZF-Grünroggen"
                        zfneu.FruchtID = "ZFrucht040"
                    Case 20
                        zfneu.Name = "ZF-Buchweizen"
                        zfneu.FruchtID = "ZFrucht003"
                    Case 21
                        zfneu.Name = "ZF-Wicken"
                        zfneu.FruchtID = "ZFrucht014"
                    Case 23, 24, 26
                        zfneu.Name = "ZF Gründüngung 31-75%"
                        zfneu.FruchtID = "ZFrucht033"
                    Case 25, 27
                        zfneu.Name = "ZF Gründüngung >75%"
                        zfneu.FruchtID = "ZFrucht034"
                End Select

            Else
                ' Ids without a numeric fifth part are classed by legume share. A value of 30.5
                ' still falls into the "bis 30%" class, and 75 gives "31-75%".
                If ZF.Leguminosenanteil = 0 Then
                    zfneu.Name = "ZF Gründüngung ohne Leguminosen"
                    zfneu.FruchtID = "ZFrucht028"
                ElseIf ZF.Leguminosenanteil < 31 Then
                    zfneu.Name = "ZF Gründüngung bis 30% Leguminosen"
                    zfneu.FruchtID = "ZFrucht032"
                ElseIf ZF.Leguminosenanteil <= 75 Then
                    zfneu.Name = "ZF Gründüngung 31-75%"
                    zfneu.FruchtID = "ZFrucht033"
                Else
                    zfneu.Name = "ZF Gründüngung >75% Leguminosen"
                    zfneu.FruchtID = "ZFrucht034"
                End If

            End If

            Return zfneu
        End Function

    End Class
End Namespace
