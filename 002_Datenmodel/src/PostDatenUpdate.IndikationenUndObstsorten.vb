' Brings the loaded data set up to date through one-off maintenance routines. They seed control
' values and fruit varieties, carry fields and machine costs into the next year, and refresh
' plant-protection indications from the MySQL table psindikation. They also soft-delete AgriRouter
' terminals and fill in missing document types and copper contents. Most routines follow one
' pattern: walk an in-memory list on the shared Data object, change or create objects, collect the
' Query objects from Speichern or UpdateQuery, and run the whole batch with one Data.Query call.
' AddKontrolle is the exception; it only appends to querysKO, and the caller must run those
' queries.
Imports System.Text
Imports Datenmodel.Datenbank
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.KontrollWerte
Imports Datenmodel.Stammdaten
Imports Datenmodel.Stuff

Partial Public Class PostDatenUpdate



#Region "Aufträge KOntrollwerte"

    ''' <summary>
    ''' Builds a locked control entry whose key is derived from the numeric Id through
    ''' GetUUIDfromValue, so the entry can be found again by that number, while ReferenzID keeps the
    ''' raw number. The crop group is looked up the same way, from its number. The save queries are
    ''' only queued in querysKO and are not executed here.
    ''' </summary>
    Private Sub AddKontrolle(Id As Integer, Name As String, EH As Integer, KontrolleKategorie As Integer, KulturKategorie As Integer, KulturGruppe As Integer)

        Dim K As New Kontrolle(Data.Grunddaten.KontrollWerte)
        K.CreateNewId()
        K.Insert = True
        ' Replaces the id created by CreateNewId, so the stored key follows the numeric Id and not
        ' a fresh one.
        K.Id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kontrolle, Id, Nothing)
        K.ReferenzID = Id
        K.Name = Name
        K.KontrollEH = Data.Stammdaten.DosierEH.getEinheit(EH)

        K.KontrollKategorie = Data.Stammdaten.KontrollKategorie.GetElement(KontrolleKategorie)
        K.KulturKategorie = Data.Stammdaten.KulturKategorie.GetElement(KulturKategorie)
        K.KulturGruppe = Data.Grunddaten.KulturGruppen(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.KulturGruppe, KulturGruppe, Nothing))
        K.Gesperrt = True
        ' Speichern returns the queries and does not run them; they stay in querysKO until the
        ' caller executes them.
        querysKO.AddRange(K.Speichern(False, False, Nothing))

    End Sub

#End Region

#Region "Neu Sorten"

    Private Sub NeueObstSorten26()

        ' Variety 2001 acts as a marker for the whole list: if it already exists in Saatgut, the
        ' batch counts as inserted and the routine exits, so repeated calls do not insert it
        ' twice.
        Dim Beispiel = Data.Betriebsmittel.Saatgut(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Sorte, 2001, Nothing))

        If Beispiel IsNot Nothing Then Exit Sub

        ' Keys are reference numbers that become UUIDs below; the numeric range of each key also
        ' selects its crop group.
        Dim sorten As New Dictionary(Of Integer, String) From {
            {1401, "Abate Fetel"},
            {1403, "Apfelgut B18"},
            {1404, "Apfelgut B30"},
            {1405, "Carmen"},
            {1407, "Champirac"},
            {1412, "Dessertnaja"},
            {1413, "Fred"},
            {1414, "Frühe von Trévoux"},
            {1415, "Gellerts Butterbirne"},
            {1416, "Gerburg"},
            {1417, "Gräfin Gepa"},
            {1418, "Gräfin von Paris"},
            {1420, "Harrow Crisp"},
            {1422, "Harrow Gold"},
            {1425, "Isolda"},
            {1426, "Kaiser Alexander"},
            {1428, "Packhams Triumph"},
            {1429, "Pierre Corneille"},
            {1430, "Schöne Helene"},
            {1431, "Talgar beauty"},
            {1432, "Thimo"},
            {1433, "Uta"},
            {1701, "Topfirst"},
            {1702, "Aprimira"},
            {1703, "Auerbacher"},
            {1710, "Franzi"},
            {1712, "Hanka"},
            {1713, "Haroma"},
            {1715, "Herman"},
            {1716, "Jofella"},
            {1717, "Jojo"},
            {1718, "Julika"},
            {1719, "Juna"},
            {1720, "Katinka"},
            {1721, "Moni"},
            {1722, "Nancy Mirabelle"},
            {1726, "Resi"},
            {1727, "Tegera"},
            {1728, "Top"},
            {1729, "Topend Plus"},
            {1730, "Topfive"},
            {1731, "Tophit Plus"},
            {1732, "Topking"},
            {1733, "Topper"},
            {1734, "Toptaste"},
            {1735, "Valjevka"},
            {1736, "Vroni"},
            {2001, "Verdi"},
            {2002, "Rumba"},
            {2003, "Falco"},
            {2004, "Sonsation"},
            {2005, "Faith"},
            {2006, "Cadenza"},
            {2007, "Soanta"},
            {2008, "Elsanta"},
            {2009, "Twist"},
            {2010, "Clery"},
            {2011, "Asia"},
            {2012, "Malvina"},
            {2013, "Rosaria"},
            {2014, "Ostara"},
            {2015, "Ravellia"},
            {2016, "Glorielle"},
            {2017, "Rendezvous"}
            }

        Dim querys As New List(Of Query)

        For Each eintrag In sorten

            Dim GruppeId As Integer
            ' Ranges pick the group: keys below 1700 get 402 (1401 gives 402), 1700 to 1999 get
            ' 413 (1722 gives 413), and 2000 and above get 67 (2008 gives 67).
            If eintrag.Key < 1700 Then
                GruppeId = 402
            ElseIf eintrag.Key < 2000 Then
                GruppeId = 413
            Else

                GruppeId = 67
            End If

            Dim S As New Betriebsmittel.Sorten.Sorte(Data.Betriebsmittel.Saatgut)
            S.CreateNewId()

            S.Name = eintrag.Value
            ' Overwrites the id from CreateNewId with the one derived from the key, so the marker
            ' check above finds variety 2001 on later runs.
            S.Id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Sorte, eintrag.Key, Nothing)
            S.Gewichtung = 1
            S.TKG = 0
            S.Keimfaehigkeit = 0
            S.KulturGruppe = Data.Grunddaten.KulturGruppen(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.KulturGruppe, GruppeId, Nothing))
            ' Dosing and price units both come from the unit named "Pfl."; weight of a thousand
            ' grains and germination rate are left at 0.
            S.DosierEH = Data.Stammdaten.DosierEH.getEinheit("Pfl.")
            S.PreisEH = Data.Stammdaten.PreisEH.getEinheit("Pfl.")
            S.Gruppe = GruppeId

            querys.AddRange(S.Speichern(False, True, Nothing))
        Next

        ' All variety inserts run together in one batch.
        Data.Query(querys, False, False)

    End Sub

#End Region

#Region "Neue Schläge"
    ''' <summary>
    ''' For each non-deleted 2025 field that no non-deleted 2026 field points back to through
    ''' Vorschlag, creates a follow-up copy with harvest year 2026. The match uses Is, so it needs
    ''' the very same object instance, not an equal one.
    ''' </summary>
    Private Sub SchlaegeJahreswechselNachpflegen()

        Try


            Dim Schlaege25 = Data.Grunddaten.Schlaege.SchlagListe.Values.Where(Function(S) S.geloescht = False AndAlso S.Erntejahr = 2025).ToList()
            Dim Schlaege26 = Data.Grunddaten.Schlaege.SchlagListe.Values.Where(Function(S) S.geloescht = False AndAlso S.Erntejahr = 2026).ToList()

            Dim Querys As New List(Of Query)

            For Each S25 In Schlaege25

                ' Searches the 2026 list once per 2025 field, so the cost grows with the product
                ' of both list sizes.
                Dim S26 = Schlaege26.Where(Function(S) S.Vorschlag Is S25).FirstOrDefault()

                If S26 Is Nothing Then
                    S26 = S25.FolgeKopie(False)
                    S26.Erntejahr = 2026
                    Querys.AddRange(S26.Speichern(False, True, Nothing))
                End If

            Next

            Debug.WriteLine(String.Format("SL25:  {0}, SL26: {1}, Querys: {2}", Schlaege25.Count, Schlaege26.Count, Querys.Count))
            Data.Query(Querys, False, False)

        Catch ex As Exception
            ' Any exception ends the routine with a message box; if it happens before the batch
            ' call, none of the collected queries run.
            MsgBox(ex.ToString)
        End Try


    End Sub

#End Region

#Region "Indikationen Repair"
    ''' <summary>
    ''' Starts the repair on the thread pool and returns at once; callers do not wait for it, and
    ''' its exceptions do not reach them.
    ''' </summary>
    Public Sub IndikationenRepair()

        Task.Run(Sub() indiRepair())

    End Sub

    Private Sub indiRepair()

        ' The background path can start before Data is set, so it falls back to Daten.Instance(0).
        If Data Is Nothing Then Data = Daten.Instance(0)

        Dim sb As New StringBuilder
        ' Builds an OR list of the ids of all indications with a blank name; two such ids give
        ' "Where (Id='a' OR Id='b');".
        sb.Append("SELECT * FROM PSMittel.psindikation Where (")

        ' bef records whether any id was appended. It decides whether " OR " is needed before the
        ' next id, and it stops an empty "()" clause from being sent.
        Dim bef As Boolean
        For Each indi In Data.Betriebsmittel.PSIndikationen.IndikationsListe.Values
            If String.IsNullOrWhiteSpace(indi.Name) Then
                If bef Then sb.Append(" OR ")
                sb.Append($"Id='{indi.Id}'")
                bef = True
            End If
        Next
        sb.Append(");")

        If bef Then

            Dim Querys As New List(Of Query)

            Dim Tabelle = Data.Query(New Query(sb.ToString(), DatenbankArt.Mysql, Nothing, False), False, False)

            If Tabelle IsNot Nothing Then
                For Each row In Tabelle.Rows
                    ' Each database row becomes a fresh PsIndikation. SetClone is called on it
                    ' before Speichern, and the result is queued for saving.
                    Dim indi As Betriebsmittel.PsIndikation = Data.Betriebsmittel.PSIndikationen.createFromDataRow(New Betriebsmittel.PsIndikation(Data.Betriebsmittel.PSIndikationen), row)
                    indi.SetClone()
                    Querys.AddRange(indi.Speichern(False, True, Nothing))
                Next
            End If

            Data.Query(Querys, False, False)

        End If


    End Sub
#End Region

#Region "Indikationen Anwendungen in DB"


    ''' <summary>
    ''' Loads the whole psindikation table into a dictionary keyed by Id. For each in-memory
    ''' indication with the same Id, it copies the application fields from the row and queues an
    ''' UpdateQuery. Indications missing from the table are left unchanged.
    ''' </summary>
    Private Sub IndiAnwendungen()

        Dim start = Now()

        Dim sb As New StringBuilder

        sb.Append("SELECT * FROM PSMittel.psindikation;")
        Dim Tabelle = Data.Query(New Query(sb.ToString(), DatenbankArt.Mysql, Nothing, False), False, False)

        Dim indikationenDatenbank As New Dictionary(Of Guid, Betriebsmittel.PsIndikation)

        If Tabelle IsNot Nothing Then
            For Each row In Tabelle.Rows
                Dim indi As Betriebsmittel.PsIndikation = Data.Betriebsmittel.PSIndikationen.createFromDataRow(New Betriebsmittel.PsIndikation(Data.Betriebsmittel.PSIndikationen), row)
                ' Assigning through the indexer means a repeated Id keeps the last row read and
                ' does not throw.
                indikationenDatenbank(indi.Id.Value) = indi
            Next
        End If


        Dim Querys As New List(Of Query)

        For Each Indi In Data.Betriebsmittel.PSIndikationen.IndikationsListe.Values

            ' Id.Value requires every in-memory indication to have an Id; a missing one throws
            ' here.
            If indikationenDatenbank.ContainsKey(Indi.Id.Value) Then

                Dim Vergleich = indikationenDatenbank(Indi.Id.Value)

                Indi.MaxKultur = Vergleich.MaxKultur
                Indi.AbstandEH = Vergleich.AbstandEH
                Indi.Aufwand = Vergleich.Aufwand
                Indi.Wartezeit = Vergleich.Wartezeit
                Indi.ZeitpunktCODE = Vergleich.ZeitpunktCODE

                Querys.Add(Indi.UpdateQuery)
            End If

        Next

        Data.Query(Querys, True, False)

        ' Elapsed milliseconds divided by 1000 gives seconds, so 2500 ms prints as 2.5.
        Debug.WriteLine($"Es wurden {Querys.Count} Indikationen aktuallisiert in {(Now - start).TotalMilliseconds / 1000} Sekunden")

    End Sub

    ''' <summary>
    ''' Same refresh pattern as IndiAnwendungen, but it reads only rows with Von &gt;= 0 or Bis &gt;
    ''' 0 and copies only Von and Bis.
    ''' </summary>
    Private Sub IndikationenAbrufen()

        Dim start = Now()

        Dim sb As New StringBuilder

        sb.Append("SELECT * FROM PSMittel.psindikation Where ((Von >= 0 ) OR (Bis > 0));")
        Dim dies = Data.Query(New Query(sb.ToString(), DatenbankArt.Mysql, Nothing, False), False, False)

        Dim indikationenDatenbank As New Dictionary(Of Guid, Betriebsmittel.PsIndikation)

        If dies IsNot Nothing Then
            For Each row In dies.Rows
                Dim indi As Betriebsmittel.PsIndikation = Data.Betriebsmittel.PSIndikationen.createFromDataRow(New Betriebsmittel.PsIndikation(Data.Betriebsmittel.PSIndikationen), row)
                indikationenDatenbank(indi.Id.Value) = indi
            Next
        End If


        Dim Querys As New List(Of Query)

        For Each Indi In Data.Betriebsmittel.PSIndikationen.IndikationsListe.Values

            If indikationenDatenbank.ContainsKey(Indi.Id.Value) Then

                Dim Vergleich = indikationenDatenbank(Indi.Id.Value)

                Indi.Von = Vergleich.Von
                Indi.Bis = Vergleich.Bis

                Querys.Add(Indi.UpdateQuery)
            End If

        Next

        Data.Query(Querys, True, False)

        Debug.WriteLine($"Es wurden {Querys.Count} Indikationen aktuallisiert in {(Now - start).TotalMilliseconds / 1000} Sekunden")

    End Sub

#End Region

#Region "Terminas AgriRotuer"
    ''' <summary>
    ''' Soft-deletes every AgriRouter terminal that is not already flagged as deleted; the batch
    ''' runs only if at least one terminal changed.
    ''' </summary>
    Private Sub AgriRouterLöschen()

        Dim Querys As New List(Of Query)

        For Each TE In Data.Grunddaten.Terminal.TerminalListe.Values
            If TE.GeraeteTyp = GeraeteTypen.AgriRouter AndAlso TE.geloescht <> True Then
                TE.geloescht = True
                Querys.AddRange(TE.Speichern(False, True, Nothing))
            End If
        Next

        If Querys.Count > 0 Then Data.Query(Querys, False, False)
    End Sub
#End Region

#Region "Schlag in Volgejahr"

    ''' <summary>
    ''' Unlike SchlaegeJahreswechselNachpflegen, this version does not filter out deleted fields. It
    ''' drops from the 2025 list every field that a 2026 field names as Vorschlag, then copies each
    ''' remaining field into 2026.
    ''' </summary>
    Private Sub SchlagImVolgejahr()
        Dim Schlaege25 = Data.Grunddaten.Schlaege.SchlagListe.Values.Where(Function(S) S.Erntejahr = 2025).ToList()
        Dim Schlaege26 = Data.Grunddaten.Schlaege.SchlagListe.Values.Where(Function(S) S.Erntejahr = 2026).ToList()

        Debug.WriteLine($"Schläge 25 {Schlaege25.Count} start")

        ' The loop variable walks the 2026 fields; List.Remove drops the first matching entry and
        ' ignores fields that are not in the list.
        For Each S25 In Schlaege26
            Dim SV = S25.Vorschlag
            If SV IsNot Nothing Then Schlaege25.Remove(SV)
        Next

        Debug.WriteLine($"Schläge 25 {Schlaege25.Count} hinterher")

        Dim querys As New List(Of Query)

        For Each Schlag In Schlaege25

            Dim Kopie = Schlag.FolgeKopie(False)
            ' The copy starts clean: booking assignments removed, use number 0, both flags false,
            ' comment cleared and marked active.
            Kopie.BuchungsZuordnungen.Clear()
            Kopie.Erntejahr = 2026
            Kopie.NutzNummer = 0
            Kopie.ErnterestVKweg = False
            Kopie.NminSpaet = False
            Kopie.Kommentar = Nothing
            Kopie.Aktiv = True

            querys.AddRange(Kopie.Speichern(False, True, Nothing))
            Debug.WriteLine($"{querys.Count} {Kopie.SchlagNr}  {Kopie.Name}")
        Next

        Data.Query(querys, False, False)

    End Sub

#End Region

#Region "Maschinengemeinschaft"

    ''' <summary>
    ''' Takes the latest year in the cost list and steps down to 2023, filling the previous year for
    ''' each year. Max throws on an empty list, and the empty Catch then ends the routine silently.
    ''' If the latest year is below 2023, the loop does not run.
    ''' </summary>
    Private Sub MaschinenKosten()

        Try
            Dim max = Data.Grunddaten.JahreskostenMaschinen.JahresKostenListe.Values.Max(Function(J) J.Jahr)

            For x As Integer = max To 2023 Step -1
                MaschinenKostenVorjahr(x)
            Next
        Catch

        End Try



    End Sub


    ''' <summary>
    ''' For each cost record of Jahr, looks for a Jahr-1 record of the same machine instance. If
    ''' none exists, it clones the record with a new id and the year lowered by one, so a 2025
    ''' record without a 2024 match yields a 2024 copy. Exceptions are swallowed, and queries
    ''' collected before the failure are not run.
    ''' </summary>
    Private Sub MaschinenKostenVorjahr(Jahr As Integer)

        Try

            Dim Querys As New List(Of Query)
            Dim MaschinenKostenListe = Data.Grunddaten.JahreskostenMaschinen.JahresKostenListe.Values.Where(Function(J) J.Jahr = Jahr).ToList

            For Each Jahreskosten In MaschinenKostenListe
                ' Costs match on the machine.
                Dim vorjahr = Data.Grunddaten.JahreskostenMaschinen.JahresKostenListe.Values.FirstOrDefault(Function(J) J.Jahr = (Jahr - 1) AndAlso J.Maschine Is Jahreskosten.Maschine)
                If vorjahr Is Nothing Then
                    vorjahr = Jahreskosten.Clone(Nothing)
                    vorjahr.CreateNewId()
                    vorjahr.Jahr -= 1
                    Querys.AddRange(vorjahr.Speichern(False, True, Nothing))
                End If
            Next

            Data.Query(Querys, False, False)
        Catch ex As Exception

        End Try

    End Sub
#End Region

#Region "Symedex"


    Private Sub SymedexMeldungen()

        Dim Querys As New List(Of Query)


        ' Only sent log entries with no document type are touched, so entries that already have a
        ' type keep it.
        Dim Logs = Data.Grunddaten.KommunikationsLog.LogListe.Values.Where(Function(MLog) MLog.Gesendet = True AndAlso MLog.DokumentTyp Is Nothing)

        For Each Log In Logs
            Log.DokumentTyp = Data.Stammdaten.DokumentTyp.GetElement(41)
            Querys.AddRange(Log.Speichern(False, True, Nothing))
        Next


        If Querys.Count > 0 Then Data.Query(Querys, False, False)

    End Sub

#End Region

#Region "Kupfer Gehalte"

    Private Sub KupferGehalte()

        Dim Querys As New List(Of Query)
        For Each psmittel In Data.Betriebsmittel.Pflanzenschutzmittel.PSListe.Values

            ' Fills the copper content only where it is still 0, so values already entered are not
            ' overwritten.
            If Data.KupferGehalte.KupferMittel.ContainsKey(psmittel.Id.Value) AndAlso psmittel.CuGehalt = 0 Then
                psmittel.CuGehalt = Data.KupferGehalte.KupferMittel(psmittel.Id.Value).Reinkupfer
                Querys.AddRange(psmittel.Speichern(False, False, Nothing))
            End If

        Next

        If Querys.Count > 0 Then Data.Query(Querys, False, False)

    End Sub

#End Region

    Private Function getVersionInt(ByVal version As String) As Integer

        If String.IsNullOrWhiteSpace(version) OrElse version.Contains(".") = False Then Return 0
        If version.Split(".").Length < 3 Then Return 0

        version = version.Split(".")(0) & "." & version.Split(".")(1) & "." & version.Split(".")(2)
        Dim t() = version.Split(".")
        If t.Length < 3 Then Return 0

        Return CInt(t(0)) * 1000000 + CInt(t(1)) * 1000 + CInt(t(2))

    End Function


End Class
