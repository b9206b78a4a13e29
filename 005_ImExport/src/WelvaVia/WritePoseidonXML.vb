' Builds an XML export of the current farm's data for the current year and saves it to a file the
' user picks. Schreiben writes the farm's contact, certification and forecast data, then walks the
' displayed Schläge and keeps only the Sätze of two fixed Kulturen. Under each kept Satz it nests
' the planting data, the orchard structure data and one Basis element per matching booking
' assignment, whose children depend on the booking area. Harvest details that lack a
' Nutzungsnummer or Nutzungstyp are collected per Sammelbuchung in FehlerMAP. If any exist, they
' are shown in a dialog before saving, and the dialog's result decides whether the save step runs.
Imports System.IO
Imports System.Xml
Imports ASSWControls
Imports Datenmodel
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.Buchen
Imports Datenmodel.Stammdaten.StammdatenMaster
Imports ImExport.WelvaVia
Imports PortalClient.GOFObjekte
Imports Renci.SshNet.Common
Imports System.Windows.Forms

Namespace WelvaVia
''' <summary>
''' The class has a single entry point, Schreiben, which does the whole export in one pass. The
''' error state it builds lives in the two fields below, so it belongs to the instance rather than
''' to a single call.
''' </summary>
Public Class WritePoseidonXML
    Inherits ViewModelMaster
    ' Head-data bookings; no area of Datenmodel has this value.
    Private Const Kopfdaten As BuchungsBereich = 70
    ''' <summary>
    ''' This is filled from FehlerMAP just before the error dialog opens, and that dialog receives
    ''' this instance as its DataContext. It stays Nothing when no errors were found.
    ''' </summary>
    Public Property FehlerListe As List(Of PoseidonFehler)
    ''' <summary>
    ''' Holds one error per Sammelbuchung, because the key is the booking itself. A booking that
    ''' repeats under several Sätze therefore still gives a single entry, and a later error on the
    ''' same booking replaces the earlier text. Because this is a field, entries from an earlier
    ''' call on the same instance remain.
    ''' </summary>
    Private FehlerMAP As New Dictionary(Of Buchen.Sammelbuchung, PoseidonFehler)
    ''' <summary>
    ''' Builds the whole document in memory first; the file is only written at the end, after the
    ''' error check and the file dialog. Cancelling either of these leaves no file behind.
    ''' </summary>
    Public Sub Schreiben()
        ' Holds the two Kulturen looked up by fixed values. A Satz is exported only if its Kultur
        ' is one of these, matched with List.Contains.
        Dim AktiveKultur As New List(Of Datenmodel.GrundDaten.Kulturen.Kultur)
        AktiveKultur.Add(DModell.Grunddaten.Kulturen.GetElement(Stuff.KeyFunktionen.GetUUIDfromValue(Datenmodel.Stuff.KeyFunktionen.UUIDArt.Kultur, 401, Nothing).Value))
        AktiveKultur.Add(DModell.Grunddaten.Kulturen.GetElement(Stuff.KeyFunktionen.GetUUIDfromValue(Datenmodel.Stuff.KeyFunktionen.UUIDArt.Kultur, 402, Nothing).Value))



        ' Sets up the layout dsWelvavia > Betrieb > Schlag > Sortenangaben. All the farm-level
        ' elements come first, and the Schlag elements are appended after them.
        Dim doc As New XDocument()
        Dim root As New XElement("dsWelvavia")
        root.SetAttributeValue("Version", "2.0")
        doc.Add(root)
        Dim xBetrieb As XElement
        xBetrieb = New XElement("Betrieb")
        root.Add(xBetrieb)
        'Hier Betriebsdaten einsetzen
        xBetrieb.Add(New XElement("Name", DModell.AktuellerBetrieb.Kontakt.Name))
        xBetrieb.Add(New XElement("Vorname", DModell.AktuellerBetrieb.Kontakt.Vorname))
        xBetrieb.Add(New XElement("Strasse", DModell.AktuellerBetrieb.Kontakt.Strasse))
        xBetrieb.Add(New XElement("PLZ", DModell.AktuellerBetrieb.Kontakt.PLZ))
        xBetrieb.Add(New XElement("Ort", DModell.AktuellerBetrieb.Kontakt.Ort))
        ' Takes the first displayed farm number whose assigned type is the Bio number. If there is
        ' none, the BioNummer element is left out entirely rather than written empty.
        Dim Bionummer = (From N In DModell.AktuellerBetrieb.Betriebsnummern.Values Where N.Anzeigen AndAlso N.ZugeordneteNummer.Id = Stammdaten.NummernArt.BioNummer).FirstOrDefault
        If Bionummer IsNot Nothing Then xBetrieb.Add(New XElement("BioNummer", Bionummer.Nummer))
        If DModell.AktuellerBetrieb.Region IsNot Nothing Then xBetrieb.Add(New XElement("Region", DModell.AktuellerBetrieb.Region.Name))
        If DModell.AktuellerBetrieb.Verband IsNot Nothing Then xBetrieb.Add(New XElement("Verband", DModell.AktuellerBetrieb.Verband.Name))
        If DModell.AktuellerBetrieb.Vermarktung IsNot Nothing Then xBetrieb.Add(New XElement("Vermarktung", DModell.AktuellerBetrieb.Vermarktung.Name))
        ' The same year value filters the forecast model and the Schläge below. The export
        ' therefore covers exactly one harvest year.
        xBetrieb.Add(New XElement("Erntejahr", DModell.AktuellesJahr))

        ' Uses the first forecast model that belongs to the current farm and year. Each of its
        ' entries is written only when its Id or its number is greater than zero, so unset values
        ' produce no element at all.
        Dim Prognosemodell = (From M In DModell.Grunddaten.ObstPrognoseModell.ModellListe.Values Where M.Betrieb Is DModell.AktuellerBetrieb AndAlso M.Jahr = DModell.AktuellesJahr).FirstOrDefault
        If Prognosemodell IsNot Nothing Then
            If Prognosemodell.ObstPrognoseApfelwickler.Id > 0 Then xBetrieb.Add(New XElement("Apfelwickler", Prognosemodell.ObstPrognoseApfelwickler.Name))
            If Prognosemodell.ObstPrognoseRegenflecken.Id > 0 Then xBetrieb.Add(New XElement("Regenflecken", Prognosemodell.ObstPrognoseRegenflecken.Name))
            If Prognosemodell.ObstPrognoseSchorf.Id > 0 Then xBetrieb.Add(New XElement("Schorf", Prognosemodell.ObstPrognoseSchorf.Name))
            If Prognosemodell.GesamtStunden > 0 Then xBetrieb.Add(New XElement("GesamtStunden", Prognosemodell.GesamtStunden))
            If Prognosemodell.EmpfindlicheStunden > 0 Then xBetrieb.Add(New XElement("EmpfindlicheStunden", Prognosemodell.EmpfindlicheStunden))
            If Prognosemodell.Spritzmenge > 0 Then xBetrieb.Add(New XElement("Spritzmenge", Prognosemodell.Spritzmenge))
        End If

        ' Keeps only Schläge that are displayed, in the current year, owned by the current farm
        ' and have a SatzListe. The SatzListe check lets the inner loop run without a null test.
        Dim Schläge = From S In DModell.Grunddaten.Schlaege.SchlagListe.Values Where S.Anzeigen AndAlso S.Erntejahr = DModell.AktuellesJahr AndAlso S.Betrieb Is DModell.AktuellerBetrieb AndAlso S.SatzListe IsNot Nothing
        For Each Schlag In Schläge
            ' Found stays False unless at least one Satz passes the filter. A Schlag with no
            ' exported Sätze is therefore dropped, even though its xSchlag element was already
            ' built.
            Dim Found As Boolean = False
            Dim xSchlag As XElement = New XElement("Schlag")
            xSchlag.Add(New XElement("Name", Schlag.Name))
            xSchlag.Add(New XElement("SchlagNr", Schlag.SchlagNr))
            For Each Satz In Schlag.SatzListe
                ' Deleted Sätze and those marked for exclusion are skipped even when their Kultur
                ' is active.
                If AktiveKultur.Contains(Satz.Kultur) AndAlso Not Satz.geloescht AndAlso Not Satz.PoseidonAuschluss Then
                    Found = True
                    Dim xSatz As XElement = New XElement("Sortenangaben")
                    xSatz.Add(New XElement("SatzID", Satz.Id))
                    xSatz.Add(New XElement("Fläche", Satz.Flaeche))
                    xSatz.Add(New XElement("KW", Satz.KW))
                    xSatz.Add(New XElement("Pflanzjahr", Satz.Pflanzjahr))
                    xSatz.Add(New XElement("Pflanzabstand", Satz.Pflanzabstand))
                    xSatz.Add(New XElement("Reihenabstand", Satz.Reihenabstand))
                    xSatz.Add(New XElement("Kronenhöhe", Satz.Kronenhoehe))
                    xSatz.Add(New XElement("Obstart", Satz.Kultur.Kulturgruppe.Name))
                    If Satz.Sorte IsNot Nothing Then xSatz.Add(New XElement("Sorte", Satz.Sorte.Name))
                    If Satz.Unterlage IsNot Nothing Then xSatz.Add(New XElement("Unterlage", Satz.Unterlage.Name))
                    If Satz.Mutant IsNot Nothing Then xSatz.Add(New XElement("Mutant", Satz.Mutant.Name))
                    ' SatzIDVorjahr is written only when Vornummer has a value. If the key text
                    ' contains the "AAAA-AAAA" marker and GetValueFromUUID gives a number, that
                    ' number is written. In every other case the current Satz.Id is written
                    ' instead.
                    If Satz.Vornummer.HasValue Then
                        If Satz.Vornummer.Value.ToString.ToUpper.Contains("AAAA-AAAA") Then
                            Dim IDvYear As Object = Stuff.KeyFunktionen.GetValueFromUUID(Satz.Vornummer.Value)
                            If IsNumeric(IDvYear) Then
                                xSatz.Add(New XElement("SatzIDVorjahr", IDvYear))
                            Else
                                xSatz.Add(New XElement("SatzIDVorjahr", Satz.Id))
                            End If
                        Else
                            xSatz.Add(New XElement("SatzIDVorjahr", Satz.Id))
                        End If
                    End If
                    'Obstanlagendaten Daten zufügen
                    xSchlag.Add(xSatz)
                    ' xSatz is already attached to xSchlag at this point. Because an element
                    ' without a parent is added by reference, the children appended below still
                    ' appear in the output. The structure block comes before the Basis elements in
                    ' document order.
                    Dim ObstanlagenDaten = Satz.ObstanlagenDaten
                    If ObstanlagenDaten IsNot Nothing Then
                        Dim xStuff = New XElement("Geruest_Netz")
                        xStuff.Add(New XElement("ErstellJahr", ObstanlagenDaten.ErstellJahr))
                        xStuff.Add(New XElement("Stützpfähle", ObstanlagenDaten.StuetzPfahl.Name))
                        xStuff.Add(New XElement("Einzelpfähle", ObstanlagenDaten.EinzelPfahl.Name))
                        xStuff.Add(New XElement("Drahtgerüst", ObstanlagenDaten.Drahtgeruest.Name))
                        xStuff.Add(New XElement("Netzfarbe", ObstanlagenDaten.Netzfarbe.Name))
                        xStuff.Add(New XElement("Höhe", ObstanlagenDaten.AnlagenHoehe.Name))
                        xStuff.Add(New XElement("Seitennetz", ObstanlagenDaten.Seitennetz.Name))
                        ' A Boolean content value is written by XElement as "true" or "false".
                        xStuff.Add(New XElement("Stirnseite_eingenetzt", ObstanlagenDaten.StinseiteEingenetzt))
                        xSatz.Add(xStuff)
                    End If
                    ' Walks every booking assignment of the whole Schlag for each exported Satz.
                    ' An assignment with Satz set to Nothing matches every Satz. It is therefore
                    ' repeated under each exported Satz of that Schlag.
                    For Each Zuordnung In Schlag.BuchungsZuordnungen.Values
                        If Zuordnung.Sammelbuchung.Anzeigen Then
                            If Zuordnung.Anzeigen AndAlso (Zuordnung.Satz Is Satz OrElse Zuordnung.Satz Is Nothing) Then
                                'die Kopfdaten
                                Dim xBasis As New XElement("Basis")
                                ' Only the date part is kept, so the time of day is zero. XElement
                                ' writes the value in XML date-time form.
                                xBasis.Add(New XElement("Datum", Zuordnung.Datum.Date))
                                xBasis.Add(New XElement("EC", Zuordnung.Sammelbuchung.EC))
                                If Zuordnung.Sammelbuchung.Taetigkeit IsNot Nothing Then xBasis.Add(New XElement("Tätigkeit", Zuordnung.Sammelbuchung.Taetigkeit.Name))
                                ' GetElement's result is given to XElement as content, so the text
                                ' is whatever that object's ToString returns.
                                If Zuordnung.Sammelbuchung.Zweck > 0 Then xBasis.Add(New XElement("Ziel", DModell.Stammdaten.Arbeitsziele.GetElement(Zuordnung.Sammelbuchung.Zweck)))
                                ' The treated area is capped at the Satz area. For example, an
                                ' Einsatzflaeche of 1.2 on a Satz of 0.8 writes 0.8, while 0.5
                                ' writes 0.5.
                                If Zuordnung.Einsatzflaeche < Satz.Flaeche Then
                                    xBasis.Add(New XElement("TFläche", Zuordnung.Einsatzflaeche))
                                Else
                                    xBasis.Add(New XElement("TFläche", Satz.Flaeche))
                                End If
                                'Die einzelnen Buchungsbereiche durchgehen
                                Select Case Zuordnung.Sammelbuchung.Bereich
                                    ' Head-data bookings fall through to the xSatz.Add below with
                                    ' only the date, EC, activity, goal and area.
                                    Case Kopfdaten

                                    Case Buchen.BuchungsBereich.Mineraldüngung
                                        ' Hidden details are skipped. The CType throws if a
                                        ' Mittel is not a MineralDuenger.
                                        For Each Detail As BuchungsDetailElementMaster In Zuordnung.Sammelbuchung.Details
                                            If Not Detail.Anzeigen Then Continue For
                                            Dim xDg = New XElement("Handelsdünger")
                                            xDg.Add(New XElement("Düngemittel", Detail.Mittel.Name))
                                            ' Math.Round with three decimals uses banker's
                                            ' rounding on exact midpoints. For example, 1.23456
                                            ' becomes 1.235, and 0.0125 becomes 0.012.
                                            xDg.Add(New XElement("Menge", Math.Round(Detail.Menge, 3)))
                                            xDg.Add(New XElement("Einheit", Detail.Mittel.DosierEH.Name))
                                            Dim DuengerCast = CType(Detail.Mittel, MineralDuenger)
                                            xDg.Add(New XElement("NGehalt", DuengerCast.NGehalt))
                                            xDg.Add(New XElement("PGehalt", DuengerCast.PGehalt))
                                            xDg.Add(New XElement("KGehalt", DuengerCast.KGehalt))
                                            xDg.Add(New XElement("MgGehalt", DuengerCast.MgGehalt))
                                            xDg.Add(New XElement("OrgDünger", DuengerCast.Organisch))
                                            xBasis.Add(xDg)
                                        Next
                                    ' Only visible details that are KoDetail are written; other
                                    ' detail types are skipped silently. Befund carries the
                                    ' detail's Menge unchanged, without rounding.
                                    Case Buchen.BuchungsBereich.Kontrolle
                                        For Each Detail As BuchungsDetailElementMaster In Zuordnung.Sammelbuchung.Details
                                            If Detail.Anzeigen Then
                                                Dim KoDetail As KoDetail = TryCast(Detail, KoDetail)
                                                If KoDetail IsNot Nothing Then
                                                    Dim xKo = New XElement("Kontrolle")
                                                    xKo.Add(New XElement("Ereignis", KoDetail.Mittel.Name))
                                                    If KoDetail.Schadschwelle IsNot Nothing Then xKo.Add(New XElement("Bonitur", KoDetail.Schadschwelle.Name))
                                                    xKo.Add(New XElement("Befund", KoDetail.Menge))
                                                    xBasis.Add(xKo)
                                                End If

                                            End If

                                        Next
                                    ' A single PSMasnahmen container is made per Basis and added
                                    ' even when no detail fills it. Frame details add Wassermenge
                                    ' and CodeSonde directly to it, and the remaining details
                                    ' become PSEinsatz children.
                                    Case Buchen.BuchungsBereich.Pflanzenschutz
                                        Dim xPs As New XElement("PSMasnahmen")
                                        For Each Detail As BuchungsDetailElementMaster In Zuordnung.Sammelbuchung.Details
                                            If Detail.Anzeigen Then
                                                ' A frame detail gives the water amount only when it
                                                ' is above zero. It gives CodeSonde only when the
                                                ' detail really is a PSRahmenDetail and its
                                                ' ZusatzInfo has a positive Id.
                                                If Detail.Bereich = BuchungsBereich.PSRahmendetail Then
                                                    If Detail.Menge > 0 Then xPs.Add(New XElement("Wassermenge", Detail.Menge))
                                                    Dim CodeSondeC = TryCast(Detail, PSRahmenDetail)
                                                    If CodeSondeC IsNot Nothing Then
                                                        If CodeSondeC.ZusatzInfo IsNot Nothing Then
                                                            If CodeSondeC.ZusatzInfo.Id > 0 Then xPs.Add(New XElement("CodeSonde", CodeSondeC.ZusatzInfo.Id))
                                                        End If
                                                    End If
                                                ElseIf Detail.Bereich = BuchungsBereich.Pflanznahrung Then
                                                    If Detail.Mittel IsNot Nothing Then
                                                        Dim xBlD As New XElement("BlattDünger")
                                                        xBlD.Add(New XElement("Düngemittel", Detail.Mittel.Name))
                                                        xBlD.Add(New XElement("Menge", Math.Round(Detail.Menge, 3)))
                                                        xBlD.Add(New XElement("Einheit", Detail.Mittel.DosierEH.Name))
                                                        Dim BlattDueng As MineralDuenger = CType(Detail.Mittel, MineralDuenger)
                                                        xBlD.Add(New XElement("NGehalt", BlattDueng.NGehalt))
                                                        xBlD.Add(New XElement("PGehalt", BlattDueng.PGehalt))
                                                        xBlD.Add(New XElement("KGehalt", BlattDueng.KGehalt))
                                                        xBlD.Add(New XElement("MgGehalt", BlattDueng.MgGehalt))
                                                        xBlD.Add(New XElement("OrgDünger", BlattDueng.Organisch))
                                                        xBasis.Add(xBlD)
                                                    End If
                                                Else
                                                    'Meine PS-Sätze produzieren
                                                    Dim PsDetail As New XElement("PSEinsatz")
                                                    Dim mDetail As PsDetail = TryCast(Detail, PsDetail)
                                                    PsDetail.Add(New XElement("PsMittelName", mDetail.Mittel.Name))
                                                    PsDetail.Add(New XElement("Menge", Math.Round(mDetail.Menge, 3)))
                                                    PsDetail.Add(New XElement("MengenEinheit", mDetail.Mittel.DosierEH.Name))
                                                    ''Wichtig weil zwei gleiche Mittel unterschieden werden müssen
                                                    If mDetail.Ind1 IsNot Nothing Then PsDetail.Add(New XElement("Indikation1", mDetail.Ind1.Name))
                                                    If mDetail.Ind2 IsNot Nothing Then PsDetail.Add(New XElement("Indikation2", mDetail.Ind2.Name))
                                                    If mDetail.Ind3 IsNot Nothing Then PsDetail.Add(New XElement("Indikation3", mDetail.Ind3.Name))
                                                    If mDetail.Ind4 IsNot Nothing Then PsDetail.Add(New XElement("Indikation4", mDetail.Ind4.Name))
                                                    If mDetail.Ind5 IsNot Nothing Then PsDetail.Add(New XElement("Indikation5", mDetail.Ind5.Name))
                                                    xPs.Add(PsDetail)
                                                End If
                                            End If
                                        Next
                                        xBasis.Add(xPs)
                                    ' The Mittel must be a WirtschaftsDuenger, because both CType
                                    ' calls convert it and would throw otherwise. Hidden details
                                    ' are skipped, as in the mineral case.
                                    Case Buchen.BuchungsBereich.Wirtschaftsdünger
                                        For Each Detail As BuchungsDetailElementMaster In Zuordnung.Sammelbuchung.Details
                                            If Not Detail.Anzeigen Then Continue For
                                            Dim xDg = New XElement("Wirtschaftsdünger")
                                            xDg.Add(New XElement("WDünger", Detail.Mittel.Name))
                                            xDg.Add(New XElement("Kategorie", CType(Detail.Mittel, WirtschaftsDuenger).WirtschaftsduengerTyp.Name))
                                            xDg.Add(New XElement("Menge", Math.Round(Detail.Menge, 3)))
                                            Dim DuengerCast = CType(Detail.Mittel, WirtschaftsDuenger)
                                            xDg.Add(New XElement("Einheit", Detail.Mittel.DosierEH.Name))
                                            xDg.Add(New XElement("NGehalt", DuengerCast.NGehalt))
                                            xDg.Add(New XElement("PGehalt", DuengerCast.PGehalt))
                                            xDg.Add(New XElement("KGehalt", DuengerCast.KGehalt))
                                            xDg.Add(New XElement("MgGehalt", DuengerCast.MgGehalt))
                                            xBasis.Add(xDg)
                                        Next
                                    ' Only visible ErDetail entries are written. For each one,
                                    ' missing data is recorded as an error instead of stopping the
                                    ' export, and the Ernte element is still added without the
                                    ' missing field.
                                    Case Buchen.BuchungsBereich.Ernte
                                        For Each Detail As BuchungsDetailElementMaster In Zuordnung.Sammelbuchung.Details
                                            If Detail.Anzeigen Then
                                                Dim ErDetail As ErDetail = TryCast(Detail, ErDetail)
                                                If ErDetail IsNot Nothing Then
                                                    Dim xEr = New XElement("Ernte")
                                                    ' The yield is written as GrundMenge divided by 100,
                                                    ' rounded to three decimals, and labelled "dt". For
                                                    ' example, a GrundMenge of 2345 writes 23.45.
                                                    xEr.Add(New XElement("Ertrag", Math.Round(ErDetail.GrundMenge / 100, 3)))
                                                    xEr.Add(New XElement("Einheit", "dt"))
                                                    If ErDetail.NutzungsNr IsNot Nothing Then
                                                        xEr.Add(New XElement("Nutzungsnummer", ErDetail.NutzungsNr?.Name))
                                                    Else
                                                        ' Both checks write to the same key, so a detail
                                                        ' missing both values ends with the Nutzungstyp text
                                                        ' only.
                                                        FehlerMAP(Zuordnung.Sammelbuchung) = New PoseidonFehler With {.Sammelbuchung = Zuordnung.Sammelbuchung, .FehlerText = "Fehlende Nummer der Pflücke"}
                                                    End If
                                                    If ErDetail.NutzungsTyp IsNot Nothing Then
                                                        xEr.Add(New XElement("Nutzungstyp", ErDetail.NutzungsTyp.Name))
                                                    Else
                                                        FehlerMAP(Zuordnung.Sammelbuchung) = New PoseidonFehler With {.Sammelbuchung = Zuordnung.Sammelbuchung, .FehlerText = "Fehlender Nutzungstyp"}
                                                    End If
                                                    ' The quota element is written only for values above
                                                    ' zero.
                                                    If ErDetail.Quote > 0 Then
                                                        xEr.Add(New XElement("EQuote", ErDetail.Quote))
                                                    End If
                                                    xBasis.Add(xEr)
                                                End If
                                            End If
                                        Next
                                    ' Any other booking area moves straight to the next
                                    ' assignment, so its Basis element is discarded and never
                                    ' reaches xSatz.
                                    Case Else
                                        Continue For
                                End Select
                                xSatz.Add(xBasis)
                            End If
                        End If
                    Next
                End If
            Next
            If Found Then
                xBetrieb.Add(xSchlag)
            End If
        Next
        ' The dialog opens only when errors were recorded. Only a result equal to False stops the
        ' export, so any other result continues to the save dialog.
        If FehlerMAP.Count > 0 Then
            FehlerListe = FehlerMAP.Values.ToList
            Dim PoseidonFehlerView As fwpPoseidonFehler = New fwpPoseidonFehler
            PoseidonFehlerView.DataContext = Me
            Dim Fehler = PoseidonFehlerView.ShowDialog
            If Fehler = False Then Exit Sub
        End If

        Dim saveFileDialog1 As New System.Windows.Forms.SaveFileDialog()
        ' The filter pattern is a fixed file name, so the dialog lists only files called
        ' poseidon.xml.
        saveFileDialog1.Filter = "Poseidon-Export|poseidon.xml"
        If saveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' XDocument.ToString, which Write uses, leaves out the XML declaration, so it is
            ' written by hand first. StreamWriter's default UTF-8 encoding matches what the
            ' declaration states.
            Using writer As StreamWriter = New StreamWriter(saveFileDialog1.FileName)
                writer.WriteLine("<?xml version=""1.0"" encoding=""utf-8""?>")
                writer.Write(doc)
                writer.Close()
            End Using
        End If


    End Sub

End Class
End Namespace
