' Works out fertiliser requirements (nitrogen, phosphorus, potassium) for a field by filling rows
' of an Excel workbook and reading back the figures its formulas produce. On the first call to
' Rechnen, Listen loads a crop table from a CSV file into KulturListe and sets the starting row
' for each sheet, and then Excel is started and the workbook opened. After that, each field moves
' through the same steps. Its crop chooses a group (AL, GL or SK), and with the nitrate flag this
' gives a sheet key. The input goes to the "N…" sheet of that key. Soil test data goes to the
' matching "P…" sheet. The results are copied into a BerechnungErgebnis.
Imports System.IO
Imports System.Text
Imports Datenmodel
Imports Datenmodel.Buchen
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.Schlaege

Namespace Duengebedarf
    ''' <summary>
    ''' Fills the sheets one field per row. The row cursors in SheetListe and the open workbook
    ''' persist across calls, so every field computed by one instance takes the next free row on its
    ''' sheet.
    ''' </summary>
    Public Class BedarfHE
        Inherits DuengebedarfMaster

#Region "Properties"

        ''' <summary>
        ''' Late-bound COM references to Excel, the opened workbook and the sheet currently written
        ''' to. xSheet is reassigned several times within one calculation, first to the N sheet and
        ''' then to the P sheet.
        ''' </summary>
        Private Excel As Object
        Private xWB As Object
        Private xSheet As Object

        ''' <summary>
        ''' Row of the current field on both the N sheet and the P sheet, taken from SheetListe
        ''' before that entry is advanced.
        ''' </summary>
        Private Zeile As Integer
        ''' <summary>
        ''' Incremented once per Rechnen call, whether or not the crop can be computed.
        ''' </summary>
        Private Aktuell As Integer
        Private Gesamt As Integer


        ''' <summary>
        ''' Kulturen Liste analog zu Datenbank in Excel
        ''' Key bildet AltID, das muss ja nachher beim Rechner auch sein
        ''' </summary>
        Private KulturListe As New Dictionary(Of Integer, HEKultur)
        ''' <summary>
        ''' Sheet liste, mit Key N von PF Beseha und bei Wert die letzte Zeile
        ''' </summary>
        Private SheetListe As New Dictionary(Of String, Integer)

#End Region

        ''' <summary>
        ''' Runs this model's own Rechnen first and then the base class handling for the same field
        ''' and optional set.
        ''' </summary>
        Public Overrides Sub EinzelRechnung(value As Datenmodel.GrundDaten.Schlaege.Schlag, Optional Satz As Datenmodel.GrundDaten.Saetze.Satz = Nothing)
            Rechnen(value, Satz)
            MyBase.EinzelRechnung(value, Satz)
        End Sub

        ''' <summary>
        ''' Bare file name only. Listen combines it with the working directory and the Duengebedarf
        ''' folder.
        ''' </summary>
        Public Overrides ReadOnly Property DateiPfad As String
            Get
                Return "KulturenHE.csv"
            End Get
        End Property

        ''' <summary>
        ''' 3186/2018 (11/2015)
        ''' Düngeverordnung
        ''' </summary>
        Protected Friend Overrides Sub Rechnen(Schlag As Datenmodel.GrundDaten.Schlaege.Schlag, Optional Satz As Datenmodel.GrundDaten.Saetze.Satz = Nothing)
            ' Lazy one-time setup. Listen uses Add on SheetListe and KulturListe, which throws on
            ' a repeated key, so it must run only while Excel is still Nothing.
            If Excel Is Nothing Then
                OnFortschritt("Excel laden", -1, -1)
                Listen()
                'Excel laden
                Excel = CreateObject("Excel.Application")
                ' The Excel window is shown to the user.
                Excel.Visible = True
                ' The third argument of Workbooks.Open is ReadOnly, so values written into cells
                ' only steer the workbook's formulas in memory and are not saved back to the file.
                xWB = Excel.Workbooks.Open(Environment.CurrentDirectory & "\Duengebedarf\LLH_DBEv4.xls", , True)
            End If
            ' The result is added to Ergebnis.Ergebnisse before it is known whether the crop can
            ' be computed, so crops that cannot be computed still appear there with only an error
            ' detail.
            Dim Erg As New BerechnungErgebnis(Ergebnis, Schlag) With {.Datum = Now, .Modell = DuengungsModelle.HE, .RoteZone = Schlag.Nitratgebiet}
            Erg.Satz = Satz
            Ergebnis.Ergebnisse.Add(Erg)


            Aktuell += 1
            ' A given set (Satz) overrides the field's main crop. Its crop id is used to look up
            ' the KulturListe row.
            Dim KID As Integer = Schlag.Hauptkultur.AltId
            If Not Satz Is Nothing Then KID = Satz.Kultur.AltId
            'passende Kultur kann gerechnet werden
            If KulturListe.ContainsKey(KID) AndAlso KulturListe(KID).Gruppe <> "VF" Then
                ' Crops in group "VF" and ids missing from the CSV both go to the error branch at
                ' the end.
                Dim Kult As HEKultur = KulturListe(KID)
                ' The key addresses the sheet and its row cursor. For example, group AL in a
                ' nitrate area gives "-Bedarf AL §13a", so the N sheet is "N-Bedarf AL §13a" and
                ' the P sheet is "P-Bedarf AL §13a".
                Dim Key As String = "-Bedarf " & Kult.Gruppe
                If Schlag.Nitratgebiet Then
                    Key &= " §13a"
                    Erg.RoteZone = True
                End If
                ' The first field for a key gets row 8, the next gets row 9, and so on. Rows are
                ' never reset while the instance lives.
                Zeile = SheetListe(Key)
                SheetListe(Key) += 1
                ' The nitrate-area SK N sheet is named with a hyphen ("N-Bedarf-SK") instead of a
                ' space. All other N sheets are "N" followed by the key.
                If Key = "-Bedarf SK §13a" Then
                    xSheet = xWB.Sheets("N-Bedarf-SK §13a")
                Else
                    xSheet = xWB.Sheets("N" & Key)
                End If
                ' Assigning to Range without .Value relies on the late-bound default property, so
                ' these lines write the cell values.
                xSheet.Range("B" & Zeile) = Schlag.Name      'Schlagname
                xSheet.Range("C" & Zeile) = Schlag.Flaeche    'Schlagfläche
                xSheet.Range("D" & Zeile) = Kult.Name      'Kulturart


                ' Each group has its own column layout. The same quantity goes to different
                ' columns per group, for example Nmin goes to J for AL and to M for SK.
                Select Case Kult.Gruppe
                    Case "AL"

                        ' Any exception ends only this group's block. ErgebnisSpeichern after the
                        ' Select still runs, so a partly filled result is saved.
                        Try
                            Dim EV As Double
                            If Satz Is Nothing Then
                                EV = ErtragsModell.GetKulturErtag(Schlag.Hauptkultur)
                            Else
                                EV = ErtragsModell.GetKulturErtag(Satz.Kultur)
                            End If

                            ' Yield falls back in three steps: the yield model's value if
                            ' positive, then the set's yield, then the field's yield.
                            If EV > 0 Then
                                xSheet.Range("G" & Zeile).Value = EV                     'Ertragsmittelwert
                            ElseIf Not Satz Is Nothing Then
                                xSheet.Range("G" & Zeile).Value = Satz.Ertrag
                            Else
                                xSheet.Range("G" & Zeile).Value = Schlag.Ertrag
                            End If

                            ' With no Nmin record an error detail is added and column J keeps
                            ' whatever the sheet has there.
                            Dim NminD As NminDetail = Schlag.AktuellerNmin
                            If NminD Is Nothing Then
                                Erg.Details.Add(New BerechnungErgebnis.Detailwert(Erg) With {.DetailTyp = BerechnungErgebnis.Detailwert.DetailTypen.Fehler, .Kategorie = BerechnungErgebnis.Detailwert.Kategorien.Nmin, .Info = "Kein N-min Wert vorhanden!"})
                            ElseIf NminD.Nmin Is Nothing Then
                                ' When no total is given, the three depth layers are added up. For
                                ' example, 20 + 15 + 10 gives 45. The Int16 sum throws above
                                ' 32767, and the Try catches that.
                                Dim Summe As Int16 = NminD.N0030
                                Summe += NminD.N3060
                                Summe += NminD.N6090
                                xSheet.Range("J" & Zeile).value = Summe
                                Erg.NMin = Summe
                            Else
                                xSheet.Range("J" & Zeile).value = NminD.Nmin                'N Mineralisation
                                Erg.NMin = NminD.Nmin
                            End If

                            ' Only humus contents above 4 write a marker. Otherwise the sheet's
                            ' own default for that cell stays.
                            If Schlag.Humusgehalt > 4 Then
                                xSheet.Range("K" & Zeile) = "ab 4 %"
                            End If

                            ' Each known catch-crop type writes the exact list text the workbook
                            ' expects into column P. Any other value leaves the cell untouched.
                            Dim ZFANbau As Boolean = True
                            Select Case Schlag.ZwischenfruchtAnbau
                                Case ZwischenfruchtAnbau.Leguminose_abgefroren
                                    xSheet.Range("P" & Zeile) = "Leguminose - abgefroren"
                                Case ZwischenfruchtAnbau.Leguminose_eingearbeitet_Frühjahr
                                    xSheet.Range("P" & Zeile) = "Leguminose Frühjahr-eingearb. "
                                Case ZwischenfruchtAnbau.Leguminose_mit_Nutzung
                                    xSheet.Range("P" & Zeile) = "Futterleguminose"
                                Case ZwischenfruchtAnbau.Legumionse_eingearbeitet_Herbst
                                    xSheet.Range("P" & Zeile) = "Leguminose Herbst-eingearb. "
                                Case ZwischenfruchtAnbau.NichtLegu_abgefroren
                                    xSheet.Range("P" & Zeile) = "Nichtleguminose abgefroren"
                                Case ZwischenfruchtAnbau.NichtLegu_eingearbeitet_Frühjahr
                                    xSheet.Range("P" & Zeile) = "Nichtlegumin. Frühjahr-eingearb. "
                                Case ZwischenfruchtAnbau.NichtLegu_eingearbeitet_Herbst
                                    xSheet.Range("P" & Zeile) = "Nichtlegumin. Herbst-eingearb. "
                                Case ZwischenfruchtAnbau.NichtLegu_mit_Nutzung
                                    xSheet.Range("P" & Zeile) = "Futter-Nichtleguminose"
                                Case Else
                                    ZFANbau = False
                            End Select

                            ' The preceding crop's Vorfrucht text from the CSV is written only
                            ' when its id is in KulturListe. Unlike SK, no hint is added
                            ' otherwise.
                            If KulturListe.ContainsKey(Schlag.Vorkultur.AltId) Then
                                xSheet.Range("R" & Zeile) = KulturListe(Schlag.Vorkultur.AltId).Vorfrucht   'Vorfrucht
                            End If

                            'N Menge
                            Dim NMengen As List(Of Integer) = NMenge(Schlag)
                            ' Index 0 comes from slurry and mineral fertiliser, and index 1 from
                            ' compost (see NMenge). Zero values are not written, so the sheet's
                            ' existing content stays.
                            If NMengen(0) <> 0 Then xSheet.Range("M" & Zeile) = NMengen(0)
                            If NMengen(1) <> 0 Then xSheet.Range("N" & Zeile) = NMengen(1)


                            'N Bedarf anpassen
                            Dim AktuellerBedarf As Integer = CInt(xSheet.Range("T" & Zeile).Value)
                            ' Column T holds the requirement the workbook computed from the inputs
                            ' above. Only values between 1 and 999 are taken. For example, 180
                            ' gives NBed 180 and NBedRed 144 (80 %).
                            If AktuellerBedarf > 0 And AktuellerBedarf < 1000 Then
                                Erg.NBedRed = AktuellerBedarf * 0.8
                                Erg.NBed = AktuellerBedarf
                            End If


                            ' From here on, all writes and reads go to the P sheet. On it, the AL
                            ' and SK layouts sit two rows below the N-sheet row number.
                            Dim BU As Schlag.BUWert = Schlag.BUwerte
                            ' Without soil test data only a hint is recorded, and the P and K
                            ' content cells are left as the sheet has them.
                            xSheet = xWB.Sheets("P" & Key)
                            If BU Is Nothing Then
                                Erg.Details.Add(New BerechnungErgebnis.Detailwert(Erg) With {.DetailTyp = BerechnungErgebnis.Detailwert.DetailTypen.Hinweis, .Kategorie = BerechnungErgebnis.Detailwert.Kategorien.Bodenuntersuchung, .Info = "Kein Bodenuntersuchung vorhanden!", .Hinweis = "Es wurde Versorgungsstufe C angenommen"})
                            Else
                                xSheet.Range("P" & Zeile + 2) = BU.Datum
                                xSheet.Range("R" & Zeile + 2) = BU.PGehalt
                                xSheet.Range("T" & Zeile + 2) = BU.KGehalt
                            End If

                            ' The supply class is chosen from the soil type id: lS and S give "I",
                            ' lT and T give "III", and every other id gives "II".
                            Select Case Schlag.Bodenart.Id
                                Case "lS", "S"
                                    xSheet.Range("Q" & Zeile + 2) = "I" 'VersorgungsStufe    sandig, normal, toniger
                                Case "lT", "T"
                                    xSheet.Range("Q" & Zeile + 2) = "III" 'VersorgungsStufe    sandig, normal, toniger
                                Case Else
                                    xSheet.Range("Q" & Zeile + 2) = "II" 'VersorgungsStufe    sandig, normal, toniger
                            End Select

                            ' P and K requirement and removal are read back after all inputs on
                            ' this sheet are written, so the workbook's formulas include them.
                            Erg.PBed = xSheet.Range("V" & Zeile + 2).Value
                            Erg.AbfuhrP = xSheet.Range("F" & Zeile + 2).value

                            Erg.KBed = xSheet.Range("Z" & Zeile + 2).Value
                            Erg.AbfuhrK = xSheet.Range("G" & Zeile + 2).value

                        Catch ex As Exception
                            ' Reports the exception without stopping the run. The other arguments
                            ' are passed unchanged to FehlerWindow.
                            FehlerWindow(ex, "Datenverwaltung -> BedarfHE -> Rechnen (AL)", 97, False, Nothing)
                        End Try

                    ' Grassland sets NMin to -1 instead of reading a soil Nmin value. Its yield
                    ' always comes from the field's main crop, even when a set is given.
                    Case "GL"
                        Try
                            'N Bedarf ist hinfällig
                            Erg.NMin = -1

                            Dim EV As Double
                            EV = ErtragsModell.GetKulturErtag(Schlag.Hauptkultur)
                            If EV > 0 Then
                                xSheet.Range("H" & Zeile).Value = EV                 'Ertragsmittelwert
                            Else
                                xSheet.Range("H" & Zeile).Value = Schlag.Ertrag
                            End If
                            xSheet.Range("I" & Zeile).Value = xSheet.Range("F" & Zeile).Value    'Nutzungstypen


                            'N Menge
                            Dim NMengen As List(Of Integer) = NMenge(Schlag)
                            ' Only the slurry and mineral share (index 0) is written for
                            ' grassland.
                            If NMengen(0) <> 0 Then xSheet.Range("M" & Zeile) = NMengen(0)

                            'N Bedarf
                            If Kult.Name.Contains("Dauergrünland") OrElse Kult.Name.ToLower.Contains("weide") Then
                                Dim Kultur As String
                                ' The first matching Case wins, so a humus content of exactly 8
                                ' gives "Grünland bis 8 %" and exactly 15 gives "Grünland 8 bis 15
                                ' %". Values above 30 give the bog-soil entry.
                                Select Case Schlag.Humusgehalt
                                    Case 0 To 8
                                        Kultur = "Grünland bis 8 %"
                                    Case 8 To 15
                                        Kultur = "Grünland 8 bis 15 %"
                                    Case 15 To 30
                                        Kultur = "Grünland 15 bis 30 %"
                                    Case Else
                                        Kultur = "Grünland Hochmoor"
                                End Select
                                xSheet.Range("K" & Zeile) = Kultur              'Kultur
                                Dim Leg As String
                                ' Legume share bands. 20 falls into the "10 bis 20" band because
                                ' that Case comes first, and values above 80 select the pure-stand
                                ' text.
                                Select Case Schlag.Leguminosenanteil
                                    Case 0 To 4
                                        Leg = "keine Leguminose"
                                    Case 5 To 10
                                        Leg = "5 bis 10 % Legum."
                                    Case 11 To 20
                                        Leg = "10 bis 20 % Legum."
                                    Case 20 To 80
                                        Leg = "mehr als 20 % Legum."
                                    Case Else
                                        Leg = "Rotklee und  Luzerne Reinkultur"
                                End Select
                                xSheet.Range("N" & Zeile) = Leg                 'Leguminosenanteil
                            Else
                                ' Non-permanent grassland crops are entered as arable forage with
                                ' a humus band, and then a crop-specific value goes into column P.
                                If Schlag.Humusgehalt > 4 Then
                                    xSheet.Range("K" & Zeile) = "Ackerland ab 4 % Humus"
                                Else
                                    xSheet.Range("K" & Zeile) = "Ackerland bis 4 % Humus"
                                End If

                                ' These ids are checked against the field's main crop, not against
                                ' a set's crop. Id 44 and ids not listed leave column P unchanged.
                                Select Case Schlag.Hauptkultur.AltId
                                    Case 42, 46
                                        xSheet.Range("P" & Zeile) = 50
                                    Case 43, 47
                                        xSheet.Range("P" & Zeile) = 70
                                    Case 45, 48
                                        xSheet.Range("P" & Zeile) = "Reinbestand "
                                    Case 44
                                        'kann nicht gerechnet werden
                                    Case 280, 281
                                        xSheet.Range("P" & Zeile) = 30
                                End Select
                            End If

                            ' Column R is the requirement computed by the grassland sheet. The
                            ' reduced value is 80 % of it, for example 250 gives 200.
                            Erg.NBed = xSheet.Range("R" & Zeile).Value   'Bedarf
                            Erg.NBedRed = xSheet.Range("R" & Zeile).Value * 0.8

                            ' The grassland P sheet layout is offset by one row, not two, so the
                            ' soil and result cells below use Zeile + 1.
                            xSheet = xWB.Sheets("P" & Key)

                            Dim BU As Schlag.BUWert = Schlag.BUwerte
                            If BU Is Nothing Then
                                Erg.Details.Add(New BerechnungErgebnis.Detailwert(Erg) With {.DetailTyp = BerechnungErgebnis.Detailwert.DetailTypen.Hinweis, .Kategorie = BerechnungErgebnis.Detailwert.Kategorien.Bodenuntersuchung, .Info = "Kein Bodenuntersuchung vorhanden!", .Hinweis = "Es wurde Versorgungsstufe C angenommen"})
                            Else
                                xSheet.Range("H" & Zeile + 1) = BU.Datum
                                xSheet.Range("J" & Zeile + 1) = BU.PGehalt
                                xSheet.Range("L" & Zeile + 1) = BU.KGehalt
                            End If

                            ' CInt rounds the sheet results to whole numbers for the result
                            ' object.
                            Erg.PBed = CInt(xSheet.Range("N" & Zeile + 1).Value)
                            Erg.AbfuhrP = CInt(xSheet.Range("F" & Zeile + 1).Value)

                            Erg.KBed = CInt(xSheet.Range("R" & Zeile + 1).Value)
                            Erg.AbfuhrK = CInt(xSheet.Range("G" & Zeile + 1).Value)

                        Catch ex As Exception
                            FehlerWindow(ex, "Datenverwaltung -> BedarfHE -> Rechnen (GL)", 98, False, Nothing)
                        End Try
                    ' Vegetables follow the arable steps but with other columns. There is one
                    ' extra yield fallback and separate handling of the preceding crop.
                    Case "SK"

                        Try


                            ' Unlike AL and GL, here a set yield of 0 falls back to the set crop's
                            ' own default yield.
                            Dim EV As Double
                            If Satz Is Nothing Then
                                EV = ErtragsModell.GetKulturErtag(Schlag.Hauptkultur)
                            Else
                                EV = ErtragsModell.GetKulturErtag(Satz.Kultur)
                            End If
                            ' For example, a model yield of 0, a given set and a set yield of 0
                            ' write Satz.Kultur.Ertrag to column G.
                            If EV > 0 Then
                                xSheet.Range("G" & Zeile).Value = EV                   'Ertragsmittelwert
                            ElseIf Not Satz Is Nothing Then
                                If Satz.Ertrag = 0 Then
                                    xSheet.Range("G" & Zeile).Value = Satz.Kultur.Ertrag
                                Else
                                    xSheet.Range("G" & Zeile).Value = Satz.Ertrag
                                End If
                            Else
                                xSheet.Range("G" & Zeile).Value = Schlag.Ertrag
                            End If


                            ' Same Nmin handling as AL, but the value goes to column M.
                            Dim NminD As NminDetail = Schlag.AktuellerNmin
                            If NminD Is Nothing Then
                                Erg.Details.Add(New BerechnungErgebnis.Detailwert(Erg) With {.DetailTyp = BerechnungErgebnis.Detailwert.DetailTypen.Fehler, .Kategorie = BerechnungErgebnis.Detailwert.Kategorien.Nmin, .Info = "Kein N-min Wert vorhanden!"})
                            ElseIf NminD.Nmin Is Nothing Then
                                Dim Summe As Int16 = NminD.N0030
                                Summe += NminD.N3060
                                Summe += NminD.N6090
                                xSheet.Range("M" & Zeile).value = Summe
                                Erg.NMin = Summe
                            Else
                                xSheet.Range("M" & Zeile).value = NminD.Nmin                'N Mineralisation
                                Erg.NMin = NminD.Nmin
                            End If

                            ' Humus marker in column N. Contents of 4 or less leave the cell as
                            ' the sheet has it.
                            If Schlag.Humusgehalt > 4 Then
                                xSheet.Range("N" & Zeile) = "ab 4 %"
                            End If

                            'N Menge
                            Dim NMengen As List(Of Integer) = NMenge(Schlag)
                            ' Both fertiliser shares are written for vegetables, into P and Q.
                            If NMengen(0) <> 0 Then xSheet.Range("P" & Zeile) = NMengen(0)

                            If NMengen(1) <> 0 Then xSheet.Range("Q" & Zeile) = NMengen(1)

                            ' When the field has a use number and its previous set's main crop is
                            ' in category "G", that crop's name goes into V. The residue and
                            ' late-application flags are also written. Otherwise the catch crop
                            ' and the preceding crop are filled in as for arable land.
                            If Schlag.NutzNummer > 0 AndAlso Not Schlag.Vorschlag Is Nothing AndAlso Schlag.Vorschlag.Hauptkultur.Kulturgruppe.KulturKategorie.Key = "G" Then
                                'Vorfrucht schreiben
                                If KulturListe.ContainsKey(Schlag.Vorschlag.Hauptkultur.AltId) Then
                                    xSheet.Range("V" & Zeile) = KulturListe(Schlag.Vorschlag.Hauptkultur.AltId).Name
                                Else
                                    Erg.Details.Add(New BerechnungErgebnis.Detailwert(Erg) With {.DetailTyp = BerechnungErgebnis.Detailwert.DetailTypen.Hinweis, .Kategorie = BerechnungErgebnis.Detailwert.Kategorien.Vorkultur, .Info = "Vorkultur nicht ermittelbar."})
                                End If
                                'Ernterest/verwehung
                                If Schlag.ErnterestVKweg Then xSheet.Range("X" & Zeile) = "ja"
                                'Gabe nach dem 15.10
                                If Not Schlag.NminSpaet Then xSheet.Range("Z" & Zeile) = "nein"
                            Else
                                'ZwischenfruchtAnbau ermitteln
                                Select Case Schlag.ZwischenfruchtAnbau
                                    ' The same catch-crop texts as AL, but written to column T.
                                    Case ZwischenfruchtAnbau.Leguminose_abgefroren
                                        xSheet.Range("T" & Zeile) = "Leguminose - abgefroren"
                                    Case ZwischenfruchtAnbau.Leguminose_eingearbeitet_Frühjahr
                                        xSheet.Range("T" & Zeile) = "Leguminose Frühjahr-eingearb. "
                                    Case ZwischenfruchtAnbau.Leguminose_mit_Nutzung
                                        xSheet.Range("T" & Zeile) = "Futterleguminose"
                                    Case ZwischenfruchtAnbau.Legumionse_eingearbeitet_Herbst
                                        xSheet.Range("T" & Zeile) = "Leguminose Herbst-eingearb. "
                                    Case ZwischenfruchtAnbau.NichtLegu_abgefroren
                                        xSheet.Range("T" & Zeile) = "Nichtleguminose abgefroren"
                                    Case ZwischenfruchtAnbau.NichtLegu_eingearbeitet_Frühjahr
                                        xSheet.Range("T" & Zeile) = "Nichtlegumin. Frühjahr-eingearb. "
                                    Case ZwischenfruchtAnbau.NichtLegu_eingearbeitet_Herbst
                                        xSheet.Range("T" & Zeile) = "Nichtlegumin. Herbst-eingearb. "
                                    Case ZwischenfruchtAnbau.NichtLegu_mit_Nutzung
                                        xSheet.Range("T" & Zeile) = "Futter-Nichtleguminose"
                                End Select

                                'Vorfrucht schreiben
                                If KulturListe.ContainsKey(Schlag.Vorkultur.AltId) Then
                                    ' When the preceding crop id is unknown, a hint is recorded
                                    ' instead of writing column R.
                                    xSheet.Range("R" & Zeile) = KulturListe(Schlag.Vorkultur.AltId).Vorfrucht  'Vorfrucht
                                Else
                                    Erg.Details.Add(New BerechnungErgebnis.Detailwert(Erg) With {.DetailTyp = BerechnungErgebnis.Detailwert.DetailTypen.Hinweis, .Kategorie = BerechnungErgebnis.Detailwert.Kategorien.Vorkultur, .Info = "Vorkultur nicht ermittelbar."})
                                End If
                            End If

                            'verfrühte Aussaat
                            If Schlag.IstVerfrueht Then xSheet.Range("AB" & Zeile) = "Abdeckung mit Vlies oder Folie"

                            'N Bedarf verfrüht
                            Erg.NBed = xSheet.Range("AE" & Zeile).Value
                            ' The requirement is read from column AE with no range check, unlike
                            ' AL, and is reduced by 20 %.
                            Erg.NBedRed = (xSheet.Range("AE" & Zeile).Value * 0.8)

                            'P / K
                            xSheet = xWB.Sheets("P" & Key)

                            ' The P and K part is identical to AL: same P sheet offset of two rows
                            ' and the same columns.
                            Dim BU As Schlag.BUWert = Schlag.BUwerte
                            If BU Is Nothing Then
                                Erg.Details.Add(New BerechnungErgebnis.Detailwert(Erg) With {.DetailTyp = BerechnungErgebnis.Detailwert.DetailTypen.Hinweis, .Kategorie = BerechnungErgebnis.Detailwert.Kategorien.Bodenuntersuchung, .Info = "Kein Bodenuntersuchung vorhanden!", .Hinweis = "Es wurde Versorgungsstufe C angenommen"})
                            Else
                                xSheet.Range("P" & Zeile + 2) = BU.Datum
                                xSheet.Range("R" & Zeile + 2) = BU.PGehalt
                                xSheet.Range("T" & Zeile + 2) = BU.KGehalt
                            End If

                            ' Same soil-type mapping to supply class as in the AL block.
                            Select Case Schlag.Bodenart.Id
                                Case "lS", "S"
                                    xSheet.Range("Q" & Zeile + 2) = "I" 'VersorgungsStufe    sandig, normal, toniger
                                Case "lT", "T"
                                    xSheet.Range("Q" & Zeile + 2) = "III" 'VersorgungsStufe    sandig, normal, toniger
                                Case Else
                                    xSheet.Range("Q" & Zeile + 2) = "II" 'VersorgungsStufe    sandig, normal, toniger
                            End Select

                            ' Values are assigned without CInt, so any conversion depends on the
                            ' Erg property types.
                            Erg.PBed = xSheet.Range("V" & Zeile + 2).Value
                            Erg.AbfuhrP = xSheet.Range("F" & Zeile + 2).value

                            Erg.KBed = xSheet.Range("Z" & Zeile + 2).Value
                            Erg.AbfuhrK = xSheet.Range("G" & Zeile + 2).value

                        Catch ex As Exception
                            ' Reports the exception. The result is still saved after the Select.
                            FehlerWindow(ex, "Datenverwaltung -> BedarfHE -> Rechnen (SK)", 1001, False, Nothing)
                        End Try


                End Select
                ' Saving happens only for crops that could be computed, including ones whose group
                ' block failed partway.
                ErgebnisSpeichern(Erg)
            Else
                ' Crops that are not computable get an error detail but are not passed to
                ' ErgebnisSpeichern.
                Erg.Details.Add(New BerechnungErgebnis.Detailwert(Erg) With {.DetailTyp = BerechnungErgebnis.Detailwert.DetailTypen.Fehler, .Kategorie = BerechnungErgebnis.Detailwert.Kategorien.Kultur, .Info = "Kultur kann nicht berechnet werden"})
            End If
        End Sub

        ''' <summary>
        ''' Sets up the row cursors and reads the crop table. Rechnen calls it once before Excel is
        ''' opened.
        ''' </summary>
        Private Sub Listen()
            ' Every one of the six sheet keys starts at row 8, which is the first data row written
            ' for each sheet.
            SheetListe.Add("-Bedarf AL", 8)
            SheetListe.Add("-Bedarf GL", 8)
            SheetListe.Add("-Bedarf SK", 8)

            SheetListe.Add("-Bedarf AL §13a", 8)
            SheetListe.Add("-Bedarf GL §13a", 8)
            SheetListe.Add("-Bedarf SK §13a", 8)

            Dim Zeile As Integer = 0
            ' The CSV is expected in the Duengebedarf folder under the current working directory,
            ' the same base as the workbook.
            Dim PFad As String = Path.Combine(Environment.CurrentDirectory, "Duengebedarf", DateiPfad)
            ' The file is decoded as UTF-7.
            Using sr As New StreamReader(Path.Combine({PFad}), System.Text.Encoding.UTF7)
            Dim inhalt As String
            ' Reads until ReadLine returns Nothing. Each line is split on semicolons.
            Do
                Zeile += 1
                inhalt = sr.ReadLine()
                If Not IsNothing(inhalt) Then
                    'read the values
                    Dim vals As String() = inhalt.Split(";")
                    'Create Objects
                    If vals.Length > 2 AndAlso IsNumeric(vals(2)) Then
                        ' Lines without a numeric third field, such as headings, are skipped by
                        ' the check above. Fewer than eleven fields, or a duplicate id, throw
                        ' here. The Catch drops the rest of that line silently.
                        Try

                            ' Field 0 is the group, field 1 the name and field 10 the Vorfrucht
                            ' text. Field 2 is the main id, and fields 3 to 9 can hold more ids
                            ' for the same crop.
                            KulturListe.Add(CInt(vals(2)), New HEKultur() With {.Gruppe = vals(0), .Name = vals(1), .ProFluraID = CInt(vals(2)), .Vorfrucht = vals(10)})
                            ' Each numeric id in fields 3 to 9 gets its own HEKultur entry with
                            ' the same group, name and Vorfrucht text, so several crop ids map to
                            ' one workbook crop.
                            For i = 3 To 9
                                If IsNumeric(vals(i)) Then
                                    KulturListe.Add(CInt(vals(i)), New HEKultur() With {.Gruppe = vals(0), .Name = vals(1), .ProFluraID = CInt(vals(i)), .Vorfrucht = vals(10)})
                                End If
                            Next
                        Catch ex As Exception

                        End Try
                    End If
                End If
            Loop Until IsNothing(inhalt)
            End Using
        End Sub

        ''' <summary>
        ''' Returns two whole numbers: index 0 is 10 % of the N from slurry-type and mineral
        ''' fertiliser, and index 1 is compost N at 4 % or 3 %. When no organic data exist, both are
        ''' 0.
        ''' </summary>
        Private Function NMenge(Schlag As Schlag) As List(Of Integer)
            Dim Gülle As Double
            Dim Rest As Double
            ' The False argument is passed unchanged to OrganischeVorjahresduengung. Each detail
            ' entry gives an amount and its product.
            Dim Dat As Schlag.Organische3JahresDuengerWerte = Schlag.OrganischeVorjahresduengung(False)
            If Not Dat Is Nothing Then
                For Each element In Dat.DetailListe
                    ' Entries that are neither farm manure nor mineral fertiliser add nothing.
                    Dim WD As Datenmodel.Betriebsmittel.WirtschaftsDuenger = TryCast(element.Detail.Mittel, Datenmodel.Betriebsmittel.WirtschaftsDuenger)
                    If Not WD Is Nothing Then
                        ' When ReferenzTyp is Nothing, the null-conditional test yields Nothing,
                        ' and If treats that as False, so the entry counts as slurry at 10 %.
                        If WD.ReferenzTyp?.IstKompost Then
                            ' Compost first applied in the year before Jahr counts 4 % of its N,
                            ' and any other year counts 3 %. For example, 20 t at 5 kg N/t in Jahr
                            ' - 1 gives 4.
                            If element.Detail.Sammelbuchung.FirstDate.Year = Jahr - 1 Then
                                'wenn ausgebracht im Jahr - 1 und November bis Januar > 40% verfügbar, kann in allen Fällen der Wert für ferügbaren Stickstoff aus der Datenbank verwendet werden.
                                Rest += element.Detail.Menge * WD.NGehalt * 0.04
                            Else
                                'wenn > Jahr -1 dann 30%
                                Rest += element.Detail.Menge * WD.NGehalt * 0.03
                            End If
                        Else
                            ' For example, 25 units at 4 kg N each give 25 × 4 × 0.1 = 10.
                            Gülle += element.Detail.Menge * WD.NGehalt * 0.1
                        End If
                    ElseIf TypeOf element.Detail.Mittel Is Datenmodel.Betriebsmittel.MineralDuenger Then
                        ' Mineral fertiliser N is added to the same first share at the same 10 %
                        ' factor.
                        Gülle += element.Detail.Menge * CType(element.Detail.Mittel, Datenmodel.Betriebsmittel.MineralDuenger).NGehalt * 0.1
                    End If
                Next
            End If

            ' CInt rounds to the nearest whole number, with halves going to the even number, so
            ' 2.5 becomes 2 and 3.5 becomes 4.
            Dim ReVa As New List(Of Integer)
            ReVa.Add(CInt(Gülle))
            ReVa.Add(CInt(Rest))
            Return ReVa
        End Function

        ''' <summary>
        ''' Kultur->Vorfrucht
        ''' </summary>
        Class HEKultur
            ''' <summary>
            ''' One CSV row per id. Name and Gruppe choose the sheet and the crop text. Vorfrucht is
            ''' the text written when this crop is a field's preceding crop.
            ''' </summary>
            Public Property Name As String
            Public Property Gruppe As String
            Public Property Vorfrucht As String
            Public Property ProFluraID As Integer
        End Class

    End Class
End Namespace
