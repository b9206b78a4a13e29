' Computes the nitrogen (N) and phosphorus/potassium/magnesium (GNS) fertilizer demand of a field
' or of one of its subplots through the online fertilization portal client. For the N calculation,
' NLesen turns field, soil, crop, catch-crop, previous-year organic fertilizer and Nmin data into
' an N request, and PKLesen builds the GNS request from soil-test values. Rechnen runs both
' builders, can show an edit form and then awaits the two portal calls. It writes each returned
' PDF to the farm's folder, gathers portal errors as detail rows, saves the result and adds it to
' the shared result list on the dispatcher thread. Missing inputs get fixed fallback codes plus a
' hint or error row on the same BerechnungErgebnis.
Imports System.Windows.Threading
Imports System.Collections.ObjectModel
Imports DatenVerwaltung.RB.Functions
Imports Datenmodel
Imports Datenmodel.Stuff
Imports Datenmodel.Buchen
Imports Datenmodel.Stammdaten
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.Kulturen
Imports Datenmodel.GrundDaten.Schlaege
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.RB
Imports DatenVerwaltung.Duengebedarf
Imports PortalClient.DüngeportalV3
Imports Datenmodel.Stammdaten.StammdatenMasterString
Imports Datenmodel.GrundDaten.Saetze
Imports Datenmodel.Schlaggruppen

Namespace Duengebedarf
    Public Class BedarfBW
        Inherits DuengebedarfMaster

        ''' <summary>
        ''' Set to True when a portal call fails and the exception text contains "504"; this class
        ''' never sets it back to False.
        ''' </summary>
        Private OnlineTimeOut As Boolean
        ''' <summary>
        ''' When True, Rechnen opens the vmBWEinzelrechnung form before calling the portal, so the
        ''' user can edit or cancel the requests; within this class it is set only by
        ''' _EinzelRechnung.
        ''' </summary>
        Private ZeigeEingabeFormular As Boolean

        ''' <summary>
        ''' Runs this class's calculation first and the base implementation second. Rechnen is an
        ''' Async Sub, so control returns here at its first Await that has not yet completed, and
        ''' MyBase.EinzelRechnung can run before the portal answers arrive.
        ''' </summary>
        Public Overrides Sub EinzelRechnung(value As Datenmodel.GrundDaten.Schlaege.Schlag, Optional Satz As Datenmodel.GrundDaten.Saetze.Satz = Nothing)
            _EinzelRechnung(value, Satz)
            MyBase.EinzelRechnung(value, Satz)

        End Sub
        ''' <summary>
        ''' Always returns Nothing; the result reaches callers only through Ergebnis.Ergebnisse,
        ''' which Rechnen fills.
        ''' </summary>
        Private Function _EinzelRechnung(value As Datenmodel.GrundDaten.Schlaege.Schlag, Optional Satz As Datenmodel.GrundDaten.Saetze.Satz = Nothing)
            ZeigeEingabeFormular = True
            Rechnen(value, Satz)
            Return Nothing
        End Function

        ''' <summary>
        ''' Delegates the whole list to _SammelRechnung; ZeigeEingabeFormular is not touched here.
        ''' </summary>
        Public Overrides Sub SammelRechnung(Liste As System.Collections.Generic.List(Of Datenmodel.GrundDaten.Schlaege.Schlag))
            _SammelRechnung(Liste)

        End Sub
        ''' <summary>
        ''' Turns one portal ErrorDetails entry into a system-error detail row, with the message as
        ''' Hinweis and the last segment of the error's Source path as Info.
        ''' </summary>
        Private Sub AddError(E As PortalClient.DüngeportalV3.ErrorDetails, BErg As BerechnungErgebnis)
            Dim Errorteile = ""
            Dim detailwert As BerechnungErgebnis.Detailwert
            ' Example: a Source of "[request].ertrag.wert" loses its brackets, has its dots turned
            ' into spaces ("request ertrag wert") and is split on the spaces; the last part "wert"
            ' becomes "Wert". A Source ending in a dot gives an empty last part, which stays
            ' empty. A blank Source leaves Info empty.
            If Not String.IsNullOrWhiteSpace(e.Source) Then
                Errorteile = e.Source.Replace("[", "")
                Errorteile = Errorteile.Replace("]", "")
                Errorteile = Errorteile.Replace(".", " ")
                Dim split = Errorteile.Split(" ")
                Errorteile = split(split.Length - 1)
                Errorteile = If(Errorteile = "", "", Errorteile.Substring(0, 1).ToUpper + Errorteile.Substring(1))
            End If
            detailwert = New BerechnungErgebnis.Detailwert With {.Kategorie = BerechnungErgebnis.Detailwert.Kategorien.Systemfehler,
                                                                .DetailTyp = BerechnungErgebnis.Detailwert.DetailTypen.SystemFehler,
                                                                .Info = Errorteile, .Hinweis = e.Message}
            BErg.Details.Add(detailwert)
        End Sub
        ''' <summary>
        ''' Expects a two-item list: the BerechnungErgebnis at index 0 and the Detailwert at index
        ''' 1. Any other order or item type makes DirectCast throw. The detail's Parent is set
        ''' before it is added to that result.
        ''' </summary>
        Private Sub AddDetail(V As List(Of Object))
            Dim berg = DirectCast(V(0), BerechnungErgebnis)
            Dim Detailwert = DirectCast(V(1), BerechnungErgebnis.Detailwert)
            Detailwert.Parent = berg
            berg.AddDetail(Detailwert)

        End Sub
        ''' <summary>
        ''' Writes the PDF bytes into the farm's folder, creating the folder first if needed, and
        ''' returns only the file name, not the full path. With the central storage setting on, the
        ''' same bytes are also uploaded under that name.
        ''' </summary>
        Private Function PDFschreiben(Schlag As Schlag, Daten As Byte(), Typ As PDFinhalt) As String
            If Not IO.Directory.Exists(DungePfad(DModell.IstMandantenVersion, DModell.BetriebsId)) Then
                IO.Directory.CreateDirectory(DungePfad(DModell.IstMandantenVersion, DModell.BetriebsId))
            End If
            Dim FileName As String
            Dim TeilString As String
            ' Only PDFinhalt.NBed gets the "NBed" prefix; every other content type is named "GNS".
            If Typ = PDFinhalt.NBed Then
                TeilString = "NBed"
            Else
                TeilString = "GNS"
            End If
            ' Characters that are not allowed in file names act as split points and are replaced
            ' by "_", so a field called "Acker/Nord" becomes "Acker_Nord".
            Dim SchlagName = String.Join("_", CType(Schlag, Datenmodel.GrundDaten.SchlagSatzMaster).Name.Split(System.IO.Path.GetInvalidFileNameChars()))
            ' Day, month and hour are written without padding, while minute and second are padded
            ' to two digits (minute 7 becomes "07"). Two PDFs of the same type for the same field
            ' number and name written within the same second get the same name, and WriteAllBytes
            ' overwrites the earlier one.
            FileName = $"{TeilString}_{Schlag.SchlagNr}_{SchlagName} {Now.Day}.{Now.Month}.{Now.Year}-{Now.Hour}.{Now.Minute:00}.{Now.Second:00}.pdf"

            IO.File.WriteAllBytes(IO.Path.Combine(DungePfad(DModell.IstMandantenVersion, DModell.BetriebsId), FileName), Daten)

            If DModell.ProgrammConfig.ZentraleDatenablage Then
                ImExport.DateienZentralAblage.DateiUpload(DModell.BetriebsId, FileName, Daten)
            End If
            Return FileName
        End Function
        Public Overrides ReadOnly Property DateiPfad As String
            Get
                Return ""
            End Get
        End Property
        ''' <summary>
        ''' Builds the nitrogen request. When Satz is given, crop, previous crop, yield and the
        ''' vegetable flags come from the subplot instead of the field. Returns Nothing only when
        ''' the previous-year organic fertilizer list has incomplete entries, after raising
        ''' OnDuengerunvoll; Rechnen treats that as a cancel. All other gaps get a default code plus
        ''' a detail row on BErg.
        ''' </summary>
        Private Function NLesen(Schlag As Datenmodel.GrundDaten.Schlaege.Schlag, BErg As BerechnungErgebnis, Optional Satz As Datenmodel.GrundDaten.Saetze.Satz = Nothing) As PortalClient.DüngeportalV3.NBerechnungWsRequest
            Dim NRequest As New NBerechnungWsRequest
            'Boden: 
            If Schlag.Bodenwertzahl Is Nothing Then
                ' A missing soil value is sent as the middle bracket, and a hint records that
                ' assumption.
                NRequest.Ackerzahl = "VON_40_BIS_60"
                BErg.Details.Add(New BerechnungErgebnis.Detailwert(BErg) With {.DetailTyp = BerechnungErgebnis.Detailwert.DetailTypen.Hinweis, .Kategorie = BerechnungErgebnis.Detailwert.Kategorien.Bodenzahl, .Info = "Keine Bodenzahl vorhanden, es wurde mit 40-60 gerechnet."})
                'Info: Zahl fehlt, es wurde mit 40-60 gerechnet.
            ElseIf Schlag.Bodenwertzahl >= 0 AndAlso Schlag.Bodenwertzahl <= 40 Then
                ' The bounds overlap, and the first matching branch wins, so 40 is sent as
                ' "BIS_40" and 60 as "VON_40_BIS_60".
                NRequest.Ackerzahl = "BIS_40"
            ElseIf Schlag.Bodenwertzahl >= 40 AndAlso Schlag.Bodenwertzahl <= 60 Then
                NRequest.Ackerzahl = "VON_40_BIS_60"
            ElseIf Schlag.Bodenwertzahl >= 60 AndAlso Schlag.Bodenwertzahl <= 100 Then
                NRequest.Ackerzahl = "UEBER_60"
            End If
            NRequest.Nitratgebiet = Schlag.Nitratgebiet
            If Schlag.Bodenart Is Nothing Then
                NRequest.Bodenschwere = "MITTEL"
                BErg.Details.Add(New BerechnungErgebnis.Detailwert(BErg) With {.DetailTyp = BerechnungErgebnis.Detailwert.DetailTypen.Hinweis, .Kategorie = BerechnungErgebnis.Detailwert.Kategorien.Bodenart, .Info = "Keine Bodenart vorhanden, es wurde ""Mittlerer Boden"" angenommen."})
            Else
                ' Maps the soil-type Id to a soil weight class. "Mo" also overrides the
                ' arable-score bracket set above. The humus check further down can still replace
                ' both values with "ANMOOR".
                Select Case DirectCast(Schlag.Bodenart, StammdatenElementString).Id
                    Case "S", "l`S"
                        NRequest.Bodenschwere = "LEICHT"
                    Case "L", "lS", "sL", "tL", "uL"
                        NRequest.Bodenschwere = "MITTEL"
                    Case "lT", "T"
                        NRequest.Bodenschwere = "SCHWER"
                    Case "Mo"
                        NRequest.Bodenschwere = "MOOR"
                        NRequest.Ackerzahl = "MOOR"
                    ' Unrecognized soil Ids are sent as medium soil and get the same hint as a
                    ' missing soil type.
                    Case Else
                        NRequest.Bodenschwere = "MITTEL"
                        BErg.Details.Add(New BerechnungErgebnis.Detailwert(BErg) With {.DetailTyp = BerechnungErgebnis.Detailwert.DetailTypen.Hinweis, .Kategorie = BerechnungErgebnis.Detailwert.Kategorien.Bodenart, .Info = "Keine Bodenart vorhanden, es wurde ""Mittlerer Boden"" angenommen."})
                End Select
            End If
            'Zwischenfrucht
            Select Case Schlag.ZwischenfruchtAnbau
                ' Each stored catch-crop kind maps to its portal code. Every other value,
                ' including none, becomes "kei", which counts as no catch crop.
                Case ZwischenfruchtAnbau.Leguminose_abgefroren
                    NRequest.ZwischenfruchtCode = "lab"
                Case ZwischenfruchtAnbau.Leguminose_eingearbeitet_Frühjahr
                    NRequest.ZwischenfruchtCode = "lnf"
                Case ZwischenfruchtAnbau.Leguminose_mit_Nutzung
                    NRequest.ZwischenfruchtCode = "lmn"
                Case ZwischenfruchtAnbau.Legumionse_eingearbeitet_Herbst
                    NRequest.ZwischenfruchtCode = "lnh"
                Case ZwischenfruchtAnbau.NichtLegu_abgefroren
                    NRequest.ZwischenfruchtCode = "nab"
                Case ZwischenfruchtAnbau.NichtLegu_eingearbeitet_Frühjahr
                    NRequest.ZwischenfruchtCode = "nnf"
                Case ZwischenfruchtAnbau.NichtLegu_eingearbeitet_Herbst
                    NRequest.ZwischenfruchtCode = "nnh"
                Case ZwischenfruchtAnbau.NichtLegu_mit_Nutzung
                    NRequest.ZwischenfruchtCode = "nmn"
                Case Else
                    NRequest.ZwischenfruchtCode = "kei"
            End Select
            'Vorfrucht
            Dim MitZwischenfrucht As Boolean
            ' The catch-crop flag decides whether Schlag.OrganischeVorjahresduengung counts
            ' organic fertilizer in the catch-crop context. It can still be switched on by the
            ' earlier crop record checked below.
            If NRequest.ZwischenfruchtCode <> "kei" Then MitZwischenfrucht = True

            'Dünger
            NRequest.Duenger = New ObservableCollection(Of DuengerContainer)

            ' For follow-up uses (NutzNummer > 0), walks the Vorschlag chain back to the first
            ' record whose NutzNummer is 0 or less. A catch crop on that record also counts. If
            ' the chain ends before such a record is found, the flag stays as it is.
            If Schlag.NutzNummer > 0 Then
                Dim anfahng As Schlag = Schlag.Vorschlag
                Do Until anfahng Is Nothing
                    If anfahng.NutzNummer > 0 Then
                        anfahng = anfahng.Vorschlag
                    Else
                        Exit Do
                    End If
                Loop
                If anfahng IsNot Nothing Then
                    If anfahng.ZwischenfruchtAnbau <> ZwischenfruchtAnbau.keine Then MitZwischenfrucht = True
                End If
            End If

            Dim WerteListe = Schlag.OrganischeVorjahresduengung(MitZwischenfrucht)

            ' Any incomplete fertilizer entry cancels the whole N request, so no partial
            ' fertilizer list is ever sent.
            If WerteListe.FehlerhafteDuenger.Count > 0 Then
                OnDuengerunvoll(WerteListe.FehlerhafteDuenger)
                Return Nothing
            Else

                For Each detail In WerteListe.DetailListe

                    Dim Duenger As New DuengerContainer
                    ' Scales the booked base amount by 1/1000 and by this entry's share. Example:
                    ' GrundMenge 20000 with Anteil 0.5 gives Menge 10.
                    Duenger.Menge = detail.Detail.GrundMenge / 1000 * detail.Anteil


                    Duenger.NTags = New Collection(Of String)
                    Dim Wirtschatsduenger = TryCast(detail.Detail.Mittel, WirtschaftsDuenger)
                    Select Case detail.Typ
                        Case Schlag.Organische3JahresDuengerWerte.DetailDaten.BMTyp.GülleMist
                            ' Slurry and manure take their portal code from the Id of the
                            ' fertilizer's reference type, and its own N content is sent as the
                            ' analysis value. This also marks that there was fertilizer in the
                            ' previous year.
                            Duenger.Code = DirectCast(DirectCast(detail.Detail.Mittel, Datenmodel.Betriebsmittel.WirtschaftsDuenger).ReferenzTyp, StammdatenElementString).Id
                            Duenger.Eigenanalyse = Wirtschatsduenger.NGehalt
                            NRequest.VorjahrDuengung = True


                        Case Schlag.Organische3JahresDuengerWerte.DetailDaten.BMTyp.Kompost
                            'Kompost
                            NRequest.KompostGeduengt = True
                            Duenger.Code = DirectCast(DirectCast(detail.Detail.Mittel, Datenmodel.Betriebsmittel.WirtschaftsDuenger).ReferenzTyp, StammdatenElementString).Id
                            Duenger.NTags.Add("KOMPOST")
                            ' The year tag counts years from the first date of the compost booking
                            ' to the current year. Example: a booking two years before
                            ' AktuellesJahr gives "JAHR_2".
                            Duenger.NTags.Add("JAHR_" & DModell.AktuellesJahr - detail.Detail.Sammelbuchung.FirstDate.Year)
                            Duenger.Eigenanalyse = Wirtschatsduenger.NGehalt
                        Case Schlag.Organische3JahresDuengerWerte.DetailDaten.BMTyp.OrganischerHD
                            'Bioprogramm
                            NRequest.VorjahrDuengung = True
                            Dim Mineraldünger = TryCast(detail.Detail.Mittel, Datenmodel.Betriebsmittel.MineralDuenger)
                            ' Organic commercial fertilizers without a BW code are sent under the
                            ' generic code "bios", with amount and nutrient units, a minimum
                            ' efficacy of 50 and their own N content. Their amount is multiplied
                            ' by 10 to match the DT_HA unit, so 10 becomes 100. With a BW code,
                            ' only that code is set.
                            If String.IsNullOrWhiteSpace(Mineraldünger.BWCode) Then
                                Duenger.Code = "bios"
                                Duenger.Einheit = "DT_HA"
                                Duenger.NaehrstoffEinheit = "KG_DT"
                                Duenger.Mindestwirksamkeit = 50
                                Duenger.Eigenanalyse = Mineraldünger.NGehalt
                                Duenger.Menge *= 10
                            Else
                                Duenger.Code = Mineraldünger.BWCode
                            End If
                    End Select
                    ' Entries that ended up without a code, including detail types not handled
                    ' above, are left out of the request.
                    If Not String.IsNullOrWhiteSpace(Duenger.Code) Then NRequest.Duenger.Add(Duenger)

                Next
            End If

            NRequest.DuengerMineralischMais = If(0, 0, Nothing)
            NRequest.Durchwurzelungstiefe = Schlag.Durchwurzelungstiefe
            ' A subplot's crop takes precedence over the field's main crop for the yield lookup.
            Dim kultur = If(Satz Is Nothing, Schlag.Hauptkultur, Satz.Kultur)

            ' Yield priority: the yield model's value if above 0, then the subplot's or field's
            ' own yield if above 0, and last the crop's default yield. The chosen value is rounded
            ' to one decimal, so 72.46 is sent as 72.5.
            Dim Ertrag = Me.ErtragsModell.GetKulturErtag(kultur)
            If Ertrag > 0 Then
                NRequest.Ertragsdurchschnitt = Ertrag
            Else
                If Satz IsNot Nothing Then
                    If Satz.Ertrag > 0 Then
                        NRequest.Ertragsdurchschnitt = Satz.Ertrag
                    Else
                        NRequest.Ertragsdurchschnitt = kultur.Ertrag
                    End If
                Else
                    If Schlag.Ertrag > 0D Then
                        NRequest.Ertragsdurchschnitt = Schlag.Ertrag
                    Else
                        NRequest.Ertragsdurchschnitt = kultur.Ertrag
                    End If

                End If
            End If

            NRequest.Ertragsdurchschnitt = Math.Round(NRequest.Ertragsdurchschnitt, 1)

            ' For farms in Baden-Württemberg, the Gemarkung of the first Flurstück assignment is
            ' preferred, then the field's own Gemarkung, and only a number above 0 counts. Farms
            ' in any other state always send 9999, and only Baden-Württemberg farms get the "no
            ' Gemarkung" hint.
            If Schlag.FlurstueckZuordnungen IsNot Nothing AndAlso Schlag.FlurstueckZuordnungen.Count > 0 Then
                If DModell.AktuellerBetrieb.BLand = LaenderEnum.DE_BadenWürttemberg Then
                    'Gemarkung aus dem Flurstück
                    If Schlag.FlurstueckZuordnungen(0).Flurstueck?.Gemarkung IsNot Nothing AndAlso Schlag.FlurstueckZuordnungen(0).Flurstueck.Gemarkung.GemarkungsNr > 0 Then
                        NRequest.Gemarkungsnummer = Schlag.FlurstueckZuordnungen(0).Flurstueck.Gemarkung.GemarkungsNr
                    ElseIf Schlag.Gemarkung IsNot Nothing AndAlso Schlag.Gemarkung.GemarkungsNr > 0 Then
                        'Gemarkung aus dem Schlag
                        NRequest.Gemarkungsnummer = Schlag.Gemarkung.GemarkungsNr
                    Else
                        NRequest.Gemarkungsnummer = 9999
                        BErg.Details.Add(New BerechnungErgebnis.Detailwert(BErg) With {.DetailTyp = BerechnungErgebnis.Detailwert.DetailTypen.Hinweis, .Kategorie = BerechnungErgebnis.Detailwert.Kategorien.Gemarkung, .Info = "Keine Gemarkung vorhanden."})
                    End If
                Else
                    NRequest.Gemarkungsnummer = 9999
                End If
            ElseIf Schlag.Gemarkung Is Nothing Then
                NRequest.Gemarkungsnummer = 9999
                If DModell.AktuellerBetrieb.BLand = LaenderEnum.DE_BadenWürttemberg Then
                    BErg.Details.Add(New BerechnungErgebnis.Detailwert(BErg) With {.DetailTyp = BerechnungErgebnis.Detailwert.DetailTypen.Hinweis, .Kategorie = BerechnungErgebnis.Detailwert.Kategorien.Gemarkung, .Info = "Keine Gemarkung vorhanden."})
                End If
            Else
                If DModell.AktuellerBetrieb.BLand = LaenderEnum.DE_BadenWürttemberg Then
                    If Schlag.Gemarkung.GemarkungsNr > 0 Then
                        NRequest.Gemarkungsnummer = Schlag.Gemarkung.GemarkungsNr
                    Else
                        NRequest.Gemarkungsnummer = 9999
                        BErg.Details.Add(New BerechnungErgebnis.Detailwert(BErg) With {.DetailTyp = BerechnungErgebnis.Detailwert.DetailTypen.Hinweis, .Kategorie = BerechnungErgebnis.Detailwert.Kategorien.Gemarkung, .Info = "Keine Gemarkung vorhanden."})
                    End If
                Else
                    NRequest.Gemarkungsnummer = 9999
                End If
            End If
            'Gemüse: 
            'Duengeverfahren:
            NRequest.GemueseDuengeverfahren = "EINMALDUENGUNG"
            ' Without a subplot, the vegetable flags come from the field; with one, they come from
            ' the subplot. A container main crop in category "G" whose subplot's previous crop is
            ' also "G" marks vegetables as already grown this year.
            If Satz Is Nothing Then
                NRequest.GemueseVorfruchtAbgefahren = Schlag.ErnterestVKweg
                NRequest.GemueseVorfruchtEingearbeitet = Schlag.NminSpaet
                NRequest.AbdeckungFolieVlies = Schlag.IstVerfrueht
            Else
                NRequest.GemueseVorfruchtAbgefahren = Satz.ErnteRestVKweg
                NRequest.GemueseVorfruchtEingearbeitet = Satz.NminSpät
                NRequest.AbdeckungFolieVlies = Satz.IstVerfrueht
                If Schlag.Hauptkultur.IstContainer AndAlso Schlag.Hauptkultur.Kulturgruppe.KulturKategorie.Key = "G" AndAlso Satz.Vorkultur IsNot Nothing AndAlso Satz.Vorkultur.Kulturgruppe.KulturKategorie.Key = "G" Then
                    NRequest.AnbauGemueseInDiesemJahr = True
                End If
            End If

            ' From the second use onward, a previous record with a vegetable main crop marks
            ' vegetables as grown this year. It also discards all previous-year organic fertilizer
            ' entries and flags collected above, so none of them are sent.
            If Schlag.NutzNummer > 1 AndAlso Schlag.Vorschlag IsNot Nothing AndAlso Schlag.Vorschlag.Hauptkultur.Kulturgruppe.KulturKategorie.Key = "G" Then
                NRequest.AnbauGemueseInDiesemJahr = True
                NRequest.Duenger.Clear()
                NRequest.VorjahrDuengung = False
                NRequest.KompostGeduengt = False
            End If

            'Grünland: Bodenart

            NRequest.GruenlandBodenart = "gruenlandLt8"
            ' Humus brackets: below 8 stays "gruenlandLt8", 8 to 14.99, 15 to 29.99, and 30 to 100
            ' becomes "niedermoor".
            Select Case Schlag.Humusgehalt
                Case 8 To 14.99
                    NRequest.GruenlandBodenart = "gruenland8-14.9"
                Case 15 To 29.99
                    NRequest.GruenlandBodenart = "gruenland15-29.9"
                Case 30 To 100
                    NRequest.GruenlandBodenart = "niedermoor"
            End Select

            NRequest.Humusgehalt = Math.Round(Schlag.Humusgehalt, 1)
            ' The check is strict, so only humus above 15 and below 30 overrides soil and arable
            ' class with "ANMOOR". A humus value of exactly 15 keeps the earlier classes, and this
            ' override also replaces "MOOR" from the soil-type mapping.
            If Schlag.Humusgehalt > 15 AndAlso Schlag.Humusgehalt < 30 Then
                NRequest.Ackerzahl = "ANMOOR"
                NRequest.Bodenschwere = "ANMOOR"
            End If
            'Kulturcode, Vorfrucht: 
            If Satz Is Nothing Then
                NRequest.KulturCode = Schlag.Hauptkultur.BWCode
                ' Previous crop AltId 398 sends the main crop's own code as the previous crop.
                If Schlag.Vorkultur.AltId = 398 Then
                    NRequest.VorfruchtKulturCode = Schlag.Hauptkultur.BWCode
                ElseIf Schlag.Vorkultur.AltId = 399 AndAlso Schlag.NutzNummer > 0 Then
                    If Schlag.Vorschlag IsNot Nothing AndAlso Schlag.Vorschlag.SatzListe IsNot Nothing Then
                        Dim SatzKohl = (From Sa In Schlag.Vorschlag.SatzListe Where Sa.Anzeigen Order By Sa.Flaeche Descending).FirstOrDefault
                        If SatzKohl IsNot Nothing Then
                            NRequest.VorfruchtKulturCode = SatzKohl.Kultur.BWCode

                        End If
                    End If
                    If String.IsNullOrWhiteSpace(NRequest.VorfruchtKulturCode) Then
                        NRequest.VorfruchtKulturCode = "eisa"
                    End If
                ElseIf Schlag.Vorkultur.AltId = 399 Then
                    ' Otherwise, for AltId 399, adds up the subplot areas of the previous record,
                    ' split into cabbage and other vegetables, and keeps the first crop of each
                    ' kind. This happens only when that record's main crop also has AltId 399; in
                    ' every other case both sums stay 0.
                    Dim FlächeKohl As Double
                    Dim FlächeNocht As Double
                    Dim KohlKultur As Datenmodel.GrundDaten.Kulturen.Kultur = Nothing
                    Dim AnderesGemüse As Datenmodel.GrundDaten.Kulturen.Kultur = Nothing
                    If Schlag.Vorschlag IsNot Nothing AndAlso Schlag.Vorschlag.Hauptkultur.AltId = 399 AndAlso Schlag.Vorschlag.SatzListe IsNot Nothing Then
                        For Each SatzKohl In Schlag.Vorschlag.SatzListe
                            If SatzKohl.Kultur.KohlGemuese Then
                                FlächeKohl += SatzKohl.Flaeche
                                If KohlKultur Is Nothing Then
                                    KohlKultur = SatzKohl.Kultur
                                End If
                            Else
                                FlächeNocht += SatzKohl.Flaeche
                                If AnderesGemüse Is Nothing Then
                                    AnderesGemüse = SatzKohl.Kultur
                                End If
                            End If

                        Next
                    End If
                    NRequest.VorfruchtKulturCode = "eisa"
                    ' Example: 0.6 cabbage and 0.4 other area gives "gmük" for a vegetable main
                    ' crop, or the first cabbage crop's code for any other main crop. A tie counts
                    ' as cabbage. With no cabbage subplot, the code falls back to "eisa".
                    If Schlag.Hauptkultur.Kulturgruppe.KulturKategorie.Key = "G" Then
                        If FlächeNocht > FlächeKohl Then
                            NRequest.VorfruchtKulturCode = "gemü"
                        Else
                            NRequest.VorfruchtKulturCode = "gmük"
                        End If
                    Else
                        If FlächeNocht > FlächeKohl Then
                            NRequest.VorfruchtKulturCode = If(AnderesGemüse Is Nothing, "bluk", AnderesGemüse.BWCode)
                        Else
                            NRequest.VorfruchtKulturCode = If(KohlKultur Is Nothing, "eisa", KohlKultur.BWCode)
                        End If
                    End If

                ElseIf Schlag.Vorkultur.Kulturgruppe.KulturKategorie.Key = "G" AndAlso Not Schlag.Vorkultur.Dauerkultur Then
                    If Schlag.Hauptkultur.Kulturgruppe.KulturKategorie.Key = "G" Then

                        ' A non-perennial vegetable before a vegetable main crop is sent as a
                        ' cabbage or non-cabbage vegetable group, depending on whether the
                        ' previous crop is a cabbage vegetable.
                        NRequest.VorfruchtKulturCode = If(Schlag.Vorkultur.KohlGemuese, "gmük", "gemü")
                    Else
                        'Gemüse vor Kartoffeln -> als Vorvorkultur behandeln!
                        NRequest.VorfruchtKulturCode = Schlag.Vorkultur.BWCode
                    End If
                Else
                    NRequest.VorfruchtKulturCode = Schlag.Vorkultur.BWCode
                End If
            Else
                ' For a subplot, its own previous crop wins. Otherwise the field's previous crop
                ' rules apply in short form: AltId 398 uses the subplot's crop, and AltId 399
                ' becomes "gemü".
                NRequest.KulturCode = Satz.Kultur.BWCode
                If Satz.Vorkultur IsNot Nothing Then
                    NRequest.VorfruchtKulturCode = Satz.Vorkultur.BWCode
                Else
                    If Satz.Schlag.Vorkultur.AltId = 398 Then
                        NRequest.VorfruchtKulturCode = Satz.Kultur.BWCode
                    ElseIf Satz.Schlag.Vorkultur.AltId = 399 Then
                        NRequest.VorfruchtKulturCode = "gemü"
                    Else
                        NRequest.VorfruchtKulturCode = Satz.Schlag.Vorkultur.BWCode
                    End If
                End If
            End If

            'Grünland, Hülsenfrüchte, Gründünger: Leguminosenanteil
            NRequest.Leguminosenanteil = "legLt5"

            ' Whole numbers map to legume brackets; 20 matches the "11 To 20" case first, so it is
            ' sent as "leg11-20".
            Select Case Schlag.Leguminosenanteil
                Case 5 To 10
                    NRequest.Leguminosenanteil = "leg5-10"
                Case 11 To 20
                    NRequest.Leguminosenanteil = "leg11-20"
                Case 20 To 100
                    NRequest.Leguminosenanteil = "legGt20"
            End Select
            ' These main-crop AltIds replace the legume bracket computed above with fixed clover
            ' values, whatever share is stored on the field.
            Select Case Schlag.Hauptkultur.AltId
                Case 42, 46, 281, 282
                    NRequest.Leguminosenanteil = "klee21-30"
                Case 43, 47
                    NRequest.Leguminosenanteil = "klee41-50"
                Case 45, 48
                    NRequest.Leguminosenanteil = "klee61-70"
                Case 44
                    NRequest.Leguminosenanteil = "rotklee"
            End Select

            NRequest.MaisDuenger = Nothing
            'Reben akuter N-Mangel (Ja/Nein)
            NRequest.RebenAkuterNMangel = False
            NRequest.Schlaggroesse = Schlag.Flaeche
            NRequest.Schlagname = CType(Schlag, SchlagSatzMaster).Name
            'Schlagnummer:
            NRequest.Schlagnummer = Schlag.SchlagNr
            ' A subplot appends its name to the field name and sends its own area. Rechnen later
            ' overwrites both with the same area and a " - " separated name.
            If Satz IsNot Nothing Then
                NRequest.Schlagname &= " " & CType(Satz, SchlagSatzMaster).Name
                NRequest.Schlaggroesse = Satz.Flaeche
            End If

            NRequest.SpaeterNMin = False
            'Starke Wüchsigkeit bzw. Umbruch (Ja/Nein)
            NRequest.StarkeWuechsigkeitOderUmbruch = False
            NRequest.Strohabfuhr = Schlag.StrohBergen
            ' An empty previous crop code would not be accepted, so "sons" is sent and an error
            ' row asks the user to set the previous crop.
            If String.IsNullOrWhiteSpace(NRequest.VorfruchtKulturCode) Then
                NRequest.VorfruchtKulturCode = "sons"
                BErg.Details.Add(New BerechnungErgebnis.Detailwert(BErg) With {.DetailTyp = BerechnungErgebnis.Detailwert.DetailTypen.Fehler, .Kategorie = BerechnungErgebnis.Detailwert.Kategorien.Vorkultur, .Hinweis = "Vorkultur einrichen", .Info = "Vorkultur ist nich rechenbar!"})
            End If

            NRequest.VorjahrDuengungArtMineral = False
            If Schlag.IstWSG Then
                ' WSGArt 1 to 3 map to the three protection-zone levels. Any other value, or a
                ' field outside a protection zone, sends "NEIN".
                Select Case Schlag.WSGArt
                    Case 1
                        NRequest.Wasserschutzgebiet = "NORMALGEBIET"
                    Case 2
                        NRequest.Wasserschutzgebiet = "PROBLEMGEBIET"
                    Case 3
                        NRequest.Wasserschutzgebiet = "SANIERUNGSGEBIET"
                    Case Else
                        NRequest.Wasserschutzgebiet = "NEIN"
                End Select
            Else
                NRequest.Wasserschutzgebiet = "NEIN"
            End If
            If Schlag.AuswaschungsKlasse Is Nothing Then
                NRequest.Auswaschungsrisikoklasse = "B_BODEN"
            Else
                ' The leaching class Id gets the suffix "_BODEN", with "B_BODEN" when no class is
                ' stored. The soil type "Mo" always forces "A_BODEN".
                NRequest.Auswaschungsrisikoklasse = Schlag.AuswaschungsKlasse.Id & "_BODEN"
            End If
            If DirectCast(Schlag.Bodenart, StammdatenElementString)?.Id = "Mo" Then
                NRequest.Auswaschungsrisikoklasse = "A_BODEN"
            End If
            Dim Nmin = Schlag.AktuellerNmin
            If Nmin IsNot Nothing Then
                ' A sampling date before the year 2000 is replaced by the current time, and this
                ' also changes the stored Nmin object itself.
                If Nmin.Datum.Year < 2000 Then Nmin.Datum = Now
                NRequest.Beprobungsdatum = Nmin.Datum
                ' Origin Id 1 sends the three layer values, and BErg.NMin becomes their sum (for
                ' example 20 + 15 + 10 = 45). Any other origin sends only the single total as
                ' Referenzwert.
                If Nmin.NminHerkunft.Id = 1 Then
                    NRequest.N0030 = Nmin.N0030
                    NRequest.N3060 = Nmin.N3060
                    NRequest.N6090 = Nmin.N6090
                    BErg.NMin = Nmin.N0030 + Nmin.N3060 + Nmin.N6090
                Else
                    NRequest.Referenzwert = Nmin.Nmin
                    BErg.NMin = Nmin.Nmin
                End If
            Else
                ' Without an Nmin value, forage crops get NMin -1 and no error row. All other
                ' crops get an error row, and both send a Referenzwert of 0 with no sampling date.
                If Schlag.Hauptkultur.Futterbau Then
                    BErg.NMin = -1
                    NRequest.Referenzwert = 0
                Else
                    BErg.Details.Add(New BerechnungErgebnis.Detailwert(BErg) With {.DetailTyp = BerechnungErgebnis.Detailwert.DetailTypen.Fehler, .Kategorie = BerechnungErgebnis.Detailwert.Kategorien.Nmin, .Info = "Kein N-min Wert vorhanden!"})
                    NRequest.Referenzwert = 0

                End If
                'Fehler: Beprobungsdatum wird gebraucht
            End If
            Return NRequest

        End Function

        ''' <summary>
        ''' Set to True when PKLesen sends soil-test classes instead of measured contents; Rechnen
        ''' then opens the form with BodenProbenart 1.
        ''' </summary>
        Private PK_mit_Klasen As Boolean
        ''' <summary>
        ''' Builds the GNS request from the field's soil-test values. Returns Nothing when there is
        ''' no soil test and the area is 1 or more. In that case only a hint is added and Rechnen
        ''' skips the GNS call.
        ''' </summary>
        Public Function PKLesen(Schlag As Datenmodel.GrundDaten.Schlaege.Schlag, BErg As BerechnungErgebnis) As PortalClient.DüngeportalV3.GnsBerechnungWsRequest
            Dim BUWerte = Schlag.BUwerte
            Dim PKRequest As New GnsBerechnungWsRequest
            'Bodenart
            If Schlag.Bodenart IsNot Nothing Then
                ' Soil Ids are grouped into the portal's soil labels. Unknown Ids are sent as "sL
                ' -uL" without a hint, while a missing soil type is sent as "lS" with a hint.
                Select Case DirectCast(Schlag.Bodenart, StammdatenElementString).Id
                    Case "S", "lS", "Mo"
                        PKRequest.Bodenart = DirectCast(Schlag.Bodenart, StammdatenElementString).Id
                    Case "l`S"
                        PKRequest.Bodenart = "l'S"
                    Case "sL", "uL", "L"
                        PKRequest.Bodenart = "sL -uL"
                    Case "tL", "lT", "T"
                        PKRequest.Bodenart = "t'L, tL,lT, T"
                    Case Else
                        PKRequest.Bodenart = "sL -uL"

                End Select
            Else
                PKRequest.Bodenart = "lS"
                BErg.Details.Add(New BerechnungErgebnis.Detailwert(BErg) With {.DetailTyp = BerechnungErgebnis.Detailwert.DetailTypen.Hinweis, .Kategorie = BerechnungErgebnis.Detailwert.Kategorien.Bodenart, .Info = "Keine Bodenart eingetragen. Es wurde 'lS' angenommen."})
            End If
            PKRequest.Duenger = Nothing
            PKRequest.ErdbeerResteAbgefahren = True
            PKRequest.Nitratgebiet = Schlag.Nitratgebiet
            ' Looks for a yearly yield entry that matches this farm, this main crop (compared by
            ' reference) and the harvest year. Without one, the field's yield is used. If the
            ' result is 0, Rechnen later copies the N request's yield.
            Dim Ertrag = From Ert In DModell.Grunddaten.JahresErtagsModell.JahresModellListe.Values Where Ert.Betrieb Is Schlag.Betrieb And Ert.Kultur Is Schlag.Hauptkultur And Ert.Jahr = Schlag.Erntejahr Select Ert
            Dim E1 = Ertrag.FirstOrDefault
            If E1 IsNot Nothing Then

                PKRequest.Ertragsdurchschnitt = Math.Round(E1.Ertrag, 1)
            Else
                PKRequest.Ertragsdurchschnitt = Schlag.Ertrag
            End If
            PKRequest.Ertragsdurchschnitt = Math.Round(PKRequest.Ertragsdurchschnitt, 1)

            ' Unlike NLesen, this does not look at Flurstück assignments or the federal state.
            ' When the form is shown, Rechnen overwrites this number with the one from the N
            ' request.
            If Schlag.Gemarkung Is Nothing Then
                PKRequest.Gemarkungsnummer = 9999
            Else
                PKRequest.Gemarkungsnummer = Schlag.Gemarkung.GemarkungsNr
            End If
            'Humusgehalt
            If DirectCast(Schlag.Bodenart, StammdatenElementString)?.Id = "Mo" Then
                ' Moor soil is sent with at least 31 % humus: 25 becomes 31, while 40.26 becomes
                ' 40.3.
                PKRequest.Humusgehalt = If(Schlag.Humusgehalt < 31, 31, Math.Round(Schlag.Humusgehalt, 1))
            Else
                PKRequest.Humusgehalt = Math.Round(Schlag.Humusgehalt, 1)
            End If
            PKRequest.KulturCode = Schlag.Hauptkultur.BWCode
            PKRequest.ResteAbgefahren = Schlag.StrohBergen
            PKRequest.Schlaggroesse = Schlag.Flaeche
            PKRequest.Schlagname = CType(Schlag, SchlagSatzMaster).Name
            'Schlagnummer:
            PKRequest.Schlagnummer = Schlag.SchlagNr
            ' Without a previous record, the previous crop's yield is sent as 80.
            If Schlag.Vorschlag IsNot Nothing Then
                PKRequest.VorfruchtErtrag = Schlag.Vorschlag.Ertrag
            Else
                PKRequest.VorfruchtErtrag = 80
            End If

            PKRequest.VorfruchtKulturCode = Schlag.Vorkultur.BWCode
            If BUWerte IsNot Nothing Then
                PKRequest.Beprobungsdatum = BUWerte.Datum
                PKRequest.PhWert = Math.Round(BUWerte.phWert, 1)
                ' Farms in Baden-Württemberg send the measured P, K and Mg contents. All other
                ' farms send the classes of the soil-test output instead. A missing Mg class is
                ' sent as Nothing because of the ?. operator.
                If DModell.AktuellerBetrieb.BLand = LaenderEnum.DE_BadenWürttemberg Then
                    PKRequest.KGehalt = BUWerte.KGehalt
                    PKRequest.PGehalt = BUWerte.PGehalt
                    PKRequest.MgGehalt = BUWerte.MgGehalt
                Else
                    PK_mit_Klasen = True
                    PKRequest.KGehaltsklasse = DirectCast(BUWerte.KKlasseAusgabe, StammdatenElementString).Id
                    PKRequest.PGehaltsklasse = DirectCast(BUWerte.PKlasseAusgabe, StammdatenElementString).Id
                    PKRequest.MgGehaltsklasse = DirectCast(BUWerte.MgKlasseAusgabe, StammdatenElementString)?.Id
                    ' For crops in category "O", classes B are sent as A and classes D as E, for
                    ' each of the three nutrients.
                    If Schlag.Hauptkultur.Kulturgruppe.KulturKategorie.Key = "O" Then
                        If PKRequest.KGehaltsklasse = "B" Then PKRequest.KGehaltsklasse = "A"
                        If PKRequest.KGehaltsklasse = "D" Then PKRequest.KGehaltsklasse = "E"
                        If PKRequest.PGehaltsklasse = "B" Then PKRequest.PGehaltsklasse = "A"
                        If PKRequest.PGehaltsklasse = "D" Then PKRequest.PGehaltsklasse = "E"
                        If PKRequest.MgGehaltsklasse = "B" Then PKRequest.MgGehaltsklasse = "A"
                        If PKRequest.MgGehaltsklasse = "D" Then PKRequest.MgGehaltsklasse = "E"
                    End If
                End If


                Return PKRequest
            Else
                ' Without a soil test, fields smaller than 1 are still calculated with pH 6.8 and
                ' class C for all nutrients, and a hint records this. Larger fields get only a
                ' hint, and the method returns Nothing.
                If Schlag.Flaeche < 1 Then
                    PKRequest.PhWert = 6.8
                    PKRequest.PGehaltsklasse = "C"
                    PKRequest.KGehaltsklasse = "C"
                    PKRequest.MgGehaltsklasse = "C"
                    BErg.Details.Add(New BerechnungErgebnis.Detailwert(BErg) With {.DetailTyp = BerechnungErgebnis.Detailwert.DetailTypen.Hinweis, .Kategorie = BerechnungErgebnis.Detailwert.Kategorien.Bodenuntersuchung, .Info = "Keine Bodenuntersuchung vorhanden! Es wurde mit Versorgungsstufe 'C' gerechnet"})
                    Return PKRequest
                Else
                    BErg.Details.Add(New BerechnungErgebnis.Detailwert(BErg) With {.DetailTyp = BerechnungErgebnis.Detailwert.DetailTypen.Hinweis, .Kategorie = BerechnungErgebnis.Detailwert.Kategorien.Bodenuntersuchung, .Info = "Keine Bodenuntersuchung vorhanden!"})
                End If
            End If
            Return Nothing


        End Function

        ''' <summary>
        ''' Runs one full calculation: build the N request, then the GNS request, show the optional
        ''' form, call the portal for N and then for GNS, save, and publish the result. It exits
        ''' early when NLesen returns Nothing or the user cancels the form. In those cases, nothing
        ''' is saved or added to the result list.
        ''' </summary>
        Protected Friend Overrides Async Sub Rechnen(Schlag As Schlag, Optional Satz As Saetze.Satz = Nothing)
            Dim BErg As New BerechnungErgebnis(Ergebnis, Schlag)
            BErg.Modell = DuengungsModelle.BWonline
            Dim NRequest = NLesen(Schlag, BErg, Satz)
            If NRequest Is Nothing Then
                Abgebrochen = True
                Exit Sub
            End If

            ' A subplot's area, combined name and cover flag replace the field values in the N
            ' request, and the result is linked to the subplot.
            If Satz IsNot Nothing Then
                NRequest.Schlaggroesse = Satz.Flaeche
                NRequest.Schlagname = CType(Schlag, SchlagSatzMaster).Name & " - " & CType(Satz, SchlagSatzMaster).Name
                NRequest.AbdeckungFolieVlies = Satz.IstVerfrueht
                BErg.Satz = Satz
            End If


            Dim PKRequest = PKLesen(Schlag, BErg)
            If PKRequest IsNot Nothing Then
                If PKRequest.Ertragsdurchschnitt = 0 Then
                    PKRequest.Ertragsdurchschnitt = NRequest.Ertragsdurchschnitt
                End If

            End If
            Dim BodenprobenweiseZuViel = False
            ' The form gets both requests and the result, so any edits in it change the objects
            ' that are sent afterwards. Canceling sets DBEAbbruch and leaves before any portal
            ' call.
            If ZeigeEingabeFormular Then
                Dim VMA As New vmBWEinzelrechnung With {.Schlag = Schlag, .NBedarf = NRequest, .RefData = Me.RefData, .BErg = BErg}
                If PKRequest IsNot Nothing Then
                    VMA.PKBedarf = PKRequest
                    If PK_mit_Klasen Then VMA.BodenProbenart = 1
                End If
                VMA.GemarkungEintragen(NRequest.Gemarkungsnummer)
                If VMA.ShowAbfrage() = False Then
                    DBEAbbruch = True
                    BodenprobenweiseZuViel = True
                    Exit Sub
                End If
                ' After the form, the GNS request takes over yield, crop, previous crop and
                ' Gemarkung from the possibly edited N request, so both calls use the same values.
                If BodenprobenweiseZuViel = False AndAlso VMA.PKBedarf IsNot Nothing Then
                    VMA.PKBedarf.Ertragsdurchschnitt = Math.Round(VMA.NBedarf.Ertragsdurchschnitt, 1)
                    VMA.PKBedarf.KulturCode = VMA.NBedarf.KulturCode
                    VMA.PKBedarf.VorfruchtKulturCode = VMA.NBedarf.VorfruchtKulturCode
                    VMA.PKBedarf.Gemarkungsnummer = VMA.NBedarf.Gemarkungsnummer

                End If

            End If
            If BodenprobenweiseZuViel Then Exit Sub
            Try
                ' The N PDF is written as soon as the answer arrives. Error details inside a
                ' successful answer are added as rows, and the result is re-evaluated afterwards.
                Dim NBedarfBW = Await RefData.ClientPortal.ComputeNAsync(NRequest)
                If Schlag.Nitratgebiet Then BErg.RoteZone = True
                BErg.NBed = NBedarfBW.NObergrenze
                BErg.Nopt = NBedarfBW.NEmpfehlung
                BErg.Npdf = PDFschreiben(Schlag, NBedarfBW.PdfData, PDFinhalt.NBed)
                If NBedarfBW.ErrorDetails IsNot Nothing Then
                    For Each E In NBedarfBW.ErrorDetails
                        AddError(E, BErg)
                    Next
                    BErg.OnNeuBewerten()
                End If

            Catch exx As PortalClient.DüngeportalV3.SwaggerException(Of PortalClient.DüngeportalV3.NBerechnungWsResponse)
                For Each E In exx.Result.ErrorDetails
                    AddError(E, BErg)
                Next
                BErg.OnNeuBewerten()
            Catch ex As PortalClient.DüngeportalV3.SwaggerException
                Try
                    If ex.Message IsNot Nothing AndAlso ex.Message.Length > 1 Then

                        ' Pulls the readable text out of the JSON-like message. Example: for
                        ' {"message":"Ertrag fehlt","additionalMessage":null}, the part from
                        ' "message" up to "additionalMessage" splits on quotes into message, :,
                        ' Ertrag fehlt, …, so index 2 is the error text. The part from the next
                        ' colon to "}" is ":null", so no extra text is added.
                        Dim istMessageStart = ex.Message.IndexOf("message")
                        Dim MessageEnd = ex.Message.IndexOf("additionalMessage")
                        Dim ZusatzStart = ex.Message.IndexOf(":", MessageEnd)
                        Dim ZusatzEnde = ex.Message.IndexOf("}", MessageEnd)

                        Dim MessageTeil = ex.Message.Substring(istMessageStart, MessageEnd - istMessageStart)
                        Dim ZusatzTeil = ex.Message.Substring(ZusatzStart, ZusatzEnde - ZusatzStart)

                        Dim ZusatzText = ""
                        If Not ZusatzTeil.Contains("null") Then
                            ' With a value such as :"Bitte prüfen", the split on quotes puts that
                            ' text at index 1, and it is appended on a new line.
                            ZusatzText = ZusatzTeil.Split(""""c)(1)
                        End If
                        Dim MessageTeile = MessageTeil.Split(""""c)
                        Dim FehlerText = MessageTeile(2)
                        If Not String.IsNullOrWhiteSpace(ZusatzText) Then FehlerText &= vbNewLine & ZusatzText


                        BErg.Details.Add(New BerechnungErgebnis.Detailwert(BErg) With {.DetailTyp = BerechnungErgebnis.Detailwert.DetailTypen.SystemFehler, .Kategorie = BerechnungErgebnis.Detailwert.Kategorien.Systemfehler, .Info = FehlerText})
                        BErg.OnNeuBewerten()
                    End If

                Catch e As Exception
                    If ex.ToString.Contains("504") Then
                        OnlineTimeOut = True
                        BErg.Details.Add(New BerechnungErgebnis.Detailwert(BErg) With {.DetailTyp = BerechnungErgebnis.Detailwert.DetailTypen.SystemFehler, .Kategorie = BerechnungErgebnis.Detailwert.Kategorien.Systemfehler, .Info = "Server Timeout"})
                        BErg.OnNeuBewerten()
                    Else
                        MsgBox(ex.Message & vbNewLine & vbNewLine & e.ToString)
                    End If

                End Try

            Catch ex As Exception
                Print.FehlerWindow(ex, "Datenverwaltung -> BedarfBW -> Rechnen", 99, False, Nothing)
            End Try

            'Wenn reine Klee-Fläche: kein PK-Bedarf!

            'Sicherheitsabfrage damit es kein Crash geben kann

            If PKRequest IsNot Nothing Then
                ' The three crop groups with these PSCode values get a hint instead of a GNS call.
                ' Every other crop calls the portal.
                Select Case True
                    Case If(Schlag.Hauptkultur.Kulturgruppe.PSCode = "PHSVV", True, False), If(Schlag.Hauptkultur.Kulturgruppe.PSCode = "RHERH", True, False), If(Schlag.Hauptkultur.Kulturgruppe.PSCode = "ASPOF", True, False)
                        BErg.Details.Add(New BerechnungErgebnis.Detailwert(BErg) With {.DetailTyp = BerechnungErgebnis.Detailwert.DetailTypen.Hinweis, .Kategorie = BerechnungErgebnis.Detailwert.Kategorien.Systemfehler, .Info = "GNS-Berechnung für diese Kultur nicht möglich!"})
                    Case Else
                        Try
                            ' The GNS PDF is written before the demand and removal values are
                            ' copied into the result.
                            Dim PKBedarfBW = Await RefData.ClientPortal.ComputeGnsAsync(PKRequest)
                            'PK-Bedarf und Abfuhr:
                            BErg.PKpdf = PDFschreiben(Schlag, PKBedarfBW.PdfData, PDFinhalt.PKMgBed)

                            BErg.KBed = PKBedarfBW.DuengebedarfK
                            BErg.PBed = PKBedarfBW.DuengebedarfP
                            BErg.MgBed = PKBedarfBW.DuengebedarfMg
                            BErg.AbfuhrP = PKBedarfBW.AbfuhrP
                            BErg.AbfuhrK = PKBedarfBW.AbfuhrK
                            BErg.AbfuhrMg = PKBedarfBW.AbfuhrMg

                            If PKBedarfBW.ErrorDetails IsNot Nothing Then
                                For Each E In PKBedarfBW.ErrorDetails
                                    AddError(E, BErg)
                                Next
                                BErg.OnNeuBewerten()
                            End If
                        Catch exx As PortalClient.DüngeportalV3.SwaggerException(Of PortalClient.DüngeportalV3.GnsBerechnungWsResponse)
                            ' Unlike the N branch, this checks Result for Nothing before reading
                            ' its error list.
                            If exx.Result?.ErrorDetails IsNot Nothing Then
                                For Each E In exx.Result.ErrorDetails
                                    AddError(E, BErg)
                                Next
                            End If
                            BErg.OnNeuBewerten()
                        Catch ex As PortalClient.DüngeportalV3.SwaggerException
                            Try
                                Dim istMessageStart = ex.Message.IndexOf("message")
                                Dim MessageEnd = ex.Message.IndexOf("additionalMessage")
                                Dim ZusatzStart = ex.Message.IndexOf(":", MessageEnd)
                                Dim ZusatzEnde = ex.Message.IndexOf("}", MessageEnd)

                                Dim MessageTeil = ex.Message.Substring(istMessageStart, MessageEnd - istMessageStart)
                                Dim ZusatzTeil = ex.Message.Substring(ZusatzStart, ZusatzEnde - ZusatzStart)

                                Dim ZusatzText = ""
                                If Not ZusatzTeil.Contains("null") Then
                                    ZusatzText = ZusatzTeil.Split(""""c)(1)
                                End If
                                Dim MessageTeile = MessageTeil.Split(""""c)
                                Dim FehlerText = MessageTeile(2)
                                If Not String.IsNullOrWhiteSpace(ZusatzText) Then FehlerText &= vbNewLine & ZusatzText


                                BErg.Details.Add(New BerechnungErgebnis.Detailwert(BErg) With {.DetailTyp = BerechnungErgebnis.Detailwert.DetailTypen.SystemFehler, .Kategorie = BerechnungErgebnis.Detailwert.Kategorien.Systemfehler, .Info = FehlerText})
                                BErg.OnNeuBewerten()
                            Catch exx As Exception
                                If ex.ToString.Contains("504") Then
                                    OnlineTimeOut = True
                                    BErg.Details.Add(New BerechnungErgebnis.Detailwert(BErg) With {.DetailTyp = BerechnungErgebnis.Detailwert.DetailTypen.SystemFehler, .Kategorie = BerechnungErgebnis.Detailwert.Kategorien.Systemfehler, .Info = "Server Timeout"})
                                    BErg.OnNeuBewerten()
                                Else
                                    MsgBox(ex.Message & vbNewLine & vbNewLine & exx.ToString)
                                End If
                            End Try
                        Catch ex As Exception
                            ' In the GNS branch, unexpected errors become a system-error row on
                            ' the result and do not open the error window.
                            BErg.Details.Add(New BerechnungErgebnis.Detailwert(BErg) With {.DetailTyp = BerechnungErgebnis.Detailwert.DetailTypen.SystemFehler, .Kategorie = BerechnungErgebnis.Detailwert.Kategorien.Systemfehler, .Info = ex.Message})
                            BErg.OnNeuBewerten()

                        End Try
                End Select
            End If

            ' ErgebnisSpeichern runs only when the portal returned an N or a P demand. Results
            ' that contain only error rows skip saving but are still added to the list below.
            If BErg.NBed IsNot Nothing OrElse BErg.PBed IsNot Nothing Then
                'Die Ergebnis Speichern
                ErgebnisSpeichern(BErg)

                'Die Funktion entscheidet ob gespeichert werden soll oder ob eine Warndatei generiert werden soll!

            End If

            ' The result list is updated on the dispatcher thread. It is added directly when there
            ' is no dispatcher or the code already runs on that thread; otherwise Invoke blocks
            ' until the dispatcher has added it.
            Dim disp = DModell.Dispatcher
            If disp Is Nothing OrElse disp.CheckAccess Then
                Ergebnis.Ergebnisse.Add(BErg)
            Else
                disp.Invoke(New Action(Of BerechnungErgebnis)(AddressOf Ergebnis.Ergebnisse.Add), BErg)
            End If

        End Sub

    End Class
End Namespace
