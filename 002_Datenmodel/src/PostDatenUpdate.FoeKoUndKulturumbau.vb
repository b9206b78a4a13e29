' Applies one-off data migrations to the loaded dataset: each public method fixes, adds, renames
' or regroups specific master-data records addressed by fixed UUIDs or Id suffixes. Most methods
' follow one pattern. They look records up through the Data collections and change fields. They
' collect the queries returned by Speichern(False, True) into a list and pass that list to
' Data.Query once at the end, so the changes go out as one batch. A few methods instead call
' Speichern(True, True) and discard its result. Ids come from KeyFunktionen.GetUUIDfromValue, so
' repeated runs target the same records, but only some methods check for existing records first.
Imports System.Xml.Serialization
Imports Datenmodel.ImportMethoden
Imports Datenmodel.Stuff
Imports Datenmodel.Datenbank
Imports Datenmodel.Methoden
Imports Datenmodel.Imports_Export
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.Betriebsmittel.Sorten
Imports Datenmodel.Betriebsmittel.Geraete
Imports Datenmodel.Stammdaten
Imports Datenmodel.Stammdaten.Flurstuecksbezeichnungen
Imports Datenmodel.Stammdaten.BolpapKulturen
Imports Datenmodel.Buchen
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.KontrollWerte
Imports Datenmodel.GrundDaten.GeoDaten
Imports Datenmodel.GrundDaten.EigenerBetrieb
Imports Datenmodel.GrundDaten.Schläge
Imports Datenmodel.GrundDaten.Kulturen
Imports Datenmodel.GrundDaten.KulturGruppen
Imports Datenmodel.Attribute
Imports Datenmodel.TraceClasses
Imports Datenmodel.Export
Imports Datenmodel.Jobs
Imports Datenmodel.ModulGrunddaten
Imports Datenmodel.Zaehler
Imports System.Text
Imports Datenmodel.ModulDüngung
Imports Datenmodel.Module_Schlagkartei


Partial Public Class PostDatenUpdate


    Public Sub FÖKo24()

        ' The whole migration depends on this lookup: if no product Id ends with this suffix,
        ' nothing is created, flagged or rebooked. The match runs on the upper-cased Guid text, so
        ' the suffix must be written in upper case.
        Dim PS As PsMittel = Data.Betriebsmittel.Pflanzenschutzmittel.PSListe.Values.Where(Function(PS1) PS1.Id.ToString.ToUpper.EndsWith("0003-2026AAAAAAAA")).FirstOrDefault
        If PS IsNot Nothing Then
            Dim Query As New List(Of Query)
            ' 1. Das Mittel erstellen
            Dim NewPS As PsMittel = Data.Betriebsmittel.Pflanzenschutzmittel.PSListe.Values.Where(Function(PS1) PS1.Id.ToString.ToUpper.EndsWith("0003-2024AAAAAAAA")).FirstOrDefault


            ' Creation is skipped when a product with the target suffix already exists, so a
            ' second run inserts no duplicate; the deletion flag and the rebooking below still run
            ' either way.
            If NewPS Is Nothing Then

                NewPS = New PsMittel(Data.Betriebsmittel.Pflanzenschutzmittel)
                ' The Id from CreateNewId is replaced by a fixed one built from BetriebsId plus a
                ' literal tail. Guid.Parse throws unless the concatenation forms a valid GUID, and
                ' nothing here catches, so the method would stop before Data.Query.
                NewPS.CreateNewId()
                Dim IdText As String = Data.BetriebsId & "EAA-AAAA-AAAA-0003-2024AAAAAAAA"
                NewPS.Id = Guid.Parse(IdText)
                NewPS.Name = "Madex Primo"
                NewPS.DosierEH = Data.Stammdaten.DosierEH.getEinheit(1)
                NewPS.PreisEH = Data.Stammdaten.PreisEH.getEinheit(1)
                ' The new product is its own reference product.
                NewPS.ReferenzMittel = NewPS
                ' CDate parses these strings with the current culture, so the day/month order
                ' depends on the machine's settings.
                NewPS.Datenstand = CDate("10.05.2024")
                NewPS.Zulassungsende = CDate("06.09.2024")

                NewPS.Gefahrenklasse = 0
                NewPS.WirkbereichsWert = 4

                ' With first argument False, the returned queries are only collected here; they
                ' run in the single Data.Query call at the end.
                Query.AddRange(NewPS.Speichern(False, True))

                '2. Indikation erstellen
                Dim PSI As New PsIndikation(Data.Betriebsmittel.PSIndikationen)
                PSI.CreateNewId()
                ' Same fixed-Id scheme as the product: BetriebsId followed by a literal tail.
                PSI.Id = Guid.Parse(Data.BetriebsId & "EAA-AAAA-AAAA-0013-202401AAAAAA")
                PSI.Name = "Apfelwickler"
                PSI.ZulassungNr = "2024-01"
                PSI.Regelmenge = "0, 5 l/ha m Kh"
                PSI.Wartezeit = "F"
                PSI.AbstandEH = "D"
                PSI.ZulassungsEnde = CDate("06.09.2024")
                PSI.Zulassungsart = 6
                PSI.MaxAnwendung = 10
                PSI.MaxKultur = 10
                PSI.PSmittel = NewPS
                PSI.Hoehenbezug = True

                Query.AddRange(PSI.Speichern(False, True))

                'Zu Kulturen Zuordnen
                Dim ZO As New KulturZuOrdnungen.KulturZuOrdnung(Data.Betriebsmittel.KulturZuodrdnungen)
                ZO.CreateNewId()
                ZO.PSKultur = Data.Stammdaten.PSKultur.GetElement("NNNOK")
                ZO.Indikation = PSI
                Query.AddRange(ZO.Speichern(False, True))

                ZO = New KulturZuOrdnungen.KulturZuOrdnung(Data.Betriebsmittel.KulturZuodrdnungen)
                ZO.CreateNewId()
                ZO.PSKultur = Data.Stammdaten.PSKultur.GetElement("MABSD")
                ZO.Indikation = PSI
                Query.AddRange(ZO.Speichern(False, True))

                ZO = New KulturZuOrdnungen.KulturZuOrdnung(Data.Betriebsmittel.KulturZuodrdnungen)
                ZO.CreateNewId()
                ZO.PSKultur = Data.Stammdaten.PSKultur.GetElement("PYUCO")
                ZO.Indikation = PSI
                Query.AddRange(ZO.Speichern(False, True))

            End If

            'PS löschen
            PS.geloescht = True
            ' The old product is flagged as deleted and saved; its row is written back, not
            ' removed.
            Query.AddRange(PS.Speichern(False, True))

            ' Bookings are moved to the product found by this registration number, not to the
            ' product created above. If no product has that number, no booking changes.
            Dim NewPS2 As PsMittel = Data.Betriebsmittel.Pflanzenschutzmittel.PSListe.Values.Where(Function(PS2) PS2.PSNummer = "00A770-00").FirstOrDefault
            If NewPS2 IsNot Nothing Then
                ' Only plant-protection collective bookings whose first date falls in the filtered
                ' year are scanned. Each detail that still points at the old product is repointed
                ' and re-saved.
                For Each Tmp In Data.Buchungen.Sammelbuchungen.SammelbuchungsListe.Values.Where(Function(S) S.FirstDate.Year = 2024 AndAlso S.Bereich = BuchungsBereich.Pflanzenschutz)
                    For Each BD In Tmp.Details
                        If BD.Mittel.Id.ToString.ToUpper.EndsWith("0003-2026AAAAAAAA") Then
                            BD.Mittel = NewPS2
                            Query.AddRange(BD.Speichern(False, True))
                        End If
                    Next
                Next
            End If

            ' Creation, deletion flag and rebooking all go out in this one call, so an exception
            ' earlier in the method writes none of them.
            Call Data.Query(Query)

        End If

    End Sub

    ''' <summary>
    ''' Adds a standard work step with a fixed Id and saves it directly instead of batching. There
    ''' is no existence check, so each run saves the same Id again.
    ''' </summary>
    Public Sub ArbeitsgangAbflammen()
        Dim Neu As New GrundDaten.Arbeitsgaenge.Arbeitsgang(Data.Grunddaten.Arbeitsgaenge)
        Neu.CreateNewId()
        Neu.Id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Arbeitsgang, 28)
        Neu.Name = "abflammen"
        Neu.Bereich = "B"
        Neu.Standard = True
        Neu.Speichern(True, True)
    End Sub

    ''' <summary>
    ''' Adds four locked control values, 301 to 304, all with the same control category and crop
    ''' category. Only 301 is tested, so if it exists none of the four is created.
    ''' </summary>
    Public Sub WeideKontrollen()

        Dim Query As New List(Of Query)

        ' The indexer yields Nothing for an unknown Id, which the check below relies on.
        Dim NewKontrolle As Kontrolle = Data.Grunddaten.KontrollWerte(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kontrolle, 301))
        If NewKontrolle Is Nothing Then
            NewKontrolle = New Kontrolle(Data.Grunddaten.KontrollWerte)
            NewKontrolle.CreateNewId()
            NewKontrolle.Id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kontrolle, 301)
            ' ReferenzID mirrors the number used to derive the Id; the blocks below repeat this
            ' for 302, 303 and 304.
            NewKontrolle.ReferenzID = 301
            NewKontrolle.Name = "Tiergesundheit"
            NewKontrolle.KontrollEH = Data.Stammdaten.DosierEH.getEinheit(29)
            NewKontrolle.KontrollKategorie = Data.Stammdaten.KontrollKategorie.GetElement(12)
            NewKontrolle.KulturKategorie = Data.Stammdaten.KulturKategorie.GetElement("F")
            NewKontrolle.Gesperrt = True

            Query.AddRange(NewKontrolle.Speichern(False, True))

            NewKontrolle = New Kontrolle(Data.Grunddaten.KontrollWerte)
            NewKontrolle.CreateNewId()
            NewKontrolle.Id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kontrolle, 302)
            NewKontrolle.ReferenzID = 302
            NewKontrolle.Name = "Zaunspannung"
            ' Only this control uses unit 36; the other three use unit 29.
            NewKontrolle.KontrollEH = Data.Stammdaten.DosierEH.getEinheit(36)
            NewKontrolle.KontrollKategorie = Data.Stammdaten.KontrollKategorie.GetElement(12)
            NewKontrolle.KulturKategorie = Data.Stammdaten.KulturKategorie.GetElement("F")
            NewKontrolle.Gesperrt = True
            Query.AddRange(NewKontrolle.Speichern(False, True))

            NewKontrolle = New Kontrolle(Data.Grunddaten.KontrollWerte)
            NewKontrolle.CreateNewId()
            NewKontrolle.Id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kontrolle, 303)
            NewKontrolle.ReferenzID = 303
            NewKontrolle.Name = "Wasser"
            NewKontrolle.KontrollEH = Data.Stammdaten.DosierEH.getEinheit(29)
            NewKontrolle.KontrollKategorie = Data.Stammdaten.KontrollKategorie.GetElement(12)
            NewKontrolle.KulturKategorie = Data.Stammdaten.KulturKategorie.GetElement("F")
            NewKontrolle.Gesperrt = True
            Query.AddRange(NewKontrolle.Speichern(False, True))

            NewKontrolle = New Kontrolle(Data.Grunddaten.KontrollWerte)
            NewKontrolle.CreateNewId()
            NewKontrolle.Id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kontrolle, 304)
            NewKontrolle.ReferenzID = 304
            NewKontrolle.Name = "Futter"
            NewKontrolle.KontrollEH = Data.Stammdaten.DosierEH.getEinheit(29)
            NewKontrolle.KontrollKategorie = Data.Stammdaten.KontrollKategorie.GetElement(12)
            NewKontrolle.KulturKategorie = Data.Stammdaten.KulturKategorie.GetElement("F")
            NewKontrolle.Gesperrt = True
            Query.AddRange(NewKontrolle.Speichern(False, True))

            Data.Query(Query)
        End If
    End Sub

    ''' <summary>
    ''' Gives every plot without a main crop the crop with value 219 as its main crop, and also as
    ''' its previous crop where that is empty.
    ''' </summary>
    Public Sub SchlaegeOhneKultur()
        ' Falls back to the singleton when Data is not yet assigned; the other methods here use
        ' Data without this check.
        If Data Is Nothing Then Data = Daten.Instance
        Dim Query As New List(Of Query)
        Dim VorNachKultur As Kultur = Nothing

        For Each Schlag In Data.Grunddaten.Schlaege.SchlagListe.Values
            If Schlag.Hauptkultur Is Nothing Then
                ' The crop is looked up on the first plot that needs it and then reused. If the
                ' lookup returns Nothing, the plot is saved with no main crop and the lookup
                ' repeats on the next plot.
                If VorNachKultur Is Nothing Then VorNachKultur = Data.Grunddaten.Kulturen(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kultur, 219))
                Schlag.Hauptkultur = VorNachKultur
                If Schlag.Vorkultur Is Nothing Then Schlag.Vorkultur = VorNachKultur

                Query.AddRange(Schlag.Speichern(False, True))
            End If
        Next

        ' Data.Query is skipped when no plot changed.
        If Query.Count > 0 Then Data.Query(Query)
    End Sub


    ''' <summary>
    ''' Renames one crop group (369) and one crop (70), each saved directly; a missing record is
    ''' skipped.
    ''' </summary>
    Public Sub Lollo()
        Dim KultGr As KulturGruppe = Data.Grunddaten.KulturGruppen(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.KulturGruppe, 369))
        If KultGr IsNot Nothing Then
            KultGr.Name = "Lollo Bionda"
            KultGr.Speichern(True, True)
        End If

        Dim Kult As Kultur = Data.Grunddaten.Kulturen(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kultur, 70))
        If Kult IsNot Nothing Then
            Kult.Name = "Hopfen"
            Kult.Speichern(True, True)
        End If

    End Sub

    ''' <summary>
    ''' Restructures pea crop groups in one batch. It renames group 92, creates group 93 and moves
    ''' crop 92 into it. It moves crops and seed varieties from group 156 to 85 and from 139 to 103,
    ''' then deletes groups 156 and 139.
    ''' </summary>
    Public Sub KulturumbauErbseDill()

        Try

            Dim Query As New List(Of Query)
            'Markerbse Untrkulturgruppe
            Dim MK As KulturGruppe = Data.Grunddaten.KulturGruppen(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.KulturGruppe, 92))
            ' Group 92 must exist: if the lookup returns Nothing, this line throws, the Catch logs
            ' it, and nothing is written.
            MK.Name = "Markerbse"
            MK.PSCode = "PIBSM"
            Query.AddRange(MK.Speichern(False, True))

            'Zuckererbse Einfügen
            Dim ZE As New KulturGruppe(Data.Grunddaten.KulturGruppen)
            ZE.CreateNewId()
            ZE.Id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.KulturGruppe, 93)
            Dim Art As DatenbankArt = Data.Grunddaten.KulturGruppen.Tabelle.DatenbankArt
            ' A DELETE for Id 93 is queued ahead of the insert, so the save does not meet a row
            ' left by an earlier run. Table name and Id literal are formatted for the current
            ' database type.
            Query.Add(New Query($"DELETE FROM {Datenbank.Query.getTabellenname(Art, "kulturgruppe")} WHERE Id = {Datenbank.Query.getIdColumn(Art, ZE.Id.Value)}", Art, Nothing, False))
            ' The new group is its own work group.
            ZE.ArbeitsGruppenID = ZE
            ZE.Name = "Zuckererbse"
            ZE.PSCode = "PIBSZ"
            ZE.ECGruppe = 7
            ZE.KulturKategorie = Data.Stammdaten.KulturKategorie.GetElement(4)
            ZE.Standard = True
            ZE.Humuswirkung = 0
            Query.AddRange(ZE.Speichern(False, True))

            Dim Kul As Kultur = Data.Grunddaten.Kulturen(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kultur, 92))
            Kul.Name = "Zuckererbse"
            Kul.Kulturgruppe = ZE
            Query.AddRange(Kul.Speichern(False, True))


            Dim HS As KulturGruppe = Data.Grunddaten.KulturGruppen(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.KulturGruppe, 85))

            Dim KG As KulturGruppe = Data.Grunddaten.KulturGruppen(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.KulturGruppe, 156))

            ' Without group 156 the method returns here, and everything queued above, including
            ' the new group 93, is discarded unwritten.
            If KG Is Nothing Then Exit Sub

            ' Deferred LINQ query, evaluated during the For Each; setting Kulturgruppe inside the
            ' loop changes elements, not the collection being enumerated.
            Dim Kulturen = From k In Data.Grunddaten.Kulturen.KulturListe.Values
                           Where (k.Kulturgruppe Is KG)

            For Each K In Kulturen
                K.Kulturgruppe = HS
                Query.AddRange(K.Speichern(False, True))
            Next

            'Untergruppe Markerbse 
            Dim Sorten = From S In Data.Betriebsmittel.Saatgut.SortenListe.Values
                         Where S.KulturGruppe Is KG


            For Each S In Sorten
                S.KulturGruppe = HS
                Query.AddRange(S.Speichern(False, True))
            Next

            Dim ZE_HG As KulturGruppe = Data.Grunddaten.KulturGruppen(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.KulturGruppe, 103))

            ' Group 139 is optional. The Where clauses test it for Nothing, so a missing group
            ' leaves both loops below empty and is not added to the deletions.
            Dim KGZE As KulturGruppe = Data.Grunddaten.KulturGruppen(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.KulturGruppe, 139))

            Dim KultKGZE = From k In Data.Grunddaten.Kulturen.KulturListe.Values
                           Where KGZE IsNot Nothing AndAlso (k.Kulturgruppe Is KGZE)

            For Each K In KultKGZE
                K.Kulturgruppe = ZE_HG
                Query.AddRange(K.Speichern(False, True))
            Next

            'Untergruppe Zuckererbse austauschen
            Dim SortenZe = From S In Data.Betriebsmittel.Saatgut.SortenListe.Values
                           Where KGZE IsNot Nothing AndAlso S.KulturGruppe Is KGZE


            For Each S In SortenZe
                S.KulturGruppe = ZE_HG
                Query.AddRange(S.Speichern(False, True))
            Next

            ' KG cannot be Nothing here because of the earlier Exit Sub.
            Dim LoescheGruppen As New List(Of Guid) From {KG.Id.Value}
            If KGZE IsNot Nothing Then LoescheGruppen.Add(KGZE.Id.Value)
            Dim LoescheAbfragen As New List(Of Query)

            ' Art is re-read from the crop table, while the DELETE still targets the kulturgruppe
            ' table name.
            Art = Data.Grunddaten.Kulturen.Tabelle.DatenbankArt

            For Each Id In LoescheGruppen
                Dim Feld As String = $"DELETE From {Datenbank.Query.getTabellenname(Art, "kulturgruppe")} Where (Id) = {Datenbank.Query.getIdColumn(Art, Id)}"
                Dim NQ As New Query(Feld, Data.Grunddaten.Kulturen.Tabelle.DatenbankArt, Nothing, False)
                LoescheAbfragen.Add(NQ)
            Next

            ' Deletions come after all reassignment queries, so members leave the groups before
            ' the groups are removed, as long as Data.Query runs the list in order.
            Query.AddRange(LoescheAbfragen)

            Data.Query(Query)

        Catch ex As Exception
            Print.Fehler("PostDatenUpdate -> Kulturumbau Erbse Dill" & vbNewLine & ex.ToString)
        End Try

    End Sub




    ''' <summary>
    ''' Re-saves every employee without changing any field here, collecting the queries from the
    ''' one-argument Speichern overload into one Data.Query call.
    ''' </summary>
    Public Sub MArechte()
        Dim Query As New List(Of Query)
        For Each MA In Data.Grunddaten.Mitarbeiter.MitarbeiterListe.Values
            Query.AddRange(MA.Speichern(False))
        Next
        Data.Query(Query)
    End Sub


    Public Sub ValnoniaMAppen()
        ' The mapping object is built from the master data and queried once per crop with its
        ' AltId.
        Dim BD As New ValnoniaMapping(Data.Stammdaten)
        Dim Query As New List(Of Query)
        For Each Kult In Data.Grunddaten.Kulturen.KulturListe.Values
            ' Crops without a mapping for their AltId keep their current ValnoniaKultur and are
            ' not saved.
            Dim B As ValnoniaKultur = BD.GetValnoniaMapping(Kult.AltId)
            If B IsNot Nothing Then
                Kult.ValnoniaKultur = B
                Query.AddRange(Kult.Speichern(False, True))
            End If
        Next

        Data.Query(Query)
    End Sub

    ''' <summary>
    ''' Sets MehrereBedarfswerte on six crops given by their UUID values; a value with no crop found
    ''' is skipped, and Data.Query runs even if nothing was queued.
    ''' </summary>
    Public Sub MehrereDungBedarfsWerte()
        Dim Query As New List(Of Query)
        Dim KulturIDs As New List(Of Integer) From {67, 103, 110, 353, 354, 355}

        For Each KU In KulturIDs
            Dim Kult As Kultur = Data.Grunddaten.Kulturen(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kultur, KU))
            If Kult IsNot Nothing Then
                Kult.MehrereBedarfswerte = True
                Query.AddRange(Kult.Speichern(False, True))

            End If
        Next
        Data.Query(Query)
    End Sub

    ''' <summary>
    ''' Swaps the two comma-separated numbers in each space-separated pair of partfield reference
    ''' points, e.g. "10.5,52.1 11.2,53.0" becomes "52.1,10.5 53.0,11.2". Each run swaps again, so a
    ''' second run restores the original order.
    ''' </summary>
    Public Sub UpdateGeoPos()
        Dim Query As New List(Of Query)
        For Each Pos In Data.Grunddaten.GeoDaten.GeometrieListe.Values
            If Pos.LinienTyp = GeoDetailTyp.PartfieldReferencPoint Then
                ' Trim removes only outer spaces. Doubled inner spaces give empty items, and any
                ' item without a comma makes tmp(1) throw. Components beyond the second are
                ' dropped.
                Dim Liste() As String = Pos.GData.Trim.Split(" "c)


                Dim SB As New StringBuilder
                For Each M In Liste
                    Dim tmp() As String = M.Split(","c)
                    SB.AppendFormat("{0},{1} ", tmp(1), tmp(0))
                Next
                ' The trailing space left by the format string is trimmed before saving.
                Pos.GData = SB.ToString.Trim
                Query.AddRange(Pos.Speichern(False))

            End If
        Next
        If Query.Count > 0 Then Data.Query(Query)
    End Sub

End Class
