' Fills a Bavarian fertilizer-requirement Excel workbook through late-bound COM automation for a
' run of plots, and reads the computed N and P requirements back into BerechnungErgebnis objects.
' The first Rechnen call opens the workbook for the reference year, loads the culture table from a
' CSV file, and writes the farm data plus numbered lists of up to ten organic and ten mineral
' fertilizers. Every call then gives the plot the next row on "Flächen u. Kulturen" via
' SchlagEintragen, which also reads the requirements back from the DBE sheets. MDeintragen and
' WDeintragen lay out the fertilizer bookings of all entered plots as column blocks, using
' SchlagZeilen to find rows and CalcSpalte to step columns. The workbook, row counter and
' numbering dictionaries live in instance fields across calls, so one instance serves one
' calculation run.
Imports Datenmodel
Imports Datenmodel.GrundDaten
Imports Datenmodel.Buchen
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.GrundDaten.Saetze
Imports Datenmodel.Stammdaten

Namespace Duengebedarf
    Public Class BedarfBY
        Inherits DuengebedarfMaster

        ''' <summary>
        ''' The Excel application object; while it is Nothing, the next Rechnen call performs the
        ''' one-time workbook setup.
        ''' </summary>
        Private Excel As Object

        ''' <summary>
        ''' Runs one plot and then rewrites both booking sheets, so the workbook reflects every plot
        ''' entered so far after each call.
        ''' </summary>
        Public Overrides Sub EinzelRechnung(value As Schlaege.Schlag, Optional Satz As Satz = Nothing)
            ' Only the last two digits of the harvest year are kept, e.g. 2025 gives 25; the
            ' RefJahr setter then clamps the value.
            Me.RefJahr = value.Erntejahr Mod 100
            Me.Rechnen(value, Satz)
            MyBase.EinzelRechnung(value, Satz)
            Me.MDeintragen()
            Me.WDeintragen()

        End Sub

        Private _RDatum As Date
        ''' <summary>
        ''' Set once when the workbook is opened and stamped on every result of the run, so all
        ''' plots of one run share the same date.
        ''' </summary>
        Public Property RDatum As Date
            Get
                Return _RDatum
            End Get
            Set(value As Date)
                _RDatum = value
            End Set
        End Property

        Private _RefJahr As Integer
        ''' <summary>
        ''' Clamped to 23–26 because it selects the workbook file and the yearly sheet names; e.g.
        ''' 21 becomes 23 and 27 becomes 26.
        ''' </summary>
        Public Property RefJahr As Integer
            Get
                Return _RefJahr
            End Get
            Set(value As Integer)
                _RefJahr = value
                If _RefJahr < 23 Then _RefJahr = 23
                If _RefJahr > 26 Then _RefJahr = 26
            End Set
        End Property

        ''' <summary>
        ''' File name of the culture table; Listen resolves it inside the Duengebedarf folder under
        ''' the current directory.
        ''' </summary>
        Public Overrides ReadOnly Property DateiPfad As String
            Get
                Return "KulturenBayern26.csv"
            End Get
        End Property

        ''' <summary>
        ''' Workbook opened read-only in Rechnen and used by every later sheet access.
        ''' </summary>
        Dim xWB As Object
        Dim sBNr As String
        Dim sBName As String
        Dim iGesamt As Integer
        ''' <summary>
        ''' Current plot row on "Flächen u. Kulturen"; it starts at 12 and is incremented before
        ''' each plot, so the first plot lands on row 13.
        ''' </summary>
        Dim iZeile As Integer
        Dim wsAcker As Object
        Dim wsGrünland As Object
        Dim wsNBed As Object
        Dim wsPBed As Object

        'Listen
        Dim WDüKat As New Dictionary(Of String, String)
        ''' <summary>
        ''' Maps each organic fertilizer to its number 1–10, which matches its row 15–24 on the
        ''' "Vorauswahl" sheet and the "*n" labels written by WDeintragen.
        ''' </summary>
        Dim WDünger As New Dictionary(Of WirtschaftsDuenger, Integer)
        ''' <summary>
        ''' Mineral-fertilizer counterpart of WDünger, numbered 1–10 for rows 15–24 of the AH–AK
        ''' block.
        ''' </summary>
        Dim MDBy As New Dictionary(Of MineralDuenger, Integer)
        ''' <summary>
        ''' Keyed by culture code; several codes from one CSV line share the same KulturBY instance.
        ''' </summary>
        Dim KulturListe As New Dictionary(Of Integer, KulturBY)
        ''' <summary>
        ''' Plot to row on the area sheet; the booking sheets derive their rows from it.
        ''' </summary>
        Dim SchlagZeilen As New Dictionary(Of Schlaege.Schlag, Integer)
        ''' <summary>
        ''' Result of the plot currently being processed; SchlagEintragen adds its details and reads
        ''' values into it.
        ''' </summary>
        Dim BErg As BerechnungErgebnis


        ''' <summary>
        ''' On the first call, sets up the workbook; on every call, creates the plot's result,
        ''' checks that the culture is known and assigns the plot a sheet row.
        ''' </summary>
        Protected Friend Overrides Sub Rechnen(Schlag As Schlaege.Schlag, Optional Satz As Satz = Nothing)
            If Excel Is Nothing Then
                OnFortschritt("Excel laden", -1, -1)
                ' RefJahr is 0 only while it was never set, because the setter clamps any assigned
                ' value into 23–26.
                If Me.RefJahr = 0 Then Me.RefJahr = DModell.AktuellesJahr Mod 100
                Me.Listen()
                Me.RDatum = Now

                ' The instance is made visible, so the user sees the workbook being filled.
                Me.Excel = CreateObject("Excel.Application")
                Me.Excel.Visible = True
                ' The file name is built from the two-digit year, e.g. RefJahr 25 opens
                ' DuengebedarfBY2025.xlsx; the third argument opens it read-only.
                Me.xWB = Me.Excel.Workbooks.Open(Environment.CurrentDirectory & "\Duengebedarf\DuengebedarfBY20" & Me.RefJahr & ".xlsx", , True)

                Dim wws As Object = Me.xWB.Sheets("Betrieb")


                ' Any exception while reading the farm data leaves the remaining farm cells blank,
                ' and setup continues.
                Try
                    Me.sBName = Schlag.Betrieb.Name
                    ' The leading apostrophe makes Excel store the number as text, keeping leading
                    ' zeros.
                    Me.sBNr = "'"
                    ' For every year except 24, the number starts with the state code padded to
                    ' two digits, e.g. 9 becomes "09".
                    If Not Me._RefJahr = 24 Then Me.sBNr &= Format(Schlag.Betrieb.BLand, "00")
                    Me.sBNr &= Schlag.Betrieb.Ortsnummer
                    Me.sBNr &= Schlag.Betrieb.LfdNr
                    Me.sBNr &= Schlag.Betrieb.PZ

                    ' The 2024 workbook places the farm number in C8, all others in B8.
                    If Me._RefJahr = 24 Then
                        wws.Range("C8").Value = Me.sBNr
                    Else
                        wws.Range("B8").Value = Me.sBNr
                    End If
                    wws.Range("B9").Value = Me.sBName
                    Dim sAdresse As String = ""
                    wws.Range("B10").Value = Schlag.Betrieb.Kontakt.Strasse
                    sAdresse = Schlag.Betrieb.Kontakt.PLZ & " "
                    sAdresse &= Schlag.Betrieb.Kontakt.Ort
                    wws.Range("B11").Value = sAdresse

                Catch ex As Exception

                End Try


                ' Maps fertilizer reference-type ids to the category labels offered by the
                ' workbook; this runs only during setup, so Add never sees a key twice.
                Me.WDüKat.Add("gjg1", "Milchviehgülle (Grünland, 6 % TM)")
                Me.WDüKat.Add("gjg2", "Milchviehgülle (Grünland, 7,5 % TM)")
                Me.WDüKat.Add("gja1", "Milchviehgülle (Acker, 6 % TM)")
                Me.WDüKat.Add("gja2", "Milchviehgülle (Acker, 7,5 % TM)")
                Me.WDüKat.Add("gmg1", "Milchviehgülle (Grünland, 6 % TM)")
                Me.WDüKat.Add("gmg2", "Milchviehgülle (Grünland, 7,5 % TM)")
                Me.WDüKat.Add("gma1", "Milchviehgülle (Acker, 6 % TM)")
                Me.WDüKat.Add("gma2", "Milchviehgülle (Acker, 7,5 % TM)")
                Me.WDüKat.Add("gbu1", "Mastbullengülle (7,5 % TM)")
                Me.WDüKat.Add("gbu2", "Mastbullengülle (7,5 % TM)")
                Me.WDüKat.Add("ferg", "Rindermist, geringe Einstreu (18,5 % TM)")
                Me.WDüKat.Add("fera", "Rindermist, hohe Einstreu (23 % TM)")
                Me.WDüKat.Add("jari", "Rinderjauche (1,8 % TM)")
                Me.WDüKat.Add("gss1", "Mastschweinegülle (5 % TM), Standardfutter")
                Me.WDüKat.Add("gss2", "Mastschweinegülle (5 % TM), Standardfutter")
                Me.WDüKat.Add("gmr1", "Mastschweinegülle (5 % TM), stark N-/P-red.")
                Me.WDüKat.Add("gmr2", "Mastschweinegülle (5 % TM), stark N-/P-red.")
                Me.WDüKat.Add("gzs1", "Zuchtsauengülle (5 % TM), Standardfutter")
                Me.WDüKat.Add("gzs2", "Zuchtsauengülle (5 % TM), Standardfutter")
                Me.WDüKat.Add("gzr1", "Zuchtsauengülle (5 % TM), stark N-/P-red.")
                Me.WDüKat.Add("gzr2", "Zuchtsauengülle (5 % TM), stark N-/P-red.")
                Me.WDüKat.Add("fesa", "Schweinemist, geringe Einstreu (21 % TM)")
                Me.WDüKat.Add("fesn", "Schweinemist, hohe Einstreu (25 % TM)")
                Me.WDüKat.Add("jasc", "Schweinejauche (1,8 % TM)")
                Me.WDüKat.Add("mihü", "Hühnermist (50 % TM)")
                Me.WDüKat.Add("trhü", "Hühnerkot (50 % TM)")
                Me.WDüKat.Add("phär", "Putenmist (50 % TM)")
                Me.WDüKat.Add("pher", "Putenmist (50 % TM)")
                Me.WDüKat.Add("pmhä", "Putenmist (50 % TM)")
                Me.WDüKat.Add("pmhe", "Putenmist (50 % TM)")
                Me.WDüKat.Add("fepf", "Pferdemist (30 % TM)")
                Me.WDüKat.Add("fesc", "Schaf-, Lama-, Alpaka- und Ziegenmist (30 % TM)")
                Me.WDüKat.Add("fezi", "Schaf-, Lama-, Alpaka- und Ziegenmist (30 % TM)")
                Me.WDüKat.Add("feka", "Kaninchenmist (30 % TM)")
                Me.WDüKat.Add("gäfl", "Biogasgärrest flüssig")
                Me.WDüKat.Add("gäfe", "Biogasgärrest fest")
                Me.WDüKat.Add("klfl", "Klärschlamm flüssig (kleiner 15 % TM)")
                Me.WDüKat.Add("klfe", "Klärschlamm fest (ab 15 % TM)")
                Me.WDüKat.Add("hohä", "Rebenhäcksel (Hopfen) (27 % TM)")
                Me.WDüKat.Add("gstr", "Weizenstroh (86 % TM)")
                Me.WDüKat.Add("grko", "Kompost BioAbfV (Grüngut)")
                Me.WDüKat.Add("pilz", "Kultursubstrat (mit org. Anteil)")
                Me.WDüKat.Add("soko", "Kompost BioAbfV(Bioabfall)")
                Me.WDüKat.Add("hopfen", "Rebenhäcksel (Hopfen) (27 % TM)")

                ' Organic bookings shown in the current or previous year supply the fertilizers
                ' for the overview.
                Dim WDüngern = From WD As Sammelbuchung In DModell.Buchungen.Sammelbuchungen.SammelbuchungsListe.Values Where
                            WD.Anzeigen AndAlso WD.Bereich = BuchungsBereich.Wirtschaftsdünger AndAlso
                            (WD.FirstDate.Year = DModell.AktuellesJahr Or WD.FirstDate.Year = DModell.AktuellesJahr - 1)


                Dim wsV As Object
                wsV = Me.xWB.Sheets("Vorauswahl")

                ' Fertilizer rows on "Vorauswahl" run from 15 to 24, so iZ - 14 yields the numbers
                ' 1–10.
                Dim iZ As Integer = 15

                'Übersicht Wirtschaftsdünger
                For Each WD As Sammelbuchung In WDüngern
                    For Each Det As BuchungsDetailElementMaster In WD.Details
                        Dim d As WirtschaftsDuenger = TryCast(Det.Mittel, WirtschaftsDuenger)
                        ' Each fertilizer is listed only once, however many bookings use it.
                        If d IsNot Nothing AndAlso Not Me.WDünger.ContainsKey(d) Then
                            Me.WDünger.Add(d, iZ - 14)
                            ' A name containing "hopfen" takes precedence over the reference type;
                            ' an unknown type falls back to the liquid-digestate category.
                            If d.Name.ToLower.Contains("hopfen") Then
                                wsV.Range("T" & iZ).Value = "Rebenhäcksel (Hopfen) (27 % TM)"
                            ElseIf Me.WDüKat.ContainsKey((CType(d.ReferenzTyp, StammdatenMasterString.StammdatenElementString)).Id) Then
                                wsV.Range("T" & iZ).Value = Me.WDüKat((CType(d.ReferenzTyp, StammdatenMasterString.StammdatenElementString)).Id)
                            Else
                                wsV.Range("T" & iZ).Value = "Biogasgärrest flüssig"
                            End If
                            wsV.Range("U" & iZ).Value = d.Name
                            wsV.Range("V" & iZ).Value = d.WirtschaftsduengerTyp.Name
                            wsV.Range("W" & iZ).Value = d.NGehalt
                            ' The NH4 cell is left empty when no value above zero is stored.
                            If d.NH4Gehalt > 0 Then wsV.Range("X" & iZ).Value = d.NH4Gehalt
                            wsV.Range("Y" & iZ).Value = d.PGehalt

                            wsV.Range("Z" & iZ).Value = d.NTier
                            wsV.Range("AA" & iZ).Value = d.NTier
                            iZ += 1
                        End If
                        ' Reaching row 25 means ten fertilizers are listed; both loops stop, and
                        ' later fertilizers get no number and are left out of the booking sheets.
                        If iZ = 25 Then Exit For
                    Next
                    If iZ = 25 Then Exit For
                Next

                Me.iZeile = 12
                Me.wsAcker = Me.xWB.Sheets("Flächen u. Kulturen")
                Me.wsNBed = Me.xWB.Sheets("DBE - N")
                Me.wsPBed = Me.xWB.Sheets("DBE - P")

                'Mineraldünger

                Dim MDüngern = From MD As Sammelbuchung In DModell.Buchungen.Sammelbuchungen.SammelbuchungsListe.Values Where
                       MD.Anzeigen AndAlso
                           (MD.FirstDate.Year = DModell.AktuellesJahr Or MD.FirstDate.Year = DModell.AktuellesJahr - 1)
                    From Det In MD.Details Where TypeOf Det.Mittel Is MineralDuenger
                    Group By Det.Mittel Into ML = Group


                ' Built from all shown bookings of the current or previous year, in any area;
                ' grouping by Mittel makes each mineral fertilizer appear once.
                Dim MDilisten As New List(Of MineralDuenger)

                'Übersicht Mineraldünger

                For Each MD In MDüngern
                    ' Fertilizers already numbered are not listed again.
                    If Not Me.MDBy.ContainsKey(CType(MD.Mittel, MineralDuenger)) Then
                        MDilisten.Add(CType(MD.Mittel, MineralDuenger))
                    End If
                Next

                ' With more than ten candidates, those with neither N nor P are dropped first;
                ' iterating backwards keeps RemoveAt from shifting entries not yet visited.
                If MDilisten.Count > 10 Then
                    For i As Integer = MDilisten.Count - 1 To 0 Step -1
                        If MDilisten(i).NGehalt = 0.0 AndAlso MDilisten(i).PGehalt = 0.0 Then
                            MDilisten.RemoveAt(i)
                        End If

                    Next
                End If

                ' The number starts at 1 and advances with the row, e.g. row 15 is fertilizer 1
                ' and row 24 is fertilizer 10.
                Dim MDSchnitt As Integer = 1
                iZ = 15

                For Each MD In MDilisten
                    OnFortschritt("Mineraldünger anlegen", iZ - 14, MDilisten.Count)
                    wsV.Range("AH" & iZ).Value = "eigener Mineraldünger"
                    wsV.Range("AI" & iZ).Value = MD.Name
                    wsV.Range("AJ" & iZ).Value = MD.NGehalt
                    wsV.Range("AK" & iZ).Value = MD.PGehalt
                    Me.MDBy.Add(MD, MDSchnitt)
                    MDSchnitt += 1
                    iZ += 1
                    If iZ = 25 Then Exit For
                Next
            End If
            'Rechnung ausführen

            Me.BErg = New BerechnungErgebnis(Me.Ergebnis, Schlag) With {.Modell = DuengungsModelle.BY, .Datum = Me.RDatum}

            ' The result is added to Ergebnis even when the checks below stop the plot, so its
            ' error details reach the caller.
            Me.BErg.Satz = Satz
            Me.Ergebnis.Ergebnisse.Add(BErg)

            ' A Satz overrides the plot's main culture.
            Dim iKultur As Integer = Schlag.Hauptkultur.AltId
            If Satz IsNot Nothing Then iKultur = Satz.Kultur.AltId
            ' Cultures missing from the CSV table are reported as an error and the plot gets no
            ' row.
            If Not Me.KulturListe.ContainsKey(iKultur) Then
                Me.BErg.Details.Add(New BerechnungErgebnis.Detailwert(Me.BErg) With {.DetailTyp = BerechnungErgebnis.Detailwert.DetailTypen.Fehler,
                                .Kategorie = BerechnungErgebnis.Detailwert.Kategorien.Kultur, .Info = "Kultur nicht automatisch rechenbar"})
                Return
            End If

            ' The counter advances before the limit check, so it keeps growing for rejected plots
            ' too.
            Me.iZeile += 1

            ' Rows 13–112 give room for 100 plots; e.g. the 100th plot gets row 112 and the 101st
            ' is rejected.
            If Me.iZeile < 113 Then
                Dim SI As New SInfo With {.Zeile = Me.iZeile}
                Me.SchlagZeile.Add(Schlag, SI)
                Me.SchlagEintragen(Schlag, Satz)
                Me.ErgebnisSpeichern(BErg)
            Else
                BErg.Details.Add(New BerechnungErgebnis.Detailwert(Me.BErg) With {.DetailTyp = BerechnungErgebnis.Detailwert.DetailTypen.SystemFehler,
                                                                                        .Kategorie = BerechnungErgebnis.Detailwert.Kategorien.Systemfehler,
                                                                                        .Info = "Zuviele Schläge", .Hinweis = "In mehrere Rechengänge aufteilen"})
            End If
        End Sub

        ''' <summary>
        ''' Writes the booking sheets once more after all plots have been entered, with progress
        ''' messages.
        ''' </summary>
        Public Overrides Sub Postrechnen()
            OnFortschritt("Mineralische Düngung", 1, 1)
            Me.MDeintragen()
            OnFortschritt("Organische Düngung", 1, 1)
            Me.WDeintragen()
        End Sub

        ''' <summary>
        ''' Writes one plot's input row and fills BErg with the requirements the workbook shows for
        ''' it; the caller must have set iZeile and BErg beforehand.
        ''' </summary>
        Public Sub SchlagEintragen(Schlag As Schlaege.Schlag, Satz As Satz)
            Me.SchlagZeilen(Schlag) = Me.iZeile
            Me.wsAcker.Range("B" & Me.iZeile).Value = Schlag.Name
            ' Only FLIKs longer than ten characters are used, minus their first six characters;
            ' e.g. a 16-character FLIK yields its last ten. Otherwise a placeholder is written and
            ' an error is recorded.
            If Not String.IsNullOrWhiteSpace(Schlag.FLIK) AndAlso Schlag.FLIK.Length > 10 Then
                Me.wsAcker.Range("C" & Me.iZeile).Value = Schlag.FLIK.Substring(6)
            Else
                Me.wsAcker.Range("C" & Me.iZeile).Value = "9999999999"
                Me.BErg.Details.Add(New BerechnungErgebnis.Detailwert(Me.BErg) With {.DetailTyp = BerechnungErgebnis.Detailwert.DetailTypen.Fehler,
                                .Kategorie = BerechnungErgebnis.Detailwert.Kategorien.FLIK, .Info = "Kein FLIK hinterlegt"})
            End If

            Me.wsAcker.Range("D" & Me.iZeile).Value = Schlag.Flaeche
            If Schlag.BUwerte IsNot Nothing Then
                ' P classes A and B share one workbook option; C, D and E are written as they are,
                ' and any other id leaves the cell empty.
                Select Case CType(Schlag.BUwerte.PKlasse, StammdatenMasterString.StammdatenElementString).Id
                    Case "A", "B"
                        Me.wsAcker.Range("F" & Me.iZeile).Value = "A/B"
                    Case "C", "D", "E"
                        Me.wsAcker.Range("F" & Me.iZeile).Value = CType(Schlag.BUwerte.PKlasse, StammdatenMasterString.StammdatenElementString).Id
                End Select
            Else
                ' Without soil analysis, class C is assumed and flagged.
                Me.wsAcker.Range("F" & Me.iZeile).Value = "C"
                Me.BErg.Details.Add(New BerechnungErgebnis.Detailwert(Me.BErg) With {.DetailTyp = BerechnungErgebnis.Detailwert.DetailTypen.Fehler,
                                .Kategorie = BerechnungErgebnis.Detailwert.Kategorien.Bodenuntersuchung, .Info = "Keine Bodenuntersuchungsergebnisse", .Hinweis = "Es wurde Versorgungsstufe 'C' angenommen!"})
            End If

            ' "ja*" marks a nitrate-area plot that is exempt from the reduction.
            If Schlag.Nitratgebiet Then
                If Schlag.NitratgebietKuerzungBefreit Then
                    Me.wsAcker.Range("G" & Me.iZeile).Value = "ja*"
                Else
                    Me.wsAcker.Range("G" & Me.iZeile).Value = "ja"
                End If
            Else
                Me.wsAcker.Range("G" & Me.iZeile).Value = "nein"
            End If
            ' Column H is written only for a slurry ban; otherwise the workbook value stays.
            If Schlag.GuelleVerbot > 0 Then Me.wsAcker.Range("H" & Me.iZeile).Value = "nein"
            ' Humus bands: e.g. 4.0 gives "bis 4 %", 7.95 gives the 4.1–7.9 band, and 30 or more
            ' gives the bog class.
            If Schlag.Humusgehalt <= 4 Then
                Me.wsAcker.Range("I" & Me.iZeile).Value = "bis 4 %"
            ElseIf Schlag.Humusgehalt < 8 Then
                Me.wsAcker.Range("I" & Me.iZeile).Value = "4,1% bis 7,9%"
            ElseIf Schlag.Humusgehalt < 15 Then
                Me.wsAcker.Range("I" & Me.iZeile).Value = " 8% bis 14,9%"
            ElseIf Schlag.Humusgehalt < 30 Then
                Me.wsAcker.Range("I" & Me.iZeile).Value = "15% bis 29,9%"
            Else
                Me.wsAcker.Range("I" & Me.iZeile).Value = "≥ 30% Hochmoor"
            End If


            ' The previous crop is looked up by the same culture codes as the main crop.
            If Me.KulturListe.ContainsKey(Schlag.Vorkultur.AltId) Then
                Dim KI As KulturBY = Me.KulturListe(Schlag.Vorkultur.AltId)
                If KI.Futterbau Then
                    ' The legume share picks a threshold variant: e.g. 12 % gives index 2, 4 %
                    ' gives index 0; index 0 is the culture's own name.
                    Dim I As Integer = 0
                    If Schlag.Leguminosenanteil > 20 Then
                        I = 3
                    ElseIf Schlag.Leguminosenanteil > 10 Then
                        I = 2
                    ElseIf Schlag.Leguminosenanteil >= 5 Then
                        I = 1
                    End If
                    If KI.SchwellenListe IsNot Nothing Then
                        ' Futterbau cultures without a threshold list fall back to their plain
                        ' name.
                        Me.wsAcker.Range("J" & Me.iZeile).Value = KI.SchwellenListe(I)
                    Else
                        Me.wsAcker.Range("J" & Me.iZeile).Value = KI.Name
                    End If
                Else
                    Me.wsAcker.Range("J" & Me.iZeile).Value = KI.Name
                End If
            Else
                Me.BErg.Details.Add(New BerechnungErgebnis.Detailwert(Me.BErg) With {.DetailTyp = BerechnungErgebnis.Detailwert.DetailTypen.Hinweis,
                                .Kategorie = BerechnungErgebnis.Detailwert.Kategorien.Vorkultur, .Info = "Vorkultur nicht ermittelbar!"})
            End If

            ' Catch-crop columns L–N are filled only when the plot has a catch crop and a matching
            ' catch-crop booking exists.
            Dim ZF As ZwischenfruchtAnbau
            ZF = Schlag.ZwischenfruchtAnbau()

            If ZF <> ZwischenfruchtAnbau.keine Then
                ' The first shown catch-crop booking whose first detail is a Zwischenfrucht
                ' supplies the legume share and hardiness.
                Dim sbZw = (From Z In Schlag.BuchungsZuordnungen.Values Where Z.Anzeigen AndAlso Z.Sammelbuchung.Bereich = BuchungsBereich.Zwischenfrucht AndAlso
                            Z.Sammelbuchung.Details.Count > 0 AndAlso TypeOf Z.Sammelbuchung.Details(0).Mittel Is Zwischenfrucht).FirstOrDefault
                If sbZw IsNot Nothing Then
                    Dim Zwf As Zwischenfrucht = TryCast(sbZw.Sammelbuchung.Details(0).Mittel, Zwischenfrucht)
                    If Zwf IsNot Nothing Then
                        ' The bounds 25 and 75 fall into the middle band.
                        If Zwf.Leguminosenanteil < 25 Then
                            Me.wsAcker.Range("L" & Me.iZeile).Value = "Zwischenfr. <25 % Leg."
                        ElseIf Zwf.Leguminosenanteil > 75 Then
                            Me.wsAcker.Range("L" & Me.iZeile).Value = "Zwischenfr. >75 % Leg."
                        Else
                            Me.wsAcker.Range("L" & Me.iZeile).Value = "Zwischenfr. 25-75 % Leg."
                        End If

                        ' For a harvested catch crop, whether the farm keeps animals decides the
                        ' use; otherwise winter hardiness decides.
                        If ZF = ZwischenfruchtAnbau.Leguminose_mit_Nutzung Or ZF = ZwischenfruchtAnbau.NichtLegu_mit_Nutzung Then
                            If Me.IstTierhalter Then
                                Me.wsAcker.Range("M" & Me.iZeile).Value = "Ernte (Tierfutter)"
                            Else
                                Me.wsAcker.Range("M" & Me.iZeile).Value = "Ernte (sonstiges)"
                            End If
                        ElseIf Zwf.Winterhart Then
                            Me.wsAcker.Range("M" & Me.iZeile).Value = "keine, winterhart"
                        Else
                            Me.wsAcker.Range("M" & Me.iZeile).Value = "keine, abfrierend"
                        End If

                        ' Only the two autumn-incorporation variants give "Herbst"; all others,
                        ' including harvested ones, give "Frühjahr".
                        If ZF = ZwischenfruchtAnbau.Legumionse_eingearbeitet_Herbst Or ZF = ZwischenfruchtAnbau.NichtLegu_eingearbeitet_Herbst Then
                            Me.wsAcker.Range("N" & Me.iZeile).Value = "Herbst"
                        Else
                            Me.wsAcker.Range("N" & Me.iZeile).Value = "Frühjahr"
                        End If
                    End If

                End If
            End If


            ' The flag tells the lookup whether the plot has a catch crop.
            Dim wd = Schlag.OrganischeVorjahresduengung(ZF <> ZwischenfruchtAnbau.keine)

            Dim Dng As Double

            'Organische Vorjahresdüngung
            If wd IsNot Nothing Then
                For Each DWert In wd.DetailListe
                    Dim d As WirtschaftsDuenger = TryCast(DWert.Detail.Mittel, WirtschaftsDuenger)

                    If d IsNot Nothing Then
                        ' Compost counts 40 % of its N when booked in the previous year and 30 %
                        ' otherwise; e.g. amount 10 at N content 5 counts 20 last year and 15
                        ' otherwise.
                        If d.ReferenzTyp.IstKompost Then
                            If DWert.Detail.Sammelbuchung.FirstDate.Year = DModell.AktuellesJahr - 1 Then
                                Dng += DWert.Detail.Menge * d.NGehalt * 0.4
                            Else
                                Dng += DWert.Detail.Menge * d.NGehalt * 0.3
                            End If
                        Else
                            Dng += DWert.Detail.Menge * d.NGehalt
                        End If
                    Else
                        Dim mD As MineralDuenger = TryCast(DWert.Detail.Mittel, MineralDuenger)
                        If mD IsNot Nothing Then
                            ' Mineral N content is a percentage, so amount 200 at 27 % adds 54.
                            Dng += DWert.Detail.GrundMenge * mD.NGehalt / 100.0
                        End If
                    End If
                Next
            End If

            ' Column K takes the previous-year N sum rounded to whole units.
            Me.wsAcker.Range("K" & Me.iZeile).Value = Math.Round(Dng, 0)

            Dim iKultur As Integer = Schlag.Hauptkultur.AltId
            If Satz IsNot Nothing Then iKultur = Satz.Kultur.AltId

            ' The culture id is recomputed, so a culture unknown to the table leaves columns P
            ' onward and all BErg values unset.
            If Me.KulturListe.ContainsKey(iKultur) Then
                Dim KI As KulturBY = Me.KulturListe(iKultur)
                If KI.DauerGL Then
                    ' Permanent grassland uses the same legume bands as the previous crop to
                    ' choose its variant in column P.
                    Dim I As Integer = 0
                    If Schlag.Leguminosenanteil > 20 Then
                        I = 3
                    ElseIf Schlag.Leguminosenanteil > 10 Then
                        I = 2
                    ElseIf Schlag.Leguminosenanteil >= 5 Then
                        I = 1
                    End If
                    Me.wsAcker.Range("P" & Me.iZeile).Value = KI.SchwellenListe(I)
                Else
                    Me.wsAcker.Range("P" & Me.iZeile).Value = KI.Name
                End If

                Dim Kultur As Kulturen.Kultur = Schlag.Hauptkultur
                If Satz IsNot Nothing Then Kultur = Satz.Kultur
                ' A yield from the yield model wins; otherwise grassland uses the plot yield (R)
                ' and arable land falls back through Satz yield, Satz culture yield and plot yield
                ' (Q).
                Dim Ertrag As Double = Me.ErtragsModell.GetKulturErtag(Kultur)
                If KI.DauerGL Then
                    If Ertrag > 0 Then
                        Me.wsAcker.Range("R" & Me.iZeile).Value = Ertrag
                    Else
                        Me.wsAcker.Range("R" & Me.iZeile).Value = Schlag.Ertrag
                    End If
                Else
                    If Ertrag > 0 Then
                        Me.wsAcker.Range("Q" & Me.iZeile).Value = Ertrag
                    Else
                        If Satz IsNot Nothing Then
                            If Satz.Ertrag > 0 Then
                                Me.wsAcker.Range("Q" & Me.iZeile).Value = Satz.Ertrag
                            Else
                                Me.wsAcker.Range("Q" & Me.iZeile).Value = Satz.Kultur.Ertrag
                            End If
                        Else
                            Me.wsAcker.Range("Q" & Me.iZeile).Value = Schlag.Ertrag
                        End If
                    End If

                    ' Only non-grassland cultures are marked as arable.
                    Me.BErg.IstAcker = True
                End If

                If KI.Futterbau Then
                    ' Futterbau cultures get -1 as NMin and no Nmin or straw entry.
                    Me.BErg.NMin = -1
                Else
                    If Schlag.AktuellerNmin IsNot Nothing Then
                        Dim Nmin As Double
                        ' A stored total Nmin wins; otherwise the three soil layers 0–30, 30–60
                        ' and 60–90 are added, e.g. 20 + 15 + 10 = 45.
                        If Schlag.AktuellerNmin.NminWert IsNot Nothing Then
                            Nmin = Schlag.AktuellerNmin.NminWert.Value
                        Else
                            Nmin = Schlag.AktuellerNmin.N0030 + Schlag.AktuellerNmin.N3060 + Schlag.AktuellerNmin.N6090
                        End If
                        Me.wsAcker.Range("S" & Me.iZeile).Value = Nmin
                        Me.BErg.NMin = CInt(Nmin)
                    Else
                        Me.BErg.Details.Add(New BerechnungErgebnis.Detailwert(Me.BErg) With {.DetailTyp = BerechnungErgebnis.Detailwert.DetailTypen.Fehler,
                                .Kategorie = BerechnungErgebnis.Detailwert.Kategorien.Nmin, .Info = "Kein N-min Wert vorhanden!"})
                        Me.wsAcker.Range("S" & Me.iZeile).Value = 0
                    End If
                    If Schlag.StrohBergen Then
                        Me.wsAcker.Range("T" & Me.iZeile).Value = "ja"
                    Else
                        Me.wsAcker.Range("T" & Me.iZeile).Value = "nein"
                    End If
                End If

                ' The N sheet lists the same plot one row higher than the area sheet; the value is
                ' taken only when numeric and is read after this row's inputs have been written.
                If IsNumeric(Me.wsNBed.Range("Q" & Me.iZeile - 1).Value) Then Me.BErg.NBed = CInt(Me.wsNBed.Range("Q" & Me.iZeile - 1).Value)

                ' Nitrate areas get 80 % of the requirement, e.g. 185 becomes 148.
                If Schlag.Nitratgebiet Then
                    Me.BErg.NBedRed = CType(Me.BErg.NBed * 0.8, Integer?)
                Else
                    Me.BErg.NBedRed = Me.BErg.NBed
                End If

                ' The P sheet is offset by three rows against the area sheet.
                Me.BErg.PBed = CInt(Me.wsPBed.Range("L" & Me.iZeile - 3).Value)
                Me.BErg.AbfuhrP = CInt(Me.wsPBed.Range("J" & Me.iZeile - 3).Value)
            End If


        End Sub

        ''' <summary>
        ''' Alphabet used by CalcSpalte to turn letters into indices and back.
        ''' </summary>
        Dim ABC As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"

        ''' <summary>
        ''' Reads the semicolon-separated culture table into KulturListe; every line needs at least
        ''' six fields.
        ''' </summary>
        Private Sub Listen()
            Dim i As Integer = 0
            ' The file is read as UTF-8 so the umlauts in culture names are kept.
            Dim sR As New System.IO.StreamReader(System.IO.Path.Combine(Environment.CurrentDirectory, "Duengebedarf", Me.DateiPfad), System.Text.Encoding.UTF8)
            Dim sZ As String
            Dim KI As KulturBY = Nothing
            Dim sL() As String
            Do
                i += 1
                sZ = sR.ReadLine
                If Not IsNothing(sZ) Then
                    sL = sZ.Split(";"c)
                    ' A numeric field 5 starts a new culture; other lines are threshold variants
                    ' of the preceding culture.
                    If IsNumeric(sL(5)) Then
                        ' Field 3 "X" marks Futterbau, and any text in field 4 marks permanent
                        ' grassland.
                        Dim Fu As Boolean = sL(3) = "X"
                        Dim DaGl As Boolean = Not String.IsNullOrWhiteSpace(sL(4))
                        KI = New KulturBY With {.Name = sL(2), .PFCode = CInt(sL(5)), .Futterbau = Fu, .DauerGL = DaGl}
                        ' A grassland culture's threshold list starts with its own name, which is
                        ' index 0 in SchlagEintragen.
                        If DaGl Then
                            KI.SchwellenListe = New List(Of String)
                            KI.SchwellenListe.Add(sL(2))
                        End If
                        ' Fields 5 to 10 hold culture codes that all map to this culture; reading
                        ' stops at the first non-numeric field, and for a repeated code the first
                        ' mapping is kept.
                        If Not Me.KulturListe.ContainsKey(CInt(sL(5))) Then Me.KulturListe.Add(CInt(sL(5)), KI)
                        For j As Integer = 5 To 10
                            If IsNumeric(sL(j)) Then
                                If Not Me.KulturListe.ContainsKey(CInt(sL(j))) Then
                                    Me.KulturListe.Add(CInt(sL(j)), KI)
                                Else
                                    Debug.WriteLine("Kultur " & sL(j))
                                End If

                            Else
                                Exit For
                            End If
                        Next
                    Else
                        ' A continuation line with text in field 4 adds its name as the next
                        ' threshold variant, so it must follow a grassland culture line.
                        If Not String.IsNullOrEmpty(sL(4)) Then
                            KI.SchwellenListe.Add(sL(2))
                        End If
                    End If
                End If
            Loop While Not IsNothing(sZ)
            sR.Dispose()
        End Sub

        ''' <summary>
        ''' One culture row of the CSV table; grassland cultures carry their threshold variants in
        ''' SchwellenListe.
        ''' </summary>
        Public Class KulturBY
            Public Property PFCode As Integer
            Public Property Name As String
            Public Property Futterbau As Boolean
            Public Property SchwellenListe As List(Of String)
            Public Property DauerGL As Boolean
        End Class

        ''' <summary>
        ''' Writes unbooked organic fertilizer plans for the entered plots to the year's organic
        ''' sheet, one four-column block per detail of a numbered fertilizer, in date order.
        ''' </summary>
        Private Sub WDeintragen()
            Dim Schlaege = Me.SchlagZeilen.Keys.ToList

            ' Only shown, not yet booked assignments of entered plots count; grouping by
            ' Sammelbuchung joins all plots of one booking into one block.
            Dim m = From B In DModell.Buchungen.BuchungsZuordnungen.BuchungsZuordnungsListe.Values Where
                                                B.Sammelbuchung.Anzeigen AndAlso B.Sammelbuchung.Status < BuchungsStatus.gebucht AndAlso Schlaege.Contains(B.Schlag)
                    Order By B.Sammelbuchung.FirstDate Group B By B.Sammelbuchung Into Group

            Dim WWS As Object

            WWS = Me.xWB.Sheets("org. Düngung " & Me.RefJahr)

            ' Each call restarts at column L, so the blocks are rebuilt from the first booking
            ' every time.
            Dim strC As String = "L"

            For Each SB In m
                Dim WDVorhanden As Boolean = False

                ' Any assignment to a catch crop skips the whole booking, including details
                ' already written.
                For Each Det In SB.Sammelbuchung.Details
                    Dim WdD = TryCast(Det, WdDetail)
                    If WdD IsNot Nothing AndAlso Me.WDünger.ContainsKey(CType(WdD.Mittel, WirtschaftsDuenger)) Then
                        For Each Zu In SB.Sammelbuchung.Zuordnungen
                            If Zu.ZuZwischenfrucht Then WDVorhanden = True
                        Next
                        If WDVorhanden Then Exit For

                        For Each Zu In SB.Sammelbuchung.Zuordnungen
                            If Zu.ZuZwischenfrucht Then
                                WDVorhanden = True
                                Exit For
                            End If
                            If Me.SchlagZeilen.ContainsKey(Zu.Schlag) Then
                                ' The amount is divided by 1000 and scaled by the assignment
                                ' factor, e.g. 20000 with factor 0.5 gives 10.
                                WWS.Range(strC & Me.SchlagZeilen(Zu.Schlag)).Value = WdD.GrundMenge / 1000 * Zu.Faktor
                                ' Rows 6, 8, 10 and 11 are block headers; row 10 marks catch or
                                ' second crops.
                                If Zu.Schlag.NutzNummer > 1 Then WWS.Range(strC & "10").Value = "Zwisch./Zweitfr."
                            End If
                        Next

                        If WDVorhanden Then Exit For

                        ' The date goes into row 6 of the block.
                        WWS.Range(strC & "6").Value = SB.Sammelbuchung.FirstDate

                        ' Only fertilizers among the ten numbered in Rechnen reach this point.
                        WWS.Range(strC & "8").Value = "*" & Me.WDünger(CType(WdD.Mittel, WirtschaftsDuenger)) & " " & WdD.Mittel.Name

                        ' Previous-year bookings are labeled as autumn fertilization; this
                        ' overwrites the catch-crop label in row 10.
                        If SB.Sammelbuchung.FirstDate.Year < DModell.AktuellesJahr Then
                            WWS.Range(strC & "10").Value = "HF im Herbst"
                        End If

                        If SB.Sammelbuchung.Status = BuchungsStatus.Gebucht Then WWS.Range(strC & "11").Value = "Dokumentation"

                        ' Each block is four columns wide: L, P, T, X, AB and so on.
                        strC = CalcSpalte(strC, 4)
                    End If
                Next
            Next

        End Sub

        ''' <summary>
        ''' Writes booked mineral fertilizations of the entered plots to the year's mineral sheet,
        ''' one three-column block per detail of a numbered fertilizer, starting at column H.
        ''' </summary>
        Private Sub MDeintragen()
            Dim Schlaege = Me.SchlagZeilen.Keys.ToList

            ' Unlike the organic sheet, only booked assignments count here.
            Dim PZ = From B In DModell.Buchungen.BuchungsZuordnungen.BuchungsZuordnungsListe.Values Where
                                                B.Sammelbuchung.Anzeigen AndAlso B.Sammelbuchung.Status = BuchungsStatus.Gebucht AndAlso Schlaege.Contains(B.Schlag)
                    Order By B.Sammelbuchung.FirstDate Group B By B.Sammelbuchung Into Group

            Dim WWS As Object

            WWS = Me.xWB.Sheets("min. Düngung " & Me.RefJahr)

            Dim strC As String = "H"

            For Each Paz In PZ
                For Each Det In Paz.Sammelbuchung.Details
                    Dim MDet = TryCast(Det, MdDetail)
                    ' Details of mineral fertilizers without a number get no block.
                    If MDet IsNot Nothing AndAlso Me.MDBy.ContainsKey(CType(MDet.Mittel, MineralDuenger)) Then
                        WWS.Range(strC & "5").Value = Paz.Sammelbuchung.FirstDate
                        WWS.Range(strC & "7").Value = "*" & Me.MDBy(CType(MDet.Mittel, MineralDuenger)) & " " & MDet.Mittel.Name
                        If Paz.Sammelbuchung.FirstDate.Year < DModell.AktuellesJahr Then
                            WWS.Range(strC & "9").Value = "HF im Herbst"
                        End If

                        For Each Zu In Paz.Sammelbuchung.Zuordnungen
                            If Me.SchlagZeilen.ContainsKey(Zu.Schlag) Then
                                ' The mineral sheet lists plots one row above the area sheet; the
                                ' amount is divided by 100 and scaled by the factor, e.g. 250 with
                                ' factor 1 gives 2.5.
                                WWS.Range(strC & Me.SchlagZeilen(Zu.Schlag) - 1).Value = MDet.GrundMenge / 100 * Zu.Faktor
                                If Zu.Schlag.NutzNummer > 1 Then WWS.Range(strC & "9").Value = "Zwisch./Zweitfr."
                            End If
                        Next
                        ' Each block is three columns wide: H, K, N and so on.
                        strC = CalcSpalte(strC, 3)

                    End If
                Next
            Next

        End Sub

        ''' <summary>
        ''' Advances a column name by Weiter letters, carrying into a leading letter; e.g. "L" + 4
        ''' gives "P" and "X" + 4 gives "AB".
        ''' </summary>
        Private Function CalcSpalte(Spalte As String, Weiter As Integer) As String
            Dim sa As String = ""
            Dim sb As String
            ' Only the first two characters are read; the second is the letter being advanced.
            If Spalte.Length > 1 Then
                sa = Spalte.Substring(0, 1)
                sb = Spalte.Substring(1, 1)
            Else
                sb = Spalte
            End If

            Dim Schn As Integer

            ' A single wrap is handled, so Weiter must stay below 26.
            Schn = ABC.IndexOf(sb)
            Schn += Weiter
            ' On wrap the leading letter moves one step, e.g. "AZ" + 3 gives "BC"; after "D" it
            ' stays unchanged.
            If Schn > ABC.Length - 1 Then
                Schn -= ABC.Length
                If sa = "" Then
                    sa = "A"
                ElseIf sa = "A" Then
                    sa = "B"
                ElseIf sa = "B" Then
                    sa = "C"
                ElseIf sa = "C" Then
                    sa = "D"
                End If
            End If
            sb = ABC.Substring(Schn, 1)
            Return sa & sb
        End Function

        ''' <summary>
        ''' Plot to row record created alongside SchlagZeilen for each accepted plot.
        ''' </summary>
        Dim SchlagZeile As New Dictionary(Of Schlaege.Schlag, SInfo)

        Public Class SInfo
            Public Property Zeile As Integer
            Public Property IstFutterbau As Boolean
            Public Property HatZF As Boolean
        End Class

        Public Class WeideDung
            Public Property Schlag As Integer
            Public Property NMenge As Double
            Public Property PMenge As Double
        End Class

    End Class
End Namespace
