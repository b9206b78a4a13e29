Imports System.IO
Imports System.Xml.Serialization

Imports Datenmodel
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.BerufsGenossenschaft
Imports Datenmodel.Buchen
Imports Datenmodel.Buchen.SchlagSilageBallenService
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.BodenproblemeZuordnungen
Imports Datenmodel.GrundDaten.Saetze
Imports Datenmodel.Stammdaten
Imports Datenmodel.Stuff
Imports EinzelMassnahmen
Imports InExport_Datenmodel
Imports InExport_Datenmodel.ProflEx
Imports LandwirtschaftKonvertierung

Namespace Duengebedarf.ENNI
    ''' <summary>
    ''' Keeps the export state in private fields. An outer ModellErstellen call resets KulturListe,
    ''' KulturWechselListe and xEnni before anything is built, and the builder methods below read
    ''' these fields, so they rely on that setup having run first.
    ''' </summary>
    Public Class EnniMeldung
        Inherits DuengebedarfMaster


        ''' <summary>
        ''' Runs the export builder for a single field before the base class calculation. It uses
        ''' the same ModellErstellen path as a bulk run, so a single call also reloads the crop
        ''' table and can open the save dialog.
        ''' </summary>
        Public Overrides Sub EinzelRechnung(value As Schlaege.Schlag, Optional Satz As Saetze.Satz = Nothing)

            Me._EinzelRechnung(value, Satz)
            MyBase.EinzelRechnung(value, Satz)
        End Sub
        ''' <summary>
        ''' Running number for the anbau entries of the current field. ModellErstellen sets it from
        ''' AnbauErstellen's result, and the follow-up loop, GemüseAnbauSchlagSatz,
        ''' GemüseAnbauSchlag and VorFruchtBeiErdbeeren advance it. AnbauErstellen declares a local
        ''' of the same name, which hides this field inside that method.
        ''' </summary>
        Private LfdNr As Integer
        ''' <summary>
        ''' Wraps the single field in a one-item list and always returns Nothing.
        ''' </summary>
        Private Function _EinzelRechnung(value As Schlaege.Schlag, Optional Satz As Saetze.Satz = Nothing) As Object
            ModellErstellen(New List(Of Schlaege.Schlag) From {value})
            Return Nothing
        End Function

        ''' <summary>
        ''' Passes the list on unfiltered. ModellErstellen itself drops hidden fields and fields
        ''' with a NutzNummer other than 0, and sorts the rest by SchlagNr.
        ''' </summary>
        Public Overrides Sub SammelRechnung(Liste As List(Of Schlaege.Schlag))
            ModellErstellen(Liste)
        End Sub

        Public Enum LandesModelle
            ENNI
            EndoSH
        End Enum

        Private LModell As LandesModelle


        ''' <summary>
        ''' Start-month setting of the fertiliser year. GetDüngung derives its booking window from
        ''' it, and ModellErstellen writes it as duengejahrbeginn. Only EnniExport assigns it.
        ''' </summary>
        Private DuengeJahrStart As StartMonatDuengeJahr
        ''' <summary>
        ''' Holds each manure that GetDüngung finds inside the fertiliser-year window, without
        ''' duplicates. DüngerlistenEintragen turns every entry into a duenger catalogue item and
        ''' blocks the export if any of them has no reference type.
        ''' </summary>
        Private WDungliste As New List(Of Datenmodel.Betriebsmittel.WirtschaftsDuenger)
        ''' <summary>
        ''' Holds each mineral fertiliser that GetDüngung finds inside the window, without
        ''' duplicates. It is read by DüngerlistenEintragen only when no manure blocked the export.
        ''' </summary>
        Private MDungliste As New List(Of Datenmodel.Betriebsmittel.MineralDuenger)
        ''' <summary>
        ''' The document being built. The outer ModellErstellen call creates it, and both the
        ''' recursive change pass and DüngerlistenEintragen add to this same object.
        ''' </summary>
        Private xEnni As EnniDBE2023.enni
        ''' <summary>
        ''' Set by DüngerlistenEintragen when a manure lacks a reference type. While it is True,
        ''' ModellErstellen skips the save dialog.
        ''' </summary>
        Private AbbruchKriteriumGefunden As Boolean
        ''' <summary>
        ''' Follow-up uses whose crop switches between vegetable and non-vegetable. AnbauErstellen
        ''' adds to it, and ModellErstellen builds these uses afterwards in a second pass.
        ''' </summary>
        Private KulturWechselListe As New List(Of Schlaege.Schlag)

        ''' <summary>
        ''' Entry point of the export. It reads the start month before the build because GetDüngung
        ''' needs it. The filter keeps fields of the current year and farm that are displayed, are
        ''' the base use (NutzNummer 0) and whose crop category key is not "X".
        ''' </summary>
        Public Sub EnniExport()
            DuengeJahrStart = DModell.AktuelleSettings.StartmonatDuengejahr

            LModell = LandesModelle.ENNI
            Dim Bereiche As New List(Of Integer)
            Bereiche.Add(30)

            ' S.Betrieb Is DModell.AktuellerBetrieb compares object identity, so a field counts
            ' only if it refers to the very same farm object.
            Dim SchlagListe = DModell.Grunddaten.Schlaege.SchlagListe.Values.Where(Function(S) S.Erntejahr = DModell.AktuellesJahr AndAlso S.Betrieb Is DModell.AktuellerBetrieb AndAlso S.Anzeigen = True AndAlso S.NutzNummer = 0 AndAlso S.Hauptkultur.Kulturgruppe.KulturKategorie.Key <> "X")
            SammelRechnung(SchlagListe.ToList)
        End Sub

        Protected Friend Overrides Sub Rechnen(Schlag As Schlaege.Schlag, Optional Satz As Saetze.Satz = Nothing)
            Dim ER As New BerechnungErgebnis(Ergebnis, Schlag)
            ER.Modell = DuengungsModelle.ENNI
        End Sub

        ''' <summary>
        ''' File name of the crop table. ListenLesen combines it with the working directory and the
        ''' subfolder Duengebedarf.
        ''' </summary>
        Public Overrides ReadOnly Property DateiPfad As String
            Get
                Return "FruchtartenNDS_2021.csv"
            End Get
        End Property

        ''' <summary>
        ''' Builds one schlag per field. With Kulturwechsel False this is the outer run: it reloads
        ''' the tables, creates the header, builds every field, runs the change pass, then writes
        ''' the file and returns Nothing. With Kulturwechsel True it takes the list as given, reuses
        ''' xEnni, and returns the built schlag list to the outer run.
        ''' </summary>
        Private Function ModellErstellen(Schlaege As List(Of Schlaege.Schlag), Optional Kulturwechsel As Boolean = False) As List(Of EnniDBE2023.schlag)
            If Not Kulturwechsel Then
                ' KulturListe is cleared before each read, because Dictionary.Add rejects keys it
                ' already holds. The recursive change pass reuses the table and skips this call.
                KulturListe.Clear()
                ' Clearing the list here, before any field is built, keeps uses parked in an
                ' earlier run out of this run's change pass.
                KulturWechselListe.Clear()
                ListenLesen()
            End If

            Dim SchlagListe As List(Of Schlaege.Schlag)
            If Kulturwechsel Then
                SchlagListe = Schlaege
            Else
                ' In the outer run only, hidden fields and fields with a NutzNummer other than 0
                ' are dropped, and sorting by SchlagNr fixes the order of schlag entries in the
                ' file. The change pass takes its list as given, and those uses may have
                ' NutzNummer above 0.
                SchlagListe = Schlaege.Where(Function(S) S.Anzeigen = True AndAlso S.NutzNummer = 0).OrderBy(Function(S) S.SchlagNr).ToList
            End If
            ' These three flags are locals, so each call starts them at False. The change pass can
            ' therefore only set the betriebsdaten flags, never clear them.
            Dim KwGefunden As Boolean
            Dim KgGefunden As Boolean
            Dim AndereDuengerGefunden As Boolean

            If Not Kulturwechsel Then

                ' Only the outer run creates the document and its header. The change pass writes
                ' into this same object through the betriebsdaten it reuses.
                xEnni = New EnniDBE2023.enni
                xEnni.version = "Dube2.3"
                xEnni.betrieb = New EnniDBE2023.betrieb
                xEnni.betrieb.ansprechpartner = New EnniDBE2023.ansprechpartner
                xEnni.betrieb.ansprechpartner.adresse = New EnniDBE2023.adresse
                xEnni.betrieb.ansprechpartner.adresse.email = DModell.AktuellerBetrieb.Kontakt.Email
                xEnni.betrieb.ansprechpartner.adresse.telefonnummer = DModell.AktuellerBetrieb.Kontakt.Telefon
                xEnni.betrieb.ansprechpartner.adresse.faxnummer = DModell.AktuellerBetrieb.Kontakt.Fax
                ' The farm number is BetriebsNummer with its spaces removed and the prefix "276"
                ' added. For example, "03 123" becomes "27603123".
                xEnni.betrieb.betriebsnummer = "276" & DModell.AktuellerBetrieb.BetriebsNummer.Replace(" ", "")

                ' In a support configuration, this fixed number replaces the farm's own number.
                If DModell.IstSupportConfig Then xEnni.betrieb.betriebsnummer = "27603999LWK9080002"
                xEnni.betrieb.betriebsstaette = New EnniDBE2023.betriebsstaette
                xEnni.betrieb.betriebsstaette.adresse = New EnniDBE2023.adresse
                xEnni.betrieb.betriebsstaette.adresse.nachname = DModell.AktuellerBetrieb.Kontakt.Name.Trim
                xEnni.betrieb.betriebsstaette.adresse.vorname = DModell.AktuellerBetrieb.Kontakt.Vorname
                xEnni.betrieb.betriebsstaette.adresse.ort = DModell.AktuellerBetrieb.Kontakt.Ort.Trim
                xEnni.betrieb.betriebsstaette.adresse.plz = DModell.AktuellerBetrieb.Kontakt.PLZ.Trim
                xEnni.betrieb.betriebsstaette.adresse.strasse = DModell.AktuellerBetrieb.Kontakt.Strasse.Trim

                xEnni.duengebedarf = New EnniDBE2023.duengebedarf
                xEnni.duengebedarf.bezugsjahr = DModell.AktuellesJahr
                xEnni.duengebedarf.duengejahrbeginn = DuengeJahrStart
            End If
            Dim XSchlaege As New List(Of EnniDBE2023.schlag)

            For Each sS In SchlagListe
                Dim XSchlag As New EnniDBE2023.schlag

                XSchlag.schlagname = sS.Name.Trim

                ' Change-pass fields get a combined number so they do not clash with the base
                ' field: NutzNummer 2 on SchlagNr 15 gives 2015. Their N restriction is preset to
                ' 0 and marked specified, so the element is written for every one of them.
                If Kulturwechsel Then
                    KwGefunden = True
                    XSchlag.schlagnummer = sS.NutzNummer * 1000 + sS.SchlagNr
                    XSchlag.nrestriktionkgproha = 0.00
                    XSchlag.nrestriktionkgprohaSpecified = True
                Else
                    XSchlag.schlagnummer = sS.SchlagNr
                End If
                ' Both area flags are marked specified on every schlag, so a False value is still
                ' written.
                XSchlag.flaeche = sS.Flaeche
                XSchlag.flik = sS.FLIK
                XSchlag.nkulisse = sS.Nitratgebiet
                XSchlag.nkulisseSpecified = True
                XSchlag.pkulisse = sS.Phosphatgebiet
                XSchlag.pkulisseSpecified = True

                ' A fertiliser or slurry ban on part of the field marks the farm as having
                ' restrictions through KwGefunden.
                If sS.DuenegeVerbot > 0 OrElse sS.GuelleVerbot > 0 Then
                    KwGefunden = True
                    ' All areas are in ha (FlaecheAr is the area cut down to whole ar). Example:
                    ' Flaeche 2 and bans of 0.2 + 0.3 give 170 / 2 * 1.5 = 127.5, rounded to 6
                    ' decimals. A Flaeche of 0 makes the Double division Infinity, and CDec then
                    ' throws OverflowException. In the change pass this value replaces the 0 set
                    ' above.
                    XSchlag.nrestriktionkgproha = Math.Round(CDec(170.0 / sS.Flaeche * (sS.FlaecheAr - (sS.DuenegeVerbot + sS.GuelleVerbot))), 6)
                    XSchlag.nrestriktionkgprohaSpecified = True
                End If

                ' Zwischen tells OrganischeVorjahresduengung whether a catch crop is grown. The
                ' details it returns are summed by kind below.
                Dim Zwischen = False

                If sS.ZwischenfruchtAnbau() <> ZwischenfruchtAnbau.keine Then Zwischen = True

                Dim OrgDu = sS.OrganischeVorjahresduengung(Zwischen)
                If OrgDu IsNot Nothing Then

                    Dim VorjahrOrgN As Decimal = 0
                    Dim VorjahrKompostN1 As Decimal = 0
                    Dim VorjahrKompostN2 As Decimal = 0
                    Dim VorjahrKompostN3 As Decimal = 0
                    ' Sums last year's nitrogen from the details. A mineral fertiliser adds
                    ' GrundMenge times NGehalt / 100, and a manure adds Menge times NGehalt.
                    ' Details whose means is neither kind are skipped. Example: 200 of a mineral
                    ' fertiliser with NGehalt 27 adds 54.
                    For Each Detail In OrgDu.DetailListe
                        Dim WD = TryCast(Detail.Detail.Mittel, Datenmodel.Betriebsmittel.WirtschaftsDuenger)
                        If WD Is Nothing Then
                            Dim MD = TryCast(Detail.Detail.Mittel, MineralDuenger)
                            If MD Is Nothing Then Continue For
                            VorjahrOrgN += Detail.Detail.GrundMenge * MD.NGehalt / 100
                        Else
                            ' Compost is split by the calendar year of its booking. With current
                            ' year Y, a compost booked in Y-2 goes to VorjahrKompostN2. Compost
                            ' older than Y-3 is not counted.
                            If WD.ReferenzTyp.IstKompost Then
                                'Kompost
                                If Detail.Detail.Sammelbuchung.FirstDate.Year = DModell.AktuellesJahr - 1 Then
                                    VorjahrKompostN1 += Detail.Detail.Menge * WD.NGehalt

                                ElseIf Detail.Detail.Sammelbuchung.FirstDate.Year = DModell.AktuellesJahr - 2 Then
                                    VorjahrKompostN2 += Detail.Detail.Menge * WD.NGehalt

                                ElseIf Detail.Detail.Sammelbuchung.FirstDate.Year = DModell.AktuellesJahr - 3 Then
                                    VorjahrKompostN3 += Detail.Detail.Menge * WD.NGehalt
                                End If


                            Else
                                VorjahrOrgN += Detail.Detail.Menge * WD.NGehalt
                            End If

                        End If
                    Next
                    ' Each sum is written only when it is positive, so a field without such
                    ' fertilising omits the element instead of sending 0. Any positive compost sum
                    ' sets KgGefunden, which marks kompostausgebracht for the farm.
                    If VorjahrOrgN > 0 Then
                        XSchlag.norgduengungvorjahr = VorjahrOrgN
                        XSchlag.norgduengungvorjahrSpecified = True

                    End If


                    If VorjahrKompostN1 > 0 Then
                        XSchlag.nkompostvoreinemjahr = VorjahrKompostN1
                        XSchlag.nkompostvoreinemjahrSpecified = True
                        KgGefunden = True
                    End If
                    If VorjahrKompostN2 > 0 Then
                        XSchlag.nkompostvorzweijahren = VorjahrKompostN2
                        XSchlag.nkompostvorzweijahrenSpecified = True
                        KgGefunden = True
                    End If
                    If VorjahrKompostN3 > 0 Then
                        XSchlag.nkompostvordreijahren = VorjahrKompostN3
                        XSchlag.nkompostvordreijahrenSpecified = True
                        KgGefunden = True
                    End If


                End If

                ' The enum member name is built from the id minus 100. The subtraction runs before
                ' the string join because & binds more weakly than -. Example: id 141 gives
                ' "BKR_41". An id without a matching member makes Enum.Parse throw
                ' ArgumentException.
                If sS.BodenKlimaRaum IsNot Nothing Then
                    XSchlag.bodenklimaraum = EnniDBE2023.bodenklimaraum.Parse(GetType(EnniDBE2023.bodenklimaraum), "BKR_" & sS.BodenKlimaRaum.Id - 100)
                    XSchlag.bodenklimaraumSpecified = True
                End If


                ' Maps the crop category key. A is arable unless the crop table marks the crop as
                ' fallow, F is grassland, and G and H are horticulture. Any other key is
                ' horticulture only when the Kulturgruppe id contains the given fragment;
                ' otherwise the field is marked as not requiring records.
                Select Case sS.Hauptkultur.Kulturgruppe.KulturKategorie.Key
                    Case "A"
                        XSchlag.nutzungsart = EnniDBE2023.nutzungsart.ACKER
                        If KulturListe.ContainsKey(sS.Hauptkultur.AltId) AndAlso KulturListe(sS.Hauptkultur.AltId).IstBrache Then
                            XSchlag.nutzungsart = EnniDBE2023.nutzungsart.KEINEAUFZEICHNUNGSPFLICHT
                        End If
                    Case "F"
                        XSchlag.nutzungsart = EnniDBE2023.nutzungsart.GRUENLAND
                    Case "G", "H"
                        XSchlag.nutzungsart = EnniDBE2023.nutzungsart.GARTENBAU
                    Case Else
                        If sS.Hauptkultur.Kulturgruppe.Id.ToString.Contains("-0008-000000000067") Then
                            XSchlag.nutzungsart = EnniDBE2023.nutzungsart.GARTENBAU
                        Else
                            XSchlag.nutzungsart = EnniDBE2023.nutzungsart.KEINEAUFZEICHNUNGSPFLICHT
                        End If

                End Select

                Dim xBodUntersuchungen As New List(Of EnniDBE2023.bodenuntersuchung)
                ' Only the first displayed soil sample assignment is exported. Without one, the
                ' schlag gets an empty bodenuntersuchungen array.
                Dim Probe = sS.BodenUntersuchungsZuordnungen.Where(Function(B) B.Anzeigen = True).FirstOrDefault
                If Probe IsNot Nothing Then
                    Dim XBodUntersuchung As New EnniDBE2023.bodenuntersuchung
                    XBodUntersuchung.phwert = Probe.Probe.pHWert
                    ' P and K are rounded to 5 decimals, while P2O5 and K2O are passed on
                    ' unrounded.
                    XBodUntersuchung.gehaltp = Math.Round(Probe.Probe.PGehalt, 5)
                    XBodUntersuchung.gehaltp2o5 = Probe.Probe.P2O5Gehalt
                    XBodUntersuchung.gehaltp2o5Specified = True
                    XBodUntersuchung.gehaltk = Math.Round(Probe.Probe.KGehalt, 5)
                    XBodUntersuchung.gehaltkSpecified = True
                    XBodUntersuchung.gehaltk2o = Probe.Probe.K2OGehalt
                    XBodUntersuchung.gehaltk2oSpecified = True
                    If Probe.Probe.MgGehalt > 0 Then
                        ' Mg is scaled by 1.658 into gehaltmgo; for example, 5 gives 8.29. Without
                        ' a positive Mg value the element stays unspecified.
                        XBodUntersuchung.gehaltmgo = Probe.Probe.MgGehalt * 1.658

                        XBodUntersuchung.gehaltmgoSpecified = True
                    End If
                    XBodUntersuchung.analysedatum = Probe.Probe.Datum
                    XBodUntersuchung.analysenr = Probe.Probe.ProbenNr
                    ' Humus comes from the sample, or else from the field. If neither is positive,
                    ' humusgehalt keeps its default of 0, which the class test below files as
                    ' HUMUSARM.
                    If Probe.Probe.Humus > 0 Then
                        XBodUntersuchung.humusgehalt = Probe.Probe.Humus
                    ElseIf sS.Humusgehalt > 0 Then
                        XBodUntersuchung.humusgehalt = sS.Humusgehalt
                    End If

                    ' The upper bounds are inclusive: 4 gives HUMUSARM, 4.5 gives STARK_HUMOS, 15
                    ' gives SEHR_STARK_HUMOS, 30 gives ANMOORIG and 30.1 gives NIEDERMOOR.
                    If XBodUntersuchung.humusgehalt <= 4 Then
                        XBodUntersuchung.humusklasse = EnniDBE2023.humusklasse.HUMUSARM
                    ElseIf XBodUntersuchung.humusgehalt <= 8 Then
                        XBodUntersuchung.humusklasse = EnniDBE2023.humusklasse.STARK_HUMOS
                    ElseIf XBodUntersuchung.humusgehalt <= 15 Then
                        XBodUntersuchung.humusklasse = EnniDBE2023.humusklasse.SEHR_STARK_HUMOS
                    ElseIf XBodUntersuchung.humusgehalt <= 30 Then
                        XBodUntersuchung.humusklasse = EnniDBE2023.humusklasse.ANMOORIG
                    Else
                        XBodUntersuchung.humusklasse = EnniDBE2023.humusklasse.NIEDERMOOR
                    End If
                    ' Without a soil type the group is the fixed text "lehmiger Sand". The soil
                    ' type with Id "Mo" gives "organische Böden", and any other soil type is
                    ' exported by its Name. The DirectCast throws InvalidCastException if Bodenart
                    ' is not a StammdatenElementString.
                    If Probe.Probe.Bodenart Is Nothing Then
                        XBodUntersuchung.bodenartgruppe = "lehmiger Sand"
                    Else
                        If DirectCast(Probe.Probe.Bodenart, StammdatenMasterString.StammdatenElementString).Id = "Mo" Then
                            XBodUntersuchung.bodenartgruppe = "organische Böden"
                        Else
                            XBodUntersuchung.bodenartgruppe = DirectCast(Probe.Probe.Bodenart, StammdatenMasterString.StammdatenElementString).Name
                        End If

                    End If
                    xBodUntersuchungen.Add(XBodUntersuchung)

                End If

                XSchlag.bodenuntersuchungen = xBodUntersuchungen.ToArray
                ' The schlag is added to the list before its anbauten are set. The array assigned
                ' at the end of the iteration still reaches the same object.
                XSchlaege.Add(XSchlag)

                Dim xAnbauten As New List(Of EnniDBE2023.anbau)

                ' The main-crop call returns the previous crop, the autumn sowing or catch crop,
                ' and the main crop itself, already numbered. Its last number seeds the LfdNr
                ' field for the follow-ups.
                Dim Anbau = AnbauErstellen(sS, AnbauTypen.Hauptfrucht, Nothing)
                xAnbauten.AddRange(Anbau.AnbauListe)
                LfdNr = Anbau.LfdNr
                ' When HKultur is Nothing, the nullable comparison yields Nothing, which If treats
                ' as False. Follow-ups are therefore only walked for a known crop that is not
                ' grassland. Vegetable crops come back without HKultur because
                ' GemüseAnbauErstellen collects their follow-ups itself.
                If Not Anbau.HKultur?.IstGrünland = True Then

                    ' Walks the chain of follow-up uses. It stops before a use in category G,
                    ' before a later-year use with NutzNummer above 0, and after the first
                    ' later-year use has been handled, so at most one next-year crop is added.
                    ' Only the first entry of each result is kept and renumbered: a main crop
                    ' numbered up to 3 followed by two follow-ups gives 4 and 5. A parked use
                    ' returns no entries and no culture, so the next call gets Nothing as
                    ' Voranbau.
                    Do Until sS.FolgeSchlag Is Nothing
                        sS = sS.FolgeSchlag
                        If sS.Hauptkultur.Kulturgruppe.KulturKategorie.Key = "G" Then Exit Do
                        If sS.NutzNummer > 0 AndAlso sS.Erntejahr > DModell.AktuellesJahr Then
                            Exit Do
                        End If

                        Anbau = AnbauErstellen(sS, AnbauTypen.WeiterErmitteln, Anbau.HKultur)
                        If Anbau.AnbauListe.Count > 0 Then
                            LfdNr += 1
                            Dim anb = Anbau.AnbauListe(0)
                            anb.lfdnr = LfdNr
                            xAnbauten.Add(anb)
                        End If
                        If sS.Erntejahr > DModell.AktuellesJahr Then
                            Exit Do
                        End If

                    Loop
                End If

                XSchlag.anbauten = xAnbauten.ToArray
            Next

            ' The change pass reuses the betriebsdaten of the outer run, so its flags can only add
            ' to those already set. The outer run starts from a new object.
            Dim xBetriebsDaten As EnniDBE2023.betriebsdaten = If(Kulturwechsel, xEnni.duengebedarf.betriebsdaten, New EnniDBE2023.betriebsdaten)


            If KgGefunden Then xBetriebsDaten.kompostausgebracht = True
            If AndereDuengerGefunden Then xBetriebsDaten.andereduengerausgebracht = True
            If KwGefunden Then xBetriebsDaten.duengungsoderbeweidungseinschraenkungen = True

            ' A BetriebsTyp Id of 2 sets the organic certification flag, and any other id writes
            ' False. The value is always marked specified.
            xBetriebsDaten.oekologischzertifiziert = (DModell.AktuellerBetrieb.BetriebsTyp.Id = 2)
            xBetriebsDaten.oekologischzertifiziertSpecified = True

            xEnni.duengebedarf.betriebsdaten = xBetriebsDaten
            ' The change pass runs once, after all base fields, on a copy of the parked list. It
            ' appends its schlag entries after the sorted base entries. Uses parked during that
            ' pass are not built again, because the recursive call skips this step.
            If Not Kulturwechsel AndAlso KulturWechselListe.Count > 0 Then
                XSchlaege.AddRange(ModellErstellen(KulturWechselListe.ToList, True))
            End If
            ' Returns before the fertiliser catalogue and the file writing, which the outer run
            ' does once for all entries.
            If Kulturwechsel Then
                Return XSchlaege
            End If
            xEnni.duengebedarf.schlaege = XSchlaege.ToArray

            ' Has to run after all schlag entries are built, because GetDüngung fills WDungliste
            ' and MDungliste during the build. It also sets AbbruchKriteriumGefunden, which is
            ' checked below.
            DüngerlistenEintragen()

            ' When ShowUnbekannteKulturen returns False, the export stops here without asking for
            ' a file.
            If Not ShowUnbekannteKulturen() Then
                Return Nothing
            End If
            If Not AbbruchKriteriumGefunden Then

                Dim diaSave As New System.Windows.Forms.SaveFileDialog
                diaSave.Filter = "Enni-XML|*.xml"
                diaSave.RestoreDirectory = True
                diaSave.FileName = $"EnniExport{DModell.AktuellesJahr}.xml"
                If diaSave.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    ' Serialising into a stream opened with FileMode.Create replaces any existing
                    ' file of that name.
                    Dim xmla As New XmlSerializer(GetType(EnniDBE2023.enni))
                    Using Stream As FileStream = File.Open(diaSave.FileName, FileMode.Create)
                        xmla.Serialize(Stream, xEnni)
                    End Using

                    ' The written file is read back as text and rewritten. For years before 2022
                    ' the herbst element name is changed. The XML declaration is replaced only if
                    ' it matches the exact text given.
                    Dim StreamReader As StreamReader = File.OpenText(diaSave.FileName)

                    Dim content = StreamReader.ReadToEnd
                    StreamReader.Close()
                    Dim StreamWriter As StreamWriter = File.CreateText(diaSave.FileName)
                    If DModell.AktuellesJahr < 2022 Then
                        content = content.Replace("n-ausnutzung-aus-herbstduengung", "n-verfuegbar-aus-herbstduengung")
                    End If
                    StreamWriter.Write(content.Replace("<?xml version=""1.0""?>", "<?xml version=""1.0""  encoding=""UTF-8""?>"))
                    StreamWriter.Close()

                End If

            End If
            Return Nothing


        End Function
        ''' <summary>
        ''' Builds the anbau entries for one use and returns them in an AnbauRückgabe, together with
        ''' the last number used, the matched crop and the fertiliser data. Numbering starts fresh
        ''' here: the previous crop gets 1, the autumn sowing or catch crop the next number, and the
        ''' use itself the number after that. AnbauTyp Hauptfrucht marks the base use, and
        ''' WeiterErmitteln marks a follow-up, which gets no previous-crop entry.
        ''' </summary>
        Private Function AnbauErstellen(PSchlag As Schlaege.Schlag, AnbauTyp As AnbauTypen, Voranbau As KulturNDS) As AnbauRückgabe
            Dim LfdNr As Integer
            Dim KwGefunden As Boolean
            Dim AnbauOhneDuengung As Boolean
            Dim ABack As New AnbauRückgabe
            Dim Anbau As New EnniDBE2023.anbau
            Dim HKult As KulturNDS = Nothing
            Dim VKult As KulturNDS = Nothing
            ' Crops are looked up by AltId in the table read by ListenLesen. HKult stays Nothing
            ' for a crop that is not in the table; KwGefunden then stays False and the use adds no
            ' entry of its own.
            If KulturListe.ContainsKey(PSchlag.Hauptkultur.AltId) Then
                HKult = KulturListe(PSchlag.Hauptkultur.AltId)
            End If

            ' AltId 399 or a vegetable crop goes to the vegetable builder. A later-year vegetable
            ' use is only built when its crop has an autumn requirement; otherwise an empty result
            ' is returned.
            If PSchlag.Hauptkultur.AltId = 399 OrElse (HKult IsNot Nothing AndAlso HKult.IstGemüse) Then
                If PSchlag.Erntejahr > DModell.AktuellesJahr AndAlso (HKult Is Nothing OrElse Not HKult.HerbstBedarf) Then Return ABack
                Return GemüseAnbauErstellen(PSchlag)
            End If


            ' Fertiliser data is fetched before the crop checks because both the catch-crop entry
            ' and the use's own entry take their duengung lists from it.
            Dim Düngung As DungModell = GetDüngung(PSchlag, Nothing, HKult, AnbauTyp)


            If HKult IsNot Nothing Then
                If Voranbau IsNot Nothing Then
                    ' A follow-up whose crop is vegetable while the previous one was not, or the
                    ' other way round, is parked for the change pass. It returns no entries and no
                    ' culture.
                    If Not Voranbau.IstGemüse = HKult.IstGemüse Then
                        KulturWechselListe.Add(PSchlag)
                        ABack.AnbauTyp = AnbauTypen.KulturbereichWechselZweite
                        Return ABack
                    End If
                End If

                ABack.HKultur = HKult

                ' Only a base arable use gets a previous-crop entry; grassland, follow-ups and
                ' strawberries do not. That entry always takes number 1.
                If Not HKult.IstGrünland AndAlso
                   Not AnbauTyp = AnbauTypen.WeiterErmitteln AndAlso Not HKult.IstErdbeere AndAlso Not HKult.IstGemüse Then
                    Dim xVK = VorkulturErmitteln(PSchlag, HKult)
                    LfdNr = 1
                    xVK.lfdnr = LfdNr
                    ABack.AnbauListe.Add(xVK)

                End If

                If HKult.IstGrünland Then
                    Anbau.fruchtklasse = EnniDBE2023.fruchtklasse.GRUENLAND
                    Dim Legu As String
                    ' The legume share bands use the .01 steps as upper bounds: 5 gives "0-5 %",
                    ' 5.5 and 10 give "6-10 %", 20.005 gives "11-20 %" and 25 gives "21-100 %".
                    If PSchlag.Leguminosenanteil < 5.01 Then
                        Legu = "0-5 %"
                    ElseIf PSchlag.Leguminosenanteil < 10.01 Then
                        Legu = "6-10 %"
                    ElseIf PSchlag.Leguminosenanteil < 20.01 Then
                        Legu = "11-20 %"
                    Else
                        Legu = "21-100 %"
                    End If
                    Anbau.leguminosenanteil = Legu
                    KwGefunden = True
                ElseIf HKult.IstGemüse OrElse HKult.IstErdbeere Then
                    Anbau.fruchtklasse = EnniDBE2023.fruchtklasse.GARTENBAU
                    If PSchlag.IstVerfrueht Then
                        Anbau.folie = True

                    End If
                    Anbau.folieSpecified = True
                    'oder Erdbeere Vorfrucht-Code suchen
                    If VKult Is Nothing AndAlso KulturListe.ContainsKey(PSchlag.Vorkultur.AltId) Then
                        VKult = KulturListe(PSchlag.Vorkultur.AltId)
                    End If

                    If VKult IsNot Nothing Then Anbau.gartenbauvorfrucht = GetVorfruchtGemüse(VKult)
                    Anbau.kulturfolge = 1
                    If AnbauTyp = AnbauTypen.WeiterErmitteln Then
                        Anbau.fruchtklasse = EnniDBE2023.fruchtklasse.GARTENBAU

                        If PSchlag.NutzNummer > 0 AndAlso PSchlag.Erntejahr = DModell.AktuellesJahr Then KwGefunden = True
                        Anbau.vorkulturlfdnr = PSchlag.NutzNummer - 1
                        Anbau.kulturfolge = PSchlag.NutzNummer
                    Else
                        KwGefunden = True
                    End If

                    Anbau.kulturfolgeSpecified = True
                    Anbau.anbauflaeche = PSchlag.Flaeche
                    Anbau.anbauflaecheSpecified = True

                Else
                    ' A follow-up is a ZWEITFRUCHT and is only counted when it is a current-year
                    ' use with NutzNummer above 0. A base use is the HAUPTFRUCHT and is always
                    ' counted.
                    If AnbauTyp = AnbauTypen.WeiterErmitteln Then
                        Anbau.fruchtklasse = EnniDBE2023.fruchtklasse.ZWEITFRUCHT
                        If PSchlag.NutzNummer > 0 AndAlso PSchlag.Erntejahr = DModell.AktuellesJahr Then KwGefunden = True
                    Else
                        Anbau.fruchtklasse = EnniDBE2023.fruchtklasse.HAUPTFRUCHT
                        KwGefunden = True
                    End If

                End If
                Anbau.fruchtklasseSpecified = True
                ' Only a base use (NutzNummer 0) gets the preceding autumn entry. A crop with an
                ' autumn requirement gets a HERBSTANSAAT from HerbstAnsaatErmitteln; any other
                ' crop gets the catch crop, if one is grown. Example: previous crop 1, catch crop
                ' 2, main crop 3.
                If Not PSchlag.NutzNummer > 0 Then
                    If HKult.HerbstBedarf Then
                        Dim xHerbst = HerbstAnsaatErmitteln(PSchlag, HKult, PSchlag.Erntejahr)
                        LfdNr += 1
                        xHerbst.lfdnr = LfdNr
                        ABack.AnbauListe.Add(xHerbst)
                    Else
                        Dim xZW = ZwischenfruchtErmitteln(PSchlag, PSchlag.Erntejahr)


                        If HKult.IstGemüse Then
                            If xZW IsNot Nothing Then
                                Anbau.gartenbauvorfrucht = xZW.ernterueckstand.ToString
                            End If
                        Else
                            If xZW IsNot Nothing Then
                                LfdNr += 1
                                xZW.lfdnr = LfdNr
                                xZW.duengungen = New EnniDBE2023.anbauDuengungen
                                ' The catch crop receives the same duengung list as the use
                                ' itself, taken from DungMAP for this field.
                                If Düngung.DungMAP.ContainsKey(PSchlag) AndAlso Düngung.DungMAP(PSchlag).Count > 0 Then xZW.duengungen.duengung = Düngung.DungMAP(PSchlag).ToArray

                                ABack.AnbauListe.Add(xZW)
                            End If

                        End If
                    End If
                End If

                Anbau.fruchtart = HKult.FruchtID
                Anbau.fruchtartbezeichnung = HKult.Name
                ' The yield falls back in order: the real yield, then the field's planned yield,
                ' then the crop's default. A 0 at any step moves on to the next.
                Anbau.ertrag = PSchlag.RealErtrag()
                If Anbau.ertrag = 0 Then Anbau.ertrag = PSchlag.Ertrag
                If Anbau.ertrag = 0 Then Anbau.ertrag = PSchlag.Hauptkultur.Ertrag
                Anbau.ertragSpecified = True
                Anbau.bezugszeitraum = DModell.AktuellesJahr

                ' Crude protein is written only when the crop table gives a positive value.
                If HKult.RPnormal > 0 Then
                    Anbau.rpgehaltprozent = HKult.RPnormal
                    Anbau.rpgehaltprozentSpecified = True
                End If

                ' A harvest-residue element is written only when the crop table names a residue.
                ' StrohBergen then decides between removed and left on the field.
                If Not String.IsNullOrWhiteSpace(HKult.ErnteRest) Then
                    If PSchlag.StrohBergen Then
                        Anbau.ernterueckstand = EnniDBE2023.ernterueckstand.ABGEFAHREN
                    Else
                        Anbau.ernterueckstand = EnniDBE2023.ernterueckstand.VERBLEIBT
                    End If
                    Anbau.ernterueckstandSpecified = True
                End If

            End If
            ' The Nmin value is attached to base uses, ZweiteFrucht entries and horticulture
            ' entries, but not to arable follow-ups.
            If AnbauTyp = AnbauTypen.Hauptfrucht OrElse AnbauTyp = AnbauTypen.ZweiteFrucht OrElse
                Anbau.fruchtklasse = EnniDBE2023.fruchtklasse.GARTENBAU Then
                Dim NminDetail = PSchlag.AktuellerNmin
                If NminDetail IsNot Nothing Then
                    Anbau.nmin = NminDetail.NminWert
                    Anbau.nminSpecified = True
                End If

            End If

            ' The autumn N utilisation is exported for a base use whose crop has an autumn
            ' requirement, even when it is 0, rounded to 5 decimals. A positive value sets
            ' WgGefunden.
            If HKult IsNot Nothing AndAlso HKult.HerbstBedarf AndAlso AnbauTyp = AnbauTypen.Hauptfrucht Then
                Anbau.nausnutzungausherbstduengung = Math.Round(Düngung.Herbst, 5)
                Anbau.nausnutzungausherbstduengungSpecified = True
                If Düngung.Herbst > 0 Then ABack.WgGefunden = True
            End If

            Dim Du As New EnniDBE2023.anbauDuengungen
            Anbau.duengungen = Du
            ' If the field has fertiliser, its list is attached. Without any, from 2022 on the
            ' entry states that no active fertilising took place; for earlier years the duengungen
            ' element stays empty.
            If Düngung.DungMAP.ContainsKey(PSchlag) AndAlso Düngung.DungMAP(PSchlag).Count > 0 Then
                If Not AnbauOhneDuengung Then
                    Anbau.duengungen.duengung = Düngung.DungMAP(PSchlag).ToArray
                End If

            Else
                If DModell.AktuellesJahr > 2021 Then
                    Anbau.duengungen.keineaktiveduengung = True
                    Anbau.duengungen.keineaktiveduengungSpecified = True
                End If

            End If
            ' The use's own entry takes the next number after any preceding entries, and that
            ' number is handed back so the caller can continue from it.
            LfdNr += 1
            Anbau.lfdnr = LfdNr

            ABack.LfdNr = LfdNr
            ' Only counted uses are added to the list, so a crop missing from the table adds
            ' nothing here.
            If KwGefunden Then ABack.AnbauListe.Add(Anbau)


            ABack.Dung = Düngung

            Return ABack

        End Function



        ''' <summary>
        ''' Builds horticulture entries for a vegetable field and its current-year follow-ups.
        ''' Resetting GemNutzListe and iSatzNr here makes numbering and predecessor matching start
        ''' fresh for each field. The first use outside the current year is added only if it is a
        ''' strawberry crop, and the walk then stops.
        ''' </summary>
        Private Function GemüseAnbauErstellen(PfSchlag As Schlaege.Schlag) As AnbauRückgabe
            GemNutzListe = New List(Of GemNutzung)
            Dim X As New AnbauRückgabe
            iSatzNr = 0

            Dim Anbau As New EnniDBE2023.anbau
            Dim SchlagList As New List(Of Schlaege.Schlag) From {PfSchlag}
            Dim FSchlag = PfSchlag.FolgeSchlag
            ' i runs from 0 to 3, so at most four follow-ups join the base use.
            For i = 0 To 3
                If FSchlag IsNot Nothing AndAlso FSchlag.Erntejahr = DModell.AktuellesJahr Then
                    SchlagList.Add(FSchlag)
                    FSchlag = FSchlag.FolgeSchlag
                Else
                    If FSchlag IsNot Nothing AndAlso KulturListe.ContainsKey(FSchlag.Hauptkultur.AltId) AndAlso KulturListe(FSchlag.Hauptkultur.AltId).IstErdbeere Then
                        SchlagList.Add(FSchlag)
                    End If
                    Exit For
                End If

            Next

            For Each ES In SchlagList

                ' A use with Sätze yields one entry for each Satz whose culture resolves. A use
                ' without Sätze yields one entry for the whole field.
                If ES.SatzListe IsNot Nothing AndAlso ES.SatzListe.Count > 0 Then
                    For Each E In ES.SatzListe
                        Dim X1 = GemüseAnbauSchlagSatz(ES, E)
                        If X1 IsNot Nothing Then X.AnbauListe.AddRange(X1)
                    Next
                Else
                    Dim X1 = GemüseAnbauSchlag(ES)
                    If X1 IsNot Nothing Then X.AnbauListe.AddRange(X1)
                End If
            Next
            Return X

        End Function
        ''' <summary>
        ''' Record of an entry already written for the current vegetable field: its number, culture,
        ''' area and kulturfolge. Later entries look here for their predecessor by culture.
        ''' </summary>
        Private Class GemNutzung
            Public Property Kultur As Kulturen.Kultur

            Public Property AnbauNr As Integer

            Public Property Fläche As Double
            Public Property KulturFolgeNr As Integer
            Public Property NDSKultur As KulturNDS
        End Class

        Private GemNutzListe As List(Of GemNutzung)
        Private iSatzNr As Integer
        ''' <summary>
        ''' Builds the entry for one Satz of a vegetable use. iSatzNr advances even when the culture
        ''' is unknown, so an unknown Satz leaves a gap in the numbering. In that case the culture
        ''' is recorded in UnbekannteKulturen and the method returns Nothing.
        ''' </summary>
        Public Function GemüseAnbauSchlagSatz(PSchlag As Schlaege.Schlag, Satz As Saetze.Satz) As List(Of EnniDBE2023.anbau)

            Dim XAnbauList As New List(Of EnniDBE2023.anbau)

            Dim ZFGef As Boolean = False
            Dim NDSKult As KulturNDS
            NDSKult = Nothing
            If KulturListe.ContainsKey(Satz.Kultur.AltId) Then NDSKult = KulturListe(Satz.Kultur.AltId)
            ' kulturfolge defaults to the use number, with the base use (0) counted as 1.
            Dim Folgenr As Integer = If(PSchlag.NutzNummer = 0, 1, PSchlag.NutzNummer)
            iSatzNr += 1
            If NDSKult IsNot Nothing Then
                Dim Anbau As New EnniDBE2023.anbau
                Anbau.fruchtklasse = EnniDBE2023.fruchtklasse.GARTENBAU
                Anbau.fruchtklasseSpecified = True
                Anbau.lfdnr = iSatzNr
                Dim Gem As New GemNutzung With {
                         .AnbauNr = iSatzNr,
                         .Kultur = Satz.Kultur,
                         .Fläche = Satz.Flaeche,
                         .NDSKultur = NDSKult
                     }
                If Satz?.Vorkultur Is Nothing Then
                    Anbau.kulturfolge = Folgenr
                    Gem.KulturFolgeNr = Folgenr
                Else

                    ' Predecessors are matched by reference to the Satz's previous culture, newest
                    ' kulturfolge first. If none is found, the entry keeps the default and points
                    ' to number 1 when it is not first in the sequence. If one is found, it
                    ' follows that entry. If several match, the one with equal area wins, compared
                    ' at 4 decimals, then 3, down to 0, and the newest is taken if none matches.
                    ' Example: area 0.5 against 0.4999 and 0.5 picks 0.5 at 4 decimals.
                    Dim laBack = GemNutzListe.Where(Function(GN) GN.Kultur Is Satz.Vorkultur).OrderByDescending(Function(GN) GN.KulturFolgeNr).ToList
                    If laBack.Count = 0 Then
                        Anbau.kulturfolge = Folgenr
                        Gem.KulturFolgeNr = Folgenr
                        If Folgenr > 1 Then
                            Anbau.vorkulturlfdnr = 1
                        End If

                    ElseIf laBack.Count = 1 Then
                        Anbau.vorkulturlfdnr = laBack(0).AnbauNr
                        Gem.KulturFolgeNr = laBack(0).KulturFolgeNr + 1
                        Anbau.kulturfolge = Gem.KulturFolgeNr
                        Anbau.vorfruchtart = laBack(0).NDSKultur.FruchtID
                        ZFGef = True
                    Else
                        Dim x As GemNutzung = Nothing
                        Dim lfd As Integer = 4
                        Do
                            For Each GemN In laBack
                                If Math.Round(GemN.Fläche, lfd) = Math.Round(Gem.Fläche, lfd) Then
                                    x = GemN
                                    Exit For

                                End If

                            Next
                            If x IsNot Nothing Then Exit Do
                            lfd -= 1
                        Loop While lfd >= 0
                        If x Is Nothing Then x = laBack(0)

                        Anbau.vorkulturlfdnr = x.AnbauNr
                        Gem.KulturFolgeNr = x.KulturFolgeNr + 1
                        Anbau.kulturfolge = Gem.KulturFolgeNr
                        Anbau.vorfruchtart = x.NDSKultur.FruchtID
                        ZFGef = True
                    End If

                End If

                ' The record is added only after predecessor matching, so a Satz cannot match
                ' itself.
                GemNutzListe.Add(Gem)
                Anbau.kulturfolgeSpecified = True
                Anbau.fruchtartbezeichnung = NDSKult.Name
                Anbau.fruchtart = NDSKult.FruchtID
                'bezugszeitraum ist immer einjarhig
                Anbau.bezugszeitraum = PSchlag.Erntejahr
                ' Without a matched predecessor, the previous culture comes from the Satz or,
                ' failing that, from the use. AltId 399 falls back to table entry 97. An unknown
                ' previous culture is recorded and no vorfrucht is written.
                If Not ZFGef Then

                    Dim LNDSKult As KulturNDS = Nothing
                    Dim LKult = If(Satz.Vorkultur Is Nothing, PSchlag.Vorkultur, Satz.Vorkultur)
                    If KulturListe.ContainsKey(LKult.AltId) Then LNDSKult = KulturListe(LKult.AltId)
                    If LNDSKult Is Nothing AndAlso LKult.AltId = 399 Then
                        LNDSKult = KulturListe(97)
                    End If
                    If LNDSKult Is Nothing Then

                        If Not UnbekannteKulturen.Contains(LKult) Then UnbekannteKulturen.Add(LKult)

                    Else

                        ' For strawberries, a past-year use gets nothing more. A later-year use is
                        ' exported as the follow-on crop chosen by ErdbeerFolgeanbau, with Nmin 0
                        ' and numbered from the LfdNr field. A current-year use is preceded by the
                        ' entry from VorFruchtBeiErdbeeren, which advances LfdNr itself before
                        ' this entry takes the next number.
                        If NDSKult.IstErdbeere Then
                            ZFGef = True
                            If PSchlag.Erntejahr < DModell.AktuellesJahr Then
                            ElseIf PSchlag.Erntejahr > DModell.AktuellesJahr Then
                                Dim ErdbNDSKult = ErdbeerFolgeanbau(PSchlag)
                                Anbau.fruchtartbezeichnung = ErdbNDSKult.Name
                                Anbau.fruchtart = ErdbNDSKult.FruchtID
                                Anbau.bezugszeitraum = DModell.AktuellesJahr
                                LfdNr += 1
                                Anbau.lfdnr = LfdNr
                                Anbau.nmin = 0.0
                                Anbau.nminSpecified = True
                            Else

                                Dim vf = VorFruchtBeiErdbeeren(PSchlag)
                                If vf IsNot Nothing Then
                                    XAnbauList.Add(vf)
                                    LfdNr += 1
                                    Anbau.lfdnr = LfdNr
                                End If
                            End If
                        Else
                            If Satz.Vorkultur Is Nothing Then
                                Anbau.gartenbauvorfrucht = GetVorfruchtGemüse(LNDSKult)
                            Else
                                Anbau.gartenbauvorfrucht = GetVorfruchtGemüse(LNDSKult)
                            End If


                        End If

                    End If
                End If
                Dim NminDetail = PSchlag.AktuellerNmin
                If NminDetail IsNot Nothing Then
                    ' A late Nmin sample becomes a flag instead of the value itself; the flag is
                    ' True for any value other than 0.
                    If Satz.NminSpät Then
                        Anbau.nminprobein4wochennacheinarbeitungvorkultur = (NminDetail.NminWert <> 0)
                        Anbau.nminprobein4wochennacheinarbeitungvorkulturSpecified = True
                    Else
                        Anbau.nmin = NminDetail.NminWert
                        Anbau.nminSpecified = True
                    End If
                End If
                Anbau.ernterueckstand = EnniDBE2023.ernterueckstand.VERBLEIBT
                Anbau.ernterueckstandSpecified = True

                Anbau.ertrag = Satz.Ertrag

                If Anbau.ertrag = 0 Then Anbau.ertrag = Satz.Kultur.Ertrag

                ' folieSpecified follows the flag, so the element is left out entirely when the
                ' Satz is not forced early.
                Anbau.folie = Satz.IstVerfrueht
                Anbau.folieSpecified = Satz.IstVerfrueht

                Anbau.anbauflaeche = Satz.Flaeche
                Anbau.anbauflaecheSpecified = True
                Anbau.ertragSpecified = True

                ' Passing the Satz makes GetDüngung keep only bookings that have no Satz or belong
                ' to this Satz, and gather them under the Satz key as well.
                Dim Duenger As DungModell = GetDüngung(PSchlag, Satz, NDSKult, AnbauTypen.Hauptfrucht)

                If Duenger.DungMAP.ContainsKey(Satz) AndAlso Duenger.DungMAP(Satz).Count > 0 Then
                    ' Comparing a Boolean to Nothing tests for False. So when no Nmin was set but
                    ' fertiliser exists, an Nmin of 0 is written.
                    Dim nmin = Anbau.nminSpecified
                    If nmin = Nothing Then
                        Anbau.nmin = 0.0
                        Anbau.nminSpecified = True
                    End If

                    Anbau.duengungen = New EnniDBE2023.anbauDuengungen
                    Anbau.duengungen.duengung = Duenger.DungMAP(Satz).ToArray


                End If

                XAnbauList.Add(Anbau)
                Return XAnbauList

            Else
                If Not UnbekannteKulturen.Contains(Satz.Kultur) Then UnbekannteKulturen.Add(Satz.Kultur)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Chooses between two fixed table entries depending on whether the field's order start
        ''' lies before 1 January of the current year. Both keys must exist in KulturListe, or the
        ''' lookup throws KeyNotFoundException.
        ''' </summary>
        Private Function ErdbeerFolgeanbau(PSchlag As Schlaege.Schlag) As KulturNDS
            If PSchlag.BestellBeginn < CDate("01.01." & DModell.AktuellesJahr) Then
                Return KulturListe(362)
            Else
                Return KulturListe(290)
            End If
        End Function

        ''' <summary>
        ''' Counterpart of GemüseAnbauSchlagSatz for a use without Sätze: the whole field becomes
        ''' one entry with its own area, yield and Nmin. A deleted use returns Nothing without
        ''' taking a number.
        ''' </summary>
        Public Function GemüseAnbauSchlag(PSchlag As Schlaege.Schlag) As List(Of EnniDBE2023.anbau)
            If PSchlag.Geloescht Then Return Nothing

            Dim XAnbauList As New List(Of EnniDBE2023.anbau)
            Dim ZFGef As Boolean = False
            Dim NDSKult As KulturNDS
            NDSKult = Nothing

            If KulturListe.ContainsKey(PSchlag.Hauptkultur.AltId) Then NDSKult = KulturListe(PSchlag.Hauptkultur.AltId)

            Dim Folgenr As Integer = If(PSchlag.NutzNummer = 0, 1, PSchlag.NutzNummer)
            iSatzNr += 1
            If NDSKult IsNot Nothing Then
                Dim Anbau As New EnniDBE2023.anbau

                Anbau.fruchtklasse = EnniDBE2023.fruchtklasse.GARTENBAU
                Anbau.fruchtklasseSpecified = True
                Anbau.lfdnr = iSatzNr
                Dim Gem As New GemNutzung With {
                        .AnbauNr = iSatzNr,
                        .Kultur = PSchlag.Hauptkultur,
                        .Fläche = PSchlag.Flaeche,
                        .NDSKultur = NDSKult,
                        .KulturFolgeNr = Folgenr
                    }
                Anbau.kulturfolge = Folgenr
                Anbau.kulturfolgeSpecified = True
                ' For the first in the sequence, a strawberry crop is preceded by its
                ' previous-crop entry. Other crops get a gartenbauvorfrucht only when NutzNummer
                ' is exactly 1, since Folgenr 1 covers both NutzNummer 0 and 1.
                If Folgenr = 1 Then
                    Dim LNDSKult As KulturNDS = Nothing
                    Dim LKult = PSchlag.Vorkultur

                    If KulturListe.ContainsKey(LKult.AltId) Then LNDSKult = KulturListe(LKult.AltId)
                    If NDSKult.IstErdbeere Then
                        Dim vf = VorFruchtBeiErdbeeren(PSchlag)
                        If vf IsNot Nothing Then
                            XAnbauList.Add(vf)
                            LfdNr += 1
                            Anbau.lfdnr = LfdNr
                        End If
                    Else

                        If LNDSKult Is Nothing AndAlso LKult.AltId = 399 Then LNDSKult = KulturListe(97)
                        If PSchlag.NutzNummer > 0 Then Anbau.gartenbauvorfrucht = GetVorfruchtGemüse(LNDSKult)
                    End If


                Else
                    ' Later uses look up their predecessor the same way as in
                    ' GemüseAnbauSchlagSatz. If none is found, the entry gets kulturfolge 2
                    ' whatever its NutzNummer.
                    Dim laBack = GemNutzListe.Where(Function(GN) GN.Kultur Is PSchlag.Vorkultur).OrderByDescending(Function(GN) GN.KulturFolgeNr).ToList
                    If laBack.Count = 0 Then
                        Anbau.kulturfolge = 2
                        Gem.KulturFolgeNr = 2
                    ElseIf laBack.Count = 1 Then
                        Anbau.vorkulturlfdnr = laBack(0).AnbauNr
                        Gem.KulturFolgeNr = laBack(0).KulturFolgeNr + 1
                        Anbau.kulturfolge = Gem.KulturFolgeNr
                        Anbau.vorfruchtart = laBack(0).NDSKultur.FruchtID

                    Else
                        Dim x As GemNutzung = Nothing
                        Dim lfd As Integer = 4
                        Do
                            For Each GemN In laBack
                                If Math.Round(GemN.Fläche, lfd) = Math.Round(Gem.Fläche, lfd) Then
                                    x = GemN
                                    Exit For

                                End If

                            Next
                            If x IsNot Nothing Then Exit Do
                            lfd -= 1
                        Loop While lfd >= 0
                        If x Is Nothing Then x = laBack(0)
                        Anbau.vorkulturlfdnr = x.AnbauNr
                        Gem.KulturFolgeNr = x.KulturFolgeNr + 1
                        Anbau.kulturfolge = Gem.KulturFolgeNr
                        Anbau.vorfruchtart = x.NDSKultur.FruchtID

                    End If
                End If
                GemNutzListe.Add(Gem)
                Anbau.kulturfolgeSpecified = True
                Anbau.fruchtartbezeichnung = NDSKult.Name
                Anbau.fruchtart = NDSKult.FruchtID
                Dim NminDetail = PSchlag.AktuellerNmin
                If NminDetail IsNot Nothing Then
                    If PSchlag.NminSpaet Then

                        Anbau.nminprobein4wochennacheinarbeitungvorkultur = (NminDetail.NminWert <> 0)
                        Anbau.nminprobein4wochennacheinarbeitungvorkulturSpecified = True
                    Else
                        Anbau.nmin = NminDetail.NminWert
                        Anbau.nminSpecified = True
                    End If

                End If

                Anbau.bezugszeitraum = PSchlag.Erntejahr
                Anbau.ernterueckstand = EnniDBE2023.ernterueckstand.VERBLEIBT
                Anbau.ernterueckstandSpecified = True
                Anbau.ertrag = PSchlag.Ertrag

                Anbau.folie = PSchlag.IstVerfrueht
                Anbau.folieSpecified = PSchlag.IstVerfrueht
                Anbau.anbauflaeche = PSchlag.Flaeche
                Anbau.anbauflaecheSpecified = True
                Anbau.ertragSpecified = True



                Dim Duenger As DungModell = GetDüngung(PSchlag, Nothing, NDSKult, AnbauTypen.Hauptfrucht)

                ' Only the field key is used here, because no Satz was passed to GetDüngung.
                If Duenger.DungMAP.ContainsKey(PSchlag) AndAlso Duenger.DungMAP(PSchlag).Count > 0 Then

                    Anbau.duengungen = New EnniDBE2023.anbauDuengungen
                    Anbau.duengungen.duengung = Duenger.DungMAP(PSchlag).ToArray
                End If
                XAnbauList.Add(Anbau)
                Return XAnbauList

            Else
                If Not UnbekannteKulturen.Contains(PSchlag.Hauptkultur) Then UnbekannteKulturen.Add(PSchlag.Hauptkultur)
            End If


            Return Nothing
        End Function

        ''' <summary>
        ''' Builds the previous-autumn sowing entry for a crop with an autumn requirement, dated to
        ''' the year before Jahr. The sowing window defaults to the later option, nach1509 for the
        ''' PSCode BRSNW group and nach0110 for other crops. It is replaced by the window of each
        ''' displayed mechanical, non-catch-crop booking dated before the current year; with several
        ''' such details, the last one iterated wins.
        ''' </summary>
        Private Function HerbstAnsaatErmitteln(Schlag As Schlaege.Schlag, HKult As KulturNDS, Jahr As Integer) As EnniDBE2023.anbau
            Dim Buch = Schlag.BuchungsZuordnungen.Values.Where(
           Function(BE)
               Return BE.Anzeigen = True AndAlso BE.Sammelbuchung.Bereich = BuchungsBereich.Mechanisch
           End Function)
            Dim Anbau As New EnniDBE2023.anbau
            Anbau.fruchtklasse = EnniDBE2023.fruchtklasse.HERBSTANSAAT
            Anbau.fruchtklasseSpecified = True
            Anbau.fruchtart = HKult.FruchtID
            Anbau.fruchtartbezeichnung = HKult.Name
            Anbau.ertrag = Schlag.Ertrag
            Anbau.ertragSpecified = True
            If Not String.IsNullOrWhiteSpace(HKult.ErnteRest) Then
                If Schlag.StrohBergen Then
                    Anbau.ernterueckstand = EnniDBE2023.ernterueckstand.ABGEFAHREN
                Else
                    Anbau.ernterueckstand = EnniDBE2023.ernterueckstand.VERBLEIBT
                End If
                Anbau.ernterueckstandSpecified = True
            End If


            Anbau.ertrag = Schlag.Ertrag

            Anbau.bezugszeitraum = Jahr - 1
            If Schlag.Hauptkultur.Kulturgruppe.PSCode = "BRSNW" Then
                Anbau.aussaattermin = EnniDBE2023.aussaattermin.nach1509
            Else
                Anbau.aussaattermin = EnniDBE2023.aussaattermin.nach0110
            End If


            For Each BZ In Buch
                For Each D In BZ.Sammelbuchung.Details
                    Dim S = TryCast(D, BeDetail)
                    If S Is Nothing Then Continue For
                    If S.IstZwischenfrucht Then Continue For
                    If BZ.Datum.Year >= DModell.AktuellesJahr Then Continue For

                    Anbau.aussaattermin = GetAussaattermin(BZ)
                Next
            Next
            Anbau.aussaatterminSpecified = True
            Return Anbau

        End Function


        ''' <summary>
        ''' Builds the previous-crop entry for a base arable use, dated to the year before. With a
        ''' preceding use, that use's culture and yield are taken, and AltId 399 is resolved through
        ''' the use's Sätze. An unmatched culture is recorded in UnbekannteKulturen, and the entry
        ''' is returned with only the year set. Without a preceding use, the field's Vorkultur is
        ''' used, falling back to table entry 1 when it is unknown.
        ''' </summary>
        Private Function VorkulturErmitteln(Schlag As Schlaege.Schlag, HKult As KulturNDS) As EnniDBE2023.anbau
            Dim Vorkult As KulturNDS
            Dim Anbau As New EnniDBE2023.anbau
            Anbau.bezugszeitraum = DModell.AktuellesJahr - 1
            Dim VSchlag = Schlag.Vorschlag
            If VSchlag IsNot Nothing Then
                If KulturListe.ContainsKey(VSchlag.Hauptkultur.AltId) OrElse VSchlag.Hauptkultur.AltId = 399 Then

                    If VSchlag.Hauptkultur.AltId = 399 Then
                        Vorkult = VKGemüseKulturen(VSchlag)
                    Else
                        Vorkult = KulturListe(VSchlag.Hauptkultur.AltId)
                    End If
                    If Vorkult Is Nothing Then
                        If Not UnbekannteKulturen.Contains(VSchlag.Hauptkultur) Then UnbekannteKulturen.Add(VSchlag.Hauptkultur)
                        Return Anbau
                    End If

                    If HKult IsNot Nothing AndAlso HKult.IstGemüse Then
                        If Vorkult.FruchtKlasse = "Nebenfrucht" Then
                            Anbau.fruchtklasse = EnniDBE2023.fruchtklasse.GARTENBAUVORFRUCHTGARTENBAU
                        ElseIf Vorkult.FruchtKlasse = "Hauptfrucht" Then
                            Anbau.fruchtklasse = EnniDBE2023.fruchtklasse.GARTENBAUVORFRUCHTACKERBAU
                        Else
                            Anbau.fruchtklasse = EnniDBE2023.fruchtklasse.GARTENBAUVORFRUCHTGRUENLAND

                        End If

                    Else
                        ' The double negation reduces to "vegetable or strawberry". Either of
                        ' these, or a cabbage crop, gives VORFRUCHTGARTENBAU. Grassland gives
                        ' VORFRUCHTGRUENLAND before an arable crop and GRUENLAND before grassland;
                        ' anything else gives VORFRUCHTACKERBAU.
                        If Not (Not Vorkult.IstGemüse AndAlso Not Vorkult.IstErdbeere) OrElse
                     Vorkult.IstKohl Then
                            Anbau.fruchtklasse = EnniDBE2023.fruchtklasse.VORFRUCHTGARTENBAU
                        ElseIf Vorkult.IstGrünland Then
                            If Not HKult.IstGrünland Then

                                Anbau.fruchtklasse = EnniDBE2023.fruchtklasse.VORFRUCHTGRUENLAND
                            Else
                                Anbau.fruchtklasse = EnniDBE2023.fruchtklasse.GRUENLAND
                            End If
                        Else
                            Anbau.fruchtklasse = EnniDBE2023.fruchtklasse.VORFRUCHTACKERBAU

                        End If
                    End If
                    ' The residue follows StrohBergen of the preceding use only when the crop
                    ' table names a residue; otherwise it is left on the field.
                    If Not String.IsNullOrWhiteSpace(Vorkult.ErnteRest) Then
                        If VSchlag.StrohBergen Then
                            Anbau.ernterueckstand = EnniDBE2023.ernterueckstand.ABGEFAHREN
                        Else
                            Anbau.ernterueckstand = EnniDBE2023.ernterueckstand.VERBLEIBT
                        End If
                    Else
                        Anbau.ernterueckstand = EnniDBE2023.ernterueckstand.VERBLEIBT
                    End If
                    Anbau.ernterueckstandSpecified = True
                    Anbau.fruchtklasseSpecified = True
                    Anbau.fruchtart = Vorkult.FruchtID
                    Anbau.fruchtartbezeichnung = Vorkult.Name
                    Anbau.ertrag = VSchlag.RealErtrag()
                    If Anbau.ertrag = 0 Then Anbau.ertrag = VSchlag.Ertrag
                    If Anbau.ertrag = 0 Then Anbau.ertrag = VSchlag.Hauptkultur.Ertrag
                    Anbau.ertragSpecified = True
                Else
                    If Not UnbekannteKulturen.Contains(VSchlag.Hauptkultur) Then UnbekannteKulturen.Add(VSchlag.Hauptkultur)
                End If
            Else
                If KulturListe.ContainsKey(Schlag.Vorkultur.AltId) Then
                    Vorkult = KulturListe(Schlag.Vorkultur.AltId)
                Else
                    If Not UnbekannteKulturen.Contains(Schlag.Vorkultur) Then UnbekannteKulturen.Add(Schlag.Vorkultur)
                    Vorkult = KulturListe(1)
                End If

                If HKult IsNot Nothing AndAlso HKult.IstGemüse Then
                    If Vorkult.FruchtKlasse = "Nebenfrucht" Then
                        Anbau.fruchtklasse = EnniDBE2023.fruchtklasse.GARTENBAUVORFRUCHTGARTENBAU
                    ElseIf Vorkult.FruchtKlasse = "Hauptfrucht" Then
                        Anbau.fruchtklasse = EnniDBE2023.fruchtklasse.GARTENBAUVORFRUCHTACKERBAU
                    Else
                        Anbau.fruchtklasse = EnniDBE2023.fruchtklasse.GARTENBAUVORFRUCHTGRUENLAND

                    End If

                Else
                    ' Without a preceding use, the class comes from the table's FruchtKlasse text.
                    ' "Nebenfrucht" or a vegetable gives VORFRUCHTGARTENBAU, "Hauptfrucht" gives
                    ' VORFRUCHTACKERBAU, and any other text gives GRUENLAND.
                    If Vorkult.FruchtKlasse = "Nebenfrucht" OrElse Vorkult.IstGemüse Then
                        Anbau.fruchtklasse = EnniDBE2023.fruchtklasse.VORFRUCHTGARTENBAU
                    ElseIf Vorkult.FruchtKlasse = "Hauptfrucht" Then
                        Anbau.fruchtklasse = EnniDBE2023.fruchtklasse.VORFRUCHTACKERBAU
                    Else
                        Anbau.fruchtklasse = EnniDBE2023.fruchtklasse.GRUENLAND
                    End If
                End If

                If Not String.IsNullOrWhiteSpace(Vorkult.ErnteRest) Then
                    If Schlag.StrohBergen Then
                        Anbau.ernterueckstand = EnniDBE2023.ernterueckstand.ABGEFAHREN
                    Else
                        Anbau.ernterueckstand = EnniDBE2023.ernterueckstand.VERBLEIBT
                    End If
                Else
                    Anbau.ernterueckstand = EnniDBE2023.ernterueckstand.VERBLEIBT
                End If
                Anbau.ernterueckstandSpecified = True
                Anbau.fruchtklasseSpecified = True
                Anbau.fruchtart = Vorkult.FruchtID
                Anbau.fruchtartbezeichnung = Vorkult.Name
                ' The yield here is the Vorkultur's default yield, since there is no preceding use
                ' to read a real yield from.
                Anbau.ertrag = Schlag.Vorkultur.Ertrag
                Anbau.ertragSpecified = True
            End If

            Return Anbau
        End Function


        ''' <summary>
        ''' Resolves a field's culture from its Sätze. It prefers the smallest-area Satz that has a
        ''' previous culture, and otherwise takes the smallest-area Satz of all. It returns Nothing
        ''' when there are no Sätze, and also when that Satz's culture is not in the table, in which
        ''' case the culture is first recorded as unknown.
        ''' </summary>
        Private Function VKGemüseKulturen(Schlag As Schlaege.Schlag) As KulturNDS
            If Schlag.SatzListe IsNot Nothing Then
                Dim Satz As Saetze.Satz = Schlag.SatzListe.Where(Function(K) K.Vorkultur IsNot Nothing).OrderBy(Function(K) K.Flaeche).FirstOrDefault

                If Satz Is Nothing Then Satz = Schlag.SatzListe.OrderBy(Function(K) K.Flaeche). _
                    FirstOrDefault


                If Satz IsNot Nothing Then
                    If KulturListe.ContainsKey(Satz.Kultur.AltId) Then Return KulturListe(Satz.Kultur.AltId)
                    If Not UnbekannteKulturen.Contains(Satz.Kultur) Then UnbekannteKulturen.Add(Satz.Kultur)
                End If


            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Maps a crop to the vorfrucht group text. The checks run in order, so a cabbage is never
        ''' reported as other vegetable. Nothing or an unmatched crop gives the default text. The
        ''' Contains checks are case-sensitive, so "getreide" matches only that lower-case spelling
        ''' within FruchtGruppe. Example: a Mais crop whose name contains "Silo" gives "Silomais",
        ''' and one without it gives "Körnermais".
        ''' </summary>
        Private Function GetVorfruchtGemüse(Kultur As KulturNDS) As String
            Dim VFRFucht As String = "Sonstige Haupt-/Zwischenfrucht nicht i. d. Liste"
            If Kultur IsNot Nothing Then
                If Kultur.IstKohl Then
                    VFRFucht = "Kohlgemüse"
                ElseIf Kultur.IstGemüse OrElse Kultur.IstErdbeere Then
                    VFRFucht = "Gemüse ohne Kohlarten"
                ElseIf Kultur.IstGrünland Then
                    VFRFucht = "Grünland"
                ElseIf Kultur.FruchtGruppe.Contains("getreide") Then
                    VFRFucht = "Getreide"
                ElseIf Kultur.FruchtGruppe.Contains("Körnerleguminosen") Then
                    VFRFucht = "Körnerleguminosen"
                ElseIf Kultur.FruchtGruppe = "Mais" Then
                    If Kultur.Name.Contains("Silo") Then
                        VFRFucht = "Silomais"
                    Else
                        VFRFucht = "Körnermais"
                    End If
                ElseIf Kultur.FruchtGruppe = "Feldfutterbau" Then
                    ' Within Feldfutterbau, the FruchtID "Feldgras020" is checked first and gives
                    ' "Klee". Otherwise a name containing klee or luzerne, in any case, gives
                    ' "Kleegras".
                    If Kultur.FruchtID = "Feldgras020" Then
                        VFRFucht = "Klee"
                    ElseIf Kultur.Name.ToLower.Contains("klee") OrElse Kultur.Name.ToLower.Contains("luzerne") Then
                        VFRFucht = "Kleegras"
                    Else
                        VFRFucht = "Feldgras"
                    End If
                ElseIf Kultur.FruchtGruppe = "ÖL-/ Faserpflanzen" Then

                    ' Oil and fibre crops get "Raps" only when the name contains raps; others keep
                    ' the default text.
                    If Kultur.Name.ToLower.Contains("raps") Then VFRFucht = "Raps"
                End If


            End If
            Return VFRFucht
        End Function


        ''' <summary>
        ''' Builds the previous-crop entry placed before a strawberry crop. The previous culture
        ''' comes from the preceding use or from the field's Vorkultur; AltId 399 falls back to
        ''' table entry 93 and unknown cultures fall back to entry 1. A base use without a preceding
        ''' use gets no entry. The earliest booking year and the Kulturgruppe checks below can then
        ''' replace the culture with fixed entries 290 or 362. The entry advances the shared LfdNr
        ''' field.
        ''' </summary>
        Private Function VorFruchtBeiErdbeeren(Schlag As Schlaege.Schlag) As EnniDBE2023.anbau
            Dim Anbau As New EnniDBE2023.anbau
            Anbau.bezugszeitraum = DModell.AktuellesJahr
            Dim VKult As KulturNDS
            Dim VSchlag = Schlag.Vorschlag
            If VSchlag IsNot Nothing Then
                If VSchlag.Hauptkultur.AltId = 399 Then
                    VKult = VKGemüseKulturen(VSchlag)
                    If VKult Is Nothing Then VKult = KulturListe(93)
                ElseIf KulturListe.ContainsKey(VSchlag.Hauptkultur.AltId) Then
                    VKult = KulturListe(VSchlag.Hauptkultur.AltId)
                Else
                    If Not UnbekannteKulturen.Contains(VSchlag.Hauptkultur) Then UnbekannteKulturen.Add(VSchlag.Hauptkultur)
                    VKult = KulturListe(1)
                End If
            Else
                If Schlag.NutzNummer = 0 Then Return Nothing
                If Schlag.Vorkultur.AltId = 399 Then
                    VKult = KulturListe(93)
                ElseIf KulturListe.ContainsKey(Schlag.Vorkultur.AltId) Then
                    VKult = KulturListe(Schlag.Vorkultur.AltId)
                Else
                    If Not UnbekannteKulturen.Contains(Schlag.Vorkultur) Then UnbekannteKulturen.Add(Schlag.Vorkultur)
                    VKult = KulturListe(1)
                End If


            End If
            If VKult IsNot Nothing Then
                ' A "Nebenfrucht", or a vegetable from a current-year preceding use, gives the
                ' horticulture class. "Hauptfrucht" gives the arable class, and anything else the
                ' grassland class.
                If VKult.FruchtKlasse = "Nebenfrucht" OrElse (VKult.IstGemüse AndAlso VSchlag IsNot Nothing AndAlso VSchlag.Erntejahr = DModell.AktuellesJahr) Then
                    Anbau.fruchtklasse = EnniDBE2023.fruchtklasse.GARTENBAUVORFRUCHTGARTENBAU
                ElseIf (VKult.IstGemüse AndAlso VSchlag IsNot Nothing AndAlso VSchlag.Erntejahr = DModell.AktuellesJahr) Then
                    Anbau.fruchtklasse = EnniDBE2023.fruchtklasse.GARTENBAUVORFRUCHTGARTENBAU
                ElseIf VKult.FruchtKlasse = "Hauptfrucht" Then
                    Anbau.fruchtklasse = EnniDBE2023.fruchtklasse.GARTENBAUVORFRUCHTACKERBAU
                Else
                    Anbau.fruchtklasse = EnniDBE2023.fruchtklasse.GARTENBAUVORFRUCHTGRUENLAND

                End If


            End If
            Dim Datum As Integer? = Nothing

            Dim Buch = Schlag.BuchungsZuordnungen.Values.Where(Function(B) B.Sammelbuchung.Bereich = BuchungsBereich.Mechanisch AndAlso B.Anzeigen AndAlso B.Sammelbuchung.Anzeigen)

            For Each B In Buch
                For Each D In B.Sammelbuchung.Details
                    Dim DZW = TryCast(D, BeDetail)
                    If DZW IsNot Nothing Then
                        If Not DZW.IstZwischenfrucht Then
                            ' Keeps the smallest booking year among the mechanical non-catch-crop
                            ' details of displayed bookings. Datum stays Nothing if there are
                            ' none.
                            If Datum Is Nothing OrElse Datum > DZW.Sammelbuchung.FirstDate.Year Then
                                Datum = DZW.Sammelbuchung.FirstDate.Year
                            End If
                        End If

                    End If

                Next

            Next

            ' A booking year before the harvest year replaces the culture with table entry 290 and
            ' sets the yield to 0. Otherwise, if the preceding use, or else the field's Vorkultur,
            ' has a Kulturgruppe id equal to the UUID built for value 67, entry 362 is used with
            ' yield 0. In every other case the Vorkultur's yield is used.
            If Datum IsNot Nothing AndAlso Datum < Schlag.Erntejahr Then

                VKult = KulturListe(290)
                Anbau.fruchtklasse = EnniDBE2023.fruchtklasse.GARTENBAUVORFRUCHTGARTENBAU
                Anbau.ertrag = 0.0
            Else
                If Schlag.Vorschlag IsNot Nothing AndAlso
                    VSchlag.Hauptkultur.Kulturgruppe.Id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kulturgruppe, 67, Nothing) Then

                    VKult = KulturListe(362)
                    Anbau.fruchtklasse = EnniDBE2023.fruchtklasse.GARTENBAUVORFRUCHTGARTENBAU
                    Anbau.ertrag = 0.0

                Else
                    If Schlag.Vorkultur.Kulturgruppe.Id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kulturgruppe, 67, Nothing) Then

                        VKult = KulturListe(362)
                        Anbau.fruchtklasse = EnniDBE2023.fruchtklasse.GARTENBAUVORFRUCHTGARTENBAU
                        Anbau.ertrag = 0.0
                    Else
                        Anbau.ertrag = Schlag.Vorkultur.Ertrag
                    End If
                End If
            End If


            ' The shared LfdNr field is advanced here, so callers take their own number only after
            ' this call.
            LfdNr += 1
            Anbau.lfdnr = LfdNr
            Anbau.ernterueckstandSpecified = True
            Anbau.fruchtklasseSpecified = True
            Anbau.fruchtart = VKult.FruchtID
            Anbau.fruchtartbezeichnung = VKult.Name
            Anbau.ertragSpecified = True
            Anbau.kulturfolge = 1
            Anbau.kulturfolgeSpecified = True

            ' The field's harvest year is the bezugszeitraum written for this entry.
            Anbau.bezugszeitraum = Schlag.Erntejahr

            Return Anbau
        End Function

        ''' <summary>
        ''' Builds the catch-crop entry, dated to the year before Jahr, or returns Nothing when no
        ''' catch crop is grown. The residue class follows the incorporation kind: spring
        ''' incorporation, autumn incorporation, or removal with use, and winter-killed for every
        ''' other kind. The yield is the fixed value 150.
        ''' </summary>
        Private Function ZwischenfruchtErmitteln(Schlag As Schlaege.Schlag, Jahr As Integer) As EnniDBE2023.anbau
            Dim Anbau As EnniDBE2023.anbau = Nothing
            Dim ZFA = Schlag.ZwischenfruchtAnbau()
            If ZFA <> ZwischenfruchtAnbau.keine Then
                Anbau = New EnniDBE2023.anbau
                Anbau.fruchtklasse = EnniDBE2023.fruchtklasse.HERBSTANSAAT
                Anbau.fruchtklasseSpecified = True
                Anbau.bezugszeitraum = Jahr - 1
                Select Case ZFA
                    Case ZwischenfruchtAnbau.Leguminose_eingearbeitet_Frühjahr, ZwischenfruchtAnbau.NichtLegu_eingearbeitet_Frühjahr
                        Anbau.ernterueckstand = EnniDBE2023.ernterueckstand.NICHT_ABGEFROREN_EINARBEITUNG_FRUEHJAHR
                    Case ZwischenfruchtAnbau.Legumionse_eingearbeitet_Herbst, ZwischenfruchtAnbau.NichtLegu_eingearbeitet_Herbst
                        Anbau.ernterueckstand = EnniDBE2023.ernterueckstand.NICHT_ABGEFROREN_EINARBEITUNG_HERBST
                    Case ZwischenfruchtAnbau.Leguminose_mit_Nutzung, ZwischenfruchtAnbau.NichtLegu_mit_Nutzung
                        Anbau.ernterueckstand = EnniDBE2023.ernterueckstand.ABGEFAHREN
                    Case Else
                        Anbau.ernterueckstand = EnniDBE2023.ernterueckstand.ABGEFROREN
                End Select

                Anbau.ernterueckstandSpecified = True

                Anbau.ertrag = 150
                Anbau.ertragSpecified = True
                Dim Buch = Schlag.BuchungsZuordnungen.Values.Where(
                               Function(BE)
                                   Return BE.Anzeigen = True AndAlso BE.Sammelbuchung.Bereich = BuchungsBereich.Mechanisch
                               End Function)

                ' The name, id and sowing window come from catch-crop details of displayed
                ' mechanical bookings. With several, the last one iterated wins; without any, the
                ' entry has no fruchtart.
                For Each BZ In Buch
                    For Each D In BZ.Sammelbuchung.Details
                        Dim S = TryCast(D, BeDetail)
                        If S Is Nothing Then Continue For
                        If Not S.IstZwischenfrucht Then Continue For


                        Dim ZF = TryCast(D.Mittel, Datenmodel.Betriebsmittel.Zwischenfrucht)
                        If ZF Is Nothing Then Continue For

                        Dim X = GetZF(ZF)

                        Anbau.fruchtartbezeichnung = X.Name
                        Anbau.fruchtart = X.FruchtID

                        Anbau.aussaattermin = GetAussaatterminZwischenfrucht(BZ)
                        Anbau.aussaatterminSpecified = True
                    Next
                Next
            End If
            Return Anbau
        End Function

        ''' <summary>
        ''' Example: Nothing or 0 gives without legumes, 30.5 gives up to 30 %, 75 gives 31-75 %,
        ''' 75.5 gives above 75 %.
        ''' </summary>
        Public Function GetZF(ZF As Datenmodel.Betriebsmittel.Zwischenfrucht) As ZfNDS
            ' Each band maps to a fixed name and FruchtID, which ZwischenfruchtErmitteln copies
            ' into the catch-crop entry.
            Dim ZfDaten As New ZfNDS
            If ZF.Leguminosenanteil Is Nothing OrElse ZF.Leguminosenanteil = 0 Then
                ZfDaten.Name = "ZF Gründüngung ohne Leguminosen"
                ZfDaten.FruchtID = "ZFrucht028"
            ElseIf ZF.Leguminosenanteil < 31 Then
                ZfDaten.Name = "ZF Gründüngung bis 30% Leguminosen"
                ZfDaten.FruchtID = "ZFrucht032"
            ElseIf ZF.Leguminosenanteil <= 75 Then
                ZfDaten.Name = "ZF Gründüngung 31-75%"
                ZfDaten.FruchtID = "ZFrucht033"
            Else
                ZfDaten.Name = "ZF Gründüngung >75% Leguminosen"
                ZfDaten.FruchtID = "ZFrucht034"
            End If
            Return ZfDaten
        End Function

        ''' <summary>
        ''' Name and FruchtID pair returned by GetZF.
        ''' </summary>
        Public Class ZfNDS
            Public Property Name As String
            Public Property FruchtID As String
        End Class

        ''' <summary>
        ''' One row of the crop table from ListenLesen. The same instance is stored under every
        ''' AltId listed on its row, so a change to it shows under all of those keys. The flags come
        ''' from fixed texts in the row, and IstErdbeere always comes with IstGemüse.
        ''' </summary>
        Public Class KulturNDS
            Property Name As String
            Property FruchtGruppe As String
            Property FruchtKlasse As String
            Property ErnteRest As String
            Property FruchtID As String
            Property IstGemüse As Boolean
            Property IstKohl As Boolean
            Property IstErdbeere As Boolean
            Property IstGrünland As Boolean
            Property RPnormal As Double
            Property HerbstBedarf As Boolean
            Property IstBrache As Boolean
        End Class


        ''' <summary>
        ''' Turns the fertilisers gathered by GetDüngung into the document's duenger catalogue,
        ''' manures first. If any manure lacks a reference type, the user is asked whether to edit
        ''' them. In that case mineral fertilisers are skipped, no catalogue is attached, and
        ''' ModellErstellen does not save.
        ''' </summary>
        Private Sub DüngerlistenEintragen()
            Dim XDuenger As New List(Of EnniDBE2023.duenger)
            Dim KompostPflicht As New List(Of Datenmodel.Betriebsmittel.WirtschaftsDuenger)
            ' Reset before the check, so a block from an earlier run does not carry over into this
            ' one.
            AbbruchKriteriumGefunden = False

            For Each WD In WDungliste

                If WD.ReferenzTyp Is Nothing Then
                    ' One manure without a reference type blocks the whole file.
                    AbbruchKriteriumGefunden = True

                    KompostPflicht.Add(WD)
                    Continue For
                End If
                Dim xDüngemittel As New EnniDBE2023.duenger
                xDüngemittel.artderwerte = EnniDBE2023.artderwerte.ANALYSE
                xDüngemittel.duengerbezeichnungbetrieb = WD.Name

                ' Digestates get one of two fixed names depending on whether their reference Id is
                ' "gäfl". Other manures are named by their category text.
                If WD.ReferenzTyp.KategorieNDS = "Gärrest" Then
                    If DirectCast(WD.ReferenzTyp, StammdatenMasterString.StammdatenElementString).Id = "gäfl" Then
                        xDüngemittel.duengerbezeichnung = "Gärrest flüssig <15%TS"
                    Else
                        xDüngemittel.duengerbezeichnung = "Gärrest fest ≥15% TS"
                    End If
                Else
                    xDüngemittel.duengerbezeichnung = WD.ReferenzTyp.KategorieNDS
                End If

                ' The category text must equal a dunggruppe member name, or Enum.Parse throws
                ' ArgumentException. Parse is the shared Enum method, reached here through the
                ' field.
                xDüngemittel.dunggruppe = xDüngemittel.dunggruppe.Parse(GetType(EnniDBE2023.dunggruppe), WD.ReferenzTyp.KategorieNDS)
                xDüngemittel.dunggruppeSpecified = True
                xDüngemittel.naehrstofftraegerart = EnniDBE2023.naehrstofftraegerart.WIRTSCHAFTSDUENGER
                ' Liquid manures are given per cubic metre and solid ones per tonne.
                If WD.DosierEH.istFluessig Then
                    xDüngemittel.einheit = EnniDBE2023.einheitnaehrstofftraeger.kgcbm
                Else
                    xDüngemittel.einheit = EnniDBE2023.einheitnaehrstofftraeger.kgt
                End If

                xDüngemittel.gehaltNgesamt = WD.NGehalt
                xDüngemittel.gehaltP2O5 = WD.PGehalt

                ' A positive NH4 content is used as it is; otherwise the value from Nwirksam with
                ' "A" and 0 is used.
                If WD.NH4Gehalt > 0 Then
                    xDüngemittel.gehaltNH4 = WD.NH4Gehalt
                Else
                    xDüngemittel.gehaltNH4 = WD.Nwirksam("A", 0)
                End If

                xDüngemittel.gehaltNH4Specified = True
                xDüngemittel.anteiltrockensubstanz = WD.TS

                XDuenger.Add(xDüngemittel)
            Next
            ' Only a Yes from the user raises OnDuengerunvoll with the manures that lack a
            ' category. The export file is not written in either case.
            If AbbruchKriteriumGefunden Then
                If MsgBox(
                    "Es wurden Wirtschaftsdünger ohne Kategorie gefunden. Es kann deshalb keine ENNI-Exportdatei erstellt werden." & vbNewLine & vbNewLine & "Sollen die Werte jetzt nach bearbeitet werden?",
                    vbCritical + vbYesNo, "ProFlura") = vbYes Then
                    OnDuengerunvoll(KompostPflicht)
                End If

            Else

                For Each MD In MDungliste
                    Dim xDüngemittel As New EnniDBE2023.duenger
                    xDüngemittel.artderwerte = EnniDBE2023.artderwerte.ANALYSE
                    xDüngemittel.duengerbezeichnung = MD.Name
                    xDüngemittel.duengerbezeichnungbetrieb = MD.Name
                    xDüngemittel.naehrstofftraegerart = EnniDBE2023.naehrstofftraegerart.MINERALDUENGER
                    If MD.Fluessig Then
                        xDüngemittel.einheit = EnniDBE2023.einheitnaehrstofftraeger.kghl
                    Else
                        xDüngemittel.einheit = EnniDBE2023.einheitnaehrstofftraeger.kgdt

                    End If
                    ' Contents are multiplied by Dichte; for example, N 28 at Dichte 1.3 gives
                    ' 36.4.
                    xDüngemittel.gehaltNgesamt = MD.NGehalt * MD.Dichte
                    xDüngemittel.gehaltP2O5 = MD.PGehalt * MD.Dichte

                    ' Groups the fertiliser by which of N, P and K reach 1, checked in order.
                    ' Example: N 27, P 0, K 0 with Mg 4 gives NMGDünger. When N, P and K are all
                    ' below 1, MgDünger needs Mg above 1, so Mg exactly 1 ends in Kalkdünger, as
                    ' does any product below 1 in all four.
                    If MD.NGehalt >= 1 AndAlso MD.PGehalt >= 1 AndAlso MD.KGehalt >= 1 Then
                        xDüngemittel.mineralduengergruppe = EnniDBE2023.mineralduengergruppe.NPKDünger
                    ElseIf MD.NGehalt >= 1 AndAlso MD.PGehalt >= 1 AndAlso MD.KGehalt < 1 Then
                        xDüngemittel.mineralduengergruppe = EnniDBE2023.mineralduengergruppe.NPDünger
                    ElseIf MD.NGehalt >= 1 AndAlso MD.PGehalt < 1 AndAlso MD.KGehalt >= 1 Then
                        xDüngemittel.mineralduengergruppe = EnniDBE2023.mineralduengergruppe.NKDünger
                    ElseIf MD.NGehalt >= 1 AndAlso MD.PGehalt < 1 AndAlso MD.KGehalt < 1 AndAlso MD.MgGehalt >= 1 Then
                        xDüngemittel.mineralduengergruppe = EnniDBE2023.mineralduengergruppe.NMGDünger
                    ElseIf MD.NGehalt >= 1 AndAlso MD.PGehalt < 1 AndAlso MD.KGehalt < 1 AndAlso MD.MgGehalt < 1 Then
                        xDüngemittel.mineralduengergruppe = EnniDBE2023.mineralduengergruppe.Stickstoffdünger
                    ElseIf MD.NGehalt < 1 AndAlso MD.PGehalt >= 1 AndAlso MD.KGehalt >= 1 Then
                        xDüngemittel.mineralduengergruppe = EnniDBE2023.mineralduengergruppe.PKDünger
                    ElseIf MD.NGehalt < 1 AndAlso MD.PGehalt < 1 AndAlso MD.KGehalt >= 1 Then
                        xDüngemittel.mineralduengergruppe = EnniDBE2023.mineralduengergruppe.Kalidünger
                    ElseIf MD.NGehalt < 1 AndAlso MD.PGehalt >= 1 AndAlso MD.KGehalt < 1 Then
                        xDüngemittel.mineralduengergruppe = EnniDBE2023.mineralduengergruppe.Phosphatdünger
                    ElseIf MD.NGehalt < 1 AndAlso MD.PGehalt < 1 AndAlso MD.KGehalt < 1 AndAlso MD.MgGehalt > 1 Then
                        xDüngemittel.mineralduengergruppe = EnniDBE2023.mineralduengergruppe.MgDünger
                    Else
                        xDüngemittel.mineralduengergruppe = EnniDBE2023.mineralduengergruppe.Kalkdünger
                    End If
                    xDüngemittel.mineralduengergruppeSpecified = True
                    XDuenger.Add(xDüngemittel)
                Next

                ' The documentation element is created only when at least one fertiliser was
                ' listed.
                If XDuenger.Count > 0 Then
                    xEnni.dokumentationderduengung = New EnniDBE2023.dokumentationderduengung
                    xEnni.dokumentationderduengung.duengemittel = XDuenger.ToArray

                End If
            End If

        End Sub
        ''' <summary>
        ''' Crop table keyed by AltId, filled by ListenLesen and read by every builder method.
        ''' </summary>
        Private KulturListe As New Generic.Dictionary(Of Integer, KulturNDS)
        ''' <summary>
        ''' Reads the semicolon-separated crop table. The first row is a header and is skipped, as
        ''' are rows whose column 43 is not numeric. Column 43, and any numeric value in columns 44
        ''' to 48, become keys for the same KulturNDS. A key repeated across rows makes
        ''' Dictionary.Add throw ArgumentException and aborts the read, and a row with fewer than 49
        ''' fields throws IndexOutOfRangeException.
        ''' </summary>
        Private Sub ListenLesen()
            Dim z = 0

            ' The path is relative to the current working directory, not to the folder of the
            ' executable.
            Dim x = System.IO.Path.Combine(Environment.CurrentDirectory, "Duengebedarf", DateiPfad)

            Using Parser As New FileIO.TextFieldParser(x, System.Text.Encoding.UTF7)
                With Parser
                    .SetDelimiters(";")
                    .HasFieldsEnclosedInQuotes = False

                    Dim SBackhead = .ReadFields
                    z += 1

                    While Not .EndOfData
                        Dim ST = .ReadFields
                        ' Column strings are converted to Integer keys implicitly when they are
                        ' passed to Add.
                        If Not IsNumeric(ST(43)) Then Continue While
                        Dim k As New KulturNDS
                        k.Name = ST(4)
                        k.FruchtGruppe = ST(5)
                        k.FruchtKlasse = ST(6)
                        If Not String.IsNullOrWhiteSpace(ST(7)) Then
                            k.ErnteRest = ST(7)
                        End If
                        k.FruchtID = ST(11)

                        ' Column 12 "Gemüseanbau" marks vegetables. Column 26 picks at most one of
                        ' cabbage, grassland, strawberry or fallow, and strawberry also sets the
                        ' vegetable flag.
                        If ST(12) = "Gemüseanbau" Then
                            k.IstGemüse = True
                        End If


                        If ST(26) = "Kohlarten" Then
                            k.IstKohl = True
                        ElseIf ST(26) = "Grünland" Then
                            k.IstGrünland = True
                        ElseIf ST(26) = "Erdbeeren" Then
                            k.IstErdbeere = True
                            k.IstGemüse = True
                        ElseIf ST(26) = "Brache" Then
                            k.IstBrache = True
                        End If
                        KulturListe.Add(ST(43), k)


                        ' Crude protein comes from column 36 when it is numeric. Any numeric value
                        ' in column 39, whatever the number, marks an autumn requirement.
                        If IsNumeric(ST(36)) Then
                            k.RPnormal = ST(36)
                        End If
                        If IsNumeric(ST(39)) Then
                            k.HerbstBedarf = True
                        End If
                        If IsNumeric(ST(44)) Then
                            KulturListe.Add(ST(44), k)
                        End If
                        If IsNumeric(ST(45)) Then
                            KulturListe.Add(ST(45), k)
                        End If
                        If IsNumeric(ST(46)) Then
                            KulturListe.Add(ST(46), k)
                        End If
                        If IsNumeric(ST(47)) Then
                            KulturListe.Add(ST(47), k)
                        End If

                        If IsNumeric(ST(48)) Then
                            KulturListe.Add(ST(48), k)
                        End If

                    End While

                End With
            End Using

        End Sub




        ''' <summary>
        ''' Result of AnbauErstellen: the entries in file order, the last number used, the matched
        ''' crop and the fertiliser data. A parked use returns AnbauTyp KulturbereichWechselZweite.
        ''' The constructor creates AnbauListe empty, so callers can read Count without a null
        ''' check.
        ''' </summary>
        Public Class AnbauRückgabe
            Public AnbauListe As List(Of EnniDBE2023.anbau)
            Public WgGefunden As Boolean
            Public AnbauTyp As AnbauTypen
            Public LfdNr As Integer

            Public HKultur As KulturNDS
            Public Dung As DungModell

            Public Sub New()
                Me.AnbauListe = New List(Of EnniDBE2023.anbau)

            End Sub
        End Class


        ''' <summary>
        ''' AnbauErstellen passes Hauptfrucht for the base use and WeiterErmitteln for follow-ups,
        ''' and returns KulturbereichWechselZweite for a parked use. ZweiteFrucht is tested in its
        ''' Nmin check.
        ''' </summary>
        Public Enum AnbauTypen
            Herbstansaat
            Hauptfrucht
            ZweiteFrucht
            ZwischenFrucht
            WeiterErmitteln
            KulturbereichWechselZweite
        End Enum

        ''' <summary>
        ''' Derives the sowing window from the booking date. For the PSCode BRSNW group, day 14 of
        ''' month 9 is still bis1509 and day 15 is nach1509. For other crops, day 1 of month 10 is
        ''' still bis0110 and day 2 is nach0110.
        ''' </summary>
        Private Function GetAussaattermin(Buchung As BuchungsZuordnung) As EnniDBE2023.aussaattermin
            Dim Datum = Buchung.Datum
            If Buchung.Schlag.Hauptkultur.Kulturgruppe.PSCode = "BRSNW" Then
                If Datum.Month < 9 Then
                    Return EnniDBE2023.aussaattermin.bis1509

                ElseIf Datum.Month = 9 AndAlso Datum.Day < 15 Then
                    Return EnniDBE2023.aussaattermin.bis1509
                Else
                    Return EnniDBE2023.aussaattermin.nach1509
                End If


            Else
                If Datum.Month < 10 Then
                    Return EnniDBE2023.aussaattermin.bis0110
                ElseIf Datum.Month = 10 And Datum.Day = 1 Then
                    Return EnniDBE2023.aussaattermin.bis0110
                Else
                    Return EnniDBE2023.aussaattermin.nach0110


                End If

            End If

        End Function
        ''' <summary>
        ''' Result of one GetDüngung call. Herbst sums autumn-effective N from last year's manure
        ''' for crops with an autumn requirement. DungMAP holds the duengung list of each use in the
        ''' chain and, if one is given, of the Satz.
        ''' </summary>
        Public Class DungModell
            Public Herbst As Double
            Public Organisch As Double
            Public Kompost1 As Double
            Public Kompost2 As Double
            Public Kompost3 As Double
            Public DungMAP As New Dictionary(Of SchlagSatzMaster, List(Of EnniDBE2023.duengung))

        End Class
        ''' <summary>
        ''' Gathers fertiliser applications around a use. The chain covers up to five preceding uses
        ''' whose harvest year is not before last year, the use itself, and up to five following
        ''' uses, ending after the first one of next year. Bookings dated inside the fertiliser-year
        ''' window go into DungMAP per use; last-year manure outside the window feeds Herbst or
        ''' Organisch instead.
        ''' </summary>
        Private Function GetDüngung(PSchlag As Schlaege.Schlag, Satz As Saetze.Satz, HKult As KulturNDS, AnbauTyp As AnbauTypen) As DungModell
            Dim DungModell = New DungModell
            Dim Schlaege As New List(Of Schlaege.Schlag) From {PSchlag}

            Dim Prev = PSchlag.Vorschlag
            For i = 0 To 4
                If Prev Is Nothing Then Exit For
                If Prev.Erntejahr < DModell.AktuellesJahr - 1 Then Exit For
                Schlaege.Insert(0, Prev)
                Prev = Prev.Vorschlag
            Next


            Dim Follow = PSchlag.FolgeSchlag

            For i = 0 To 4
                If Follow Is Nothing Then Exit For
                Schlaege.Add(Follow)
                If Follow.Erntejahr = DModell.AktuellesJahr + 1 Then Exit For
                Follow = Follow.FolgeSchlag
            Next

            ' The window starts on the first of the start month, in the current year for a January
            ' start and otherwise in the year before, and lasts one year. The enum value plus one
            ' is used as the month number. Example: for a non-January start in year Y, the window
            ' runs from that day in Y-1 up to, but not including, the same day in Y.
            Dim offset As Integer = If(DuengeJahrStart = StartMonatDuengeJahr.JANUAR, 0, 1)
            Dim AktJahr = DModell.AktuellesJahr - offset
            Dim StartDuengeJahr As Date = "1." & (DuengeJahrStart + 1) & "." & AktJahr
            Dim EndeDuengeJahr As Date = $"1.{DuengeJahrStart + 1}.{AktJahr + 1}"



            For Each RS In Schlaege
                ' Each use in the chain gets a fresh list. The Satz list is created once and
                ' collects entries across the whole chain.
                DungModell.DungMAP(RS) = New List(Of EnniDBE2023.duengung)
                If Satz IsNot Nothing AndAlso Not DungModell.DungMAP.ContainsKey(Satz) Then DungModell.DungMAP(Satz) = New List(Of EnniDBE2023.duengung)
                For Each B In RS.BuchungsZuordnungen.Values

                    ' When a Satz is given, bookings for another Satz are skipped, but bookings
                    ' without a Satz still count.
                    If Satz IsNot Nothing AndAlso B.Satz IsNot Nothing AndAlso
                        Not Satz Is B.Satz Then Continue For
                    If B.Geloescht OrElse B.Sammelbuchung.Geloescht Then Continue For
                    ' Only details that are not deleted and whose means is a mineral fertiliser or
                    ' a manure are considered.
                    Dim Duengungen = B.Sammelbuchung.Details.Where(Function(D) Not D.Geloescht AndAlso
                                                             (TypeOf (D.Mittel) Is MineralDuenger Or TypeOf (D.Mittel) Is WirtschaftsDuenger))

                    For Each Detail In Duengungen
                        If B.Datum >= StartDuengeJahr AndAlso
                           B.Datum < EndeDuengeJahr Then
                            If TypeOf (Detail.Mittel) Is WirtschaftsDuenger Then
                                Dim AntDuenger As New EnniDBE2023.duengung
                                ' Each manure met inside the window is registered once for the
                                ' catalogue that DüngerlistenEintragen builds.
                                If Not WDungliste.Contains(DirectCast(Detail.Mittel, WirtschaftsDuenger)) _
                                    Then WDungliste.Add(DirectCast(Detail.Mittel, WirtschaftsDuenger))

                                ' B.Datum.Date drops the time of day, so merging by date compares
                                ' whole days.
                                AntDuenger.aufbringdatum = B.Datum.Date

                                AntDuenger.duengerbezeichnung = Detail.Mittel.Name
                                AntDuenger.duengerbezeichnungbetrieb = Detail.Mittel.Name
                                AntDuenger.naehrstofftraegerart = EnniDBE2023.naehrstofftraegerart.WIRTSCHAFTSDUENGER
                                ' The manure amount per hectare is GrundMenge / 1000 times the
                                ' booked area, divided by the Satz or field area and rounded to 3
                                ' decimals. Example: 20000 spread on 2 of a field of area 4 gives
                                ' 20 * 2 / 4 = 10.
                                If B.Satz IsNot Nothing Then
                                    AntDuenger.mengeineinheitnaehrstofftraegerproha =
                                   Math.Round(((((Detail.GrundMenge / 1000) * B.Einsatzflaeche) / B.Satz.Flaeche)), 3)
                                Else
                                    AntDuenger.mengeineinheitnaehrstofftraegerproha =
                                      Math.Round(((((Detail.GrundMenge / 1000) * B.Einsatzflaeche) / B.Schlag.Flaeche)), 3)
                                End If

                                ' mistduengung is always written: True for dung-type manure and
                                ' False otherwise.
                                If DirectCast(Detail.Mittel, WirtschaftsDuenger).IstMist Then
                                    AntDuenger.mistduengung = True
                                Else
                                    AntDuenger.mistduengung = False
                                End If

                                AntDuenger.mistduengungSpecified = True


                                ' Applications of the same manure on the same day are merged by
                                ' summing their amounts, so each date and name appears once per
                                ' list. Manures are matched on the farm name, mineral fertilisers
                                ' on duengerbezeichnung.
                                Dim entsprechendeDüngung = DungModell.DungMAP(RS).FirstOrDefault(Function(w) w.aufbringdatum = AntDuenger.aufbringdatum AndAlso w.duengerbezeichnungbetrieb = AntDuenger.duengerbezeichnungbetrieb)
                                If entsprechendeDüngung Is Nothing Then
                                    DungModell.DungMAP(RS).Add(AntDuenger)
                                Else
                                    entsprechendeDüngung.mengeineinheitnaehrstofftraegerproha += AntDuenger.mengeineinheitnaehrstofftraegerproha
                                End If
                                If Satz IsNot Nothing Then
                                    Dim entsprechendeDüngungS = DungModell.DungMAP(Satz).FirstOrDefault(Function(w) w.aufbringdatum = AntDuenger.aufbringdatum AndAlso w.duengerbezeichnungbetrieb = AntDuenger.duengerbezeichnungbetrieb)
                                    If entsprechendeDüngungS Is Nothing Then
                                        DungModell.DungMAP(Satz).Add(AntDuenger)
                                    Else
                                        entsprechendeDüngungS.mengeineinheitnaehrstofftraegerproha += AntDuenger.mengeineinheitnaehrstofftraegerproha
                                    End If
                                End If


                            ElseIf TypeOf (Detail.Mittel) Is MineralDuenger Then
                                Dim AntDuenger As New EnniDBE2023.duengung
                                If Not MDungliste.Contains(DirectCast(Detail.Mittel, MineralDuenger)) _
                                    Then MDungliste.Add(DirectCast(Detail.Mittel, MineralDuenger))

                                AntDuenger.aufbringdatum = B.Datum.Date

                                AntDuenger.duengerbezeichnung = Detail.Mittel.Name
                                AntDuenger.duengerbezeichnungbetrieb = Detail.Mittel.Name
                                AntDuenger.naehrstofftraegerart = EnniDBE2023.naehrstofftraegerart.MINERALDUENGER
                                If B.Satz IsNot Nothing Then
                                    ' The mineral amount divides GrundMenge by 100 instead.
                                    ' Example: 300 on 2 of a field of area 4 gives 3 * 2 / 4 =
                                    ' 1.5.
                                    AntDuenger.mengeineinheitnaehrstofftraegerproha =
                                   Math.Round(((((Detail.GrundMenge / 100) * B.Einsatzflaeche) / B.Satz.Flaeche)), 3)
                                Else
                                    AntDuenger.mengeineinheitnaehrstofftraegerproha =
                                      Math.Round(((((Detail.GrundMenge / 100) * B.Einsatzflaeche) / B.Schlag.Flaeche)), 3)
                                End If

                                ' Amounts below 0.01 after rounding are dropped, but the
                                ' fertiliser stays registered in MDungliste.
                                If AntDuenger.mengeineinheitnaehrstofftraegerproha < 0.01 Then Continue For

                                Dim entsprechendeDüngung = DungModell.DungMAP(RS).FirstOrDefault(Function(m) m.aufbringdatum = AntDuenger.aufbringdatum AndAlso m.duengerbezeichnung = AntDuenger.duengerbezeichnung)
                                If entsprechendeDüngung Is Nothing Then
                                    DungModell.DungMAP(RS).Add(AntDuenger)
                                Else
                                    entsprechendeDüngung.mengeineinheitnaehrstofftraegerproha += AntDuenger.mengeineinheitnaehrstofftraegerproha
                                End If

                                If Satz IsNot Nothing Then
                                    Dim entsprechendeDüngungS = DungModell.DungMAP(Satz).FirstOrDefault(Function(m) m.aufbringdatum = AntDuenger.aufbringdatum AndAlso m.duengerbezeichnung = AntDuenger.duengerbezeichnung)
                                    If entsprechendeDüngungS Is Nothing Then
                                        DungModell.DungMAP(Satz).Add(AntDuenger)

                                    Else
                                        entsprechendeDüngungS.mengeineinheitnaehrstofftraegerproha += AntDuenger.mengeineinheitnaehrstofftraegerproha

                                    End If
                                End If

                            End If


                        Else
                            If TypeOf (Detail.Mittel) Is WirtschaftsDuenger Then

                                ' Outside the window, only manure booked in the previous calendar
                                ' year counts. Example: Nwirksam 2 and GrundMenge 20000 on the
                                ' full area add 2 * 20 = 40 to Herbst.
                                If B.Datum.Year = DModell.AktuellesJahr - 1 Then
                                    Dim wd = DirectCast(Detail.Mittel, WirtschaftsDuenger)

                                    ' This split matches AnbauErstellen, which exports Herbst only
                                    ' for a base use whose crop has an autumn requirement.
                                    If AnbauTyp = AnbauTypen.Hauptfrucht AndAlso
                                    HKult IsNot Nothing AndAlso HKult.HerbstBedarf Then

                                        DungModell.Herbst += wd.Nwirksam("A", 0) * Detail.GrundMenge /
                                            1000 *
                                            B.Einsatzflaeche / B.Schlag.Flaeche

                                    Else
                                        DungModell.Organisch += wd.NGehalt * Detail.GrundMenge / 1000 * B.Einsatzflaeche /
                                        B.Schlag.Flaeche
                                    End If

                                End If

                            End If

                        End If
                    Next


                Next
            Next

            Return DungModell
        End Function

        Private Function GetAussaatterminZwischenfrucht(Buchung As BuchungsZuordnung) As EnniDBE2023.aussaattermin
            Dim Datum = Buchung.Datum
            Dim msammelsaat As Boolean
            If msammelsaat Then

                If Datum.Month < 8 Then
                    Return EnniDBE2023.aussaattermin.bis1508ErnteimAnsaatjahr
                ElseIf Datum.Month = 8 Then
                    If Datum.Day < 15 Then
                        Return EnniDBE2023.aussaattermin.bis1509
                    Else

                        Return EnniDBE2023.aussaattermin.Item1508bis1509

                    End If

                ElseIf Datum.Month = 9 AndAlso Datum.Day < 15 Then

                    Return EnniDBE2023.aussaattermin.Item1508bis1509

                Else
                    Return EnniDBE2023.aussaattermin.nach1509

                End If
            Else
                ' Catch-crop sowing before day 15 of month 9 gives bis1509; any later date gives
                ' nach1509.
                If Datum.Month < 9 Then
                    Return EnniDBE2023.aussaattermin.bis1509
                ElseIf Datum.Month = 9 AndAlso Datum.Day < 15 Then
                    Return EnniDBE2023.aussaattermin.bis1509
                Else
                    Return EnniDBE2023.aussaattermin.nach1509
                End If
            End If

        End Function


    End Class

End Namespace
