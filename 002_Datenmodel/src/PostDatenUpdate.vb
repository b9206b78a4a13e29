' Brings a stored database up to the current data version and runs one-off repair and import
' routines over crop-protection and master data. PrüfeDatenbank puts the data into the Data field,
' reads a version number from a setting, runs every step whose threshold is above that number in
' ascending order, then stores Version. A second setting compares the stored program version with
' the running one. Most repair methods read rows from the PSMittel MySQL schema and change the
' matching in-memory objects. They collect the save queries those objects return and send them in
' one batch at the end. Some steps go to subscribers through CallExtern or start on background
' tasks with Task.Run.
Imports System.Text
Imports System.Windows.Data
Imports Datenmodel.Stuff

Partial Public Class PostDatenUpdate
    ''' <summary>
    ''' Set by PrüfeDatenbank; the other methods here read their lists through it.
    ''' </summary>
    Private Data As Daten
    Public Event Progress As ProgressEventHandler
    ''' <summary>
    ''' Raised to hand a step to its subscribers; with no handler attached, RaiseEvent does nothing
    ''' and that step has no effect.
    ''' </summary>
    Public Event CallExtern As CallExternEventHandler
    ''' <summary>
    ''' Class-level save-query list that KontrollenAnlegen sends in one batch.
    ''' </summary>
    Private querysKO As New List(Of Datenbank.Query)
    Private Kulturliste As Dictionary(Of Guid, UpdateKultur)
    ''' <summary>
    ''' Target data version that PrüfeDatenbank stores once its steps are through. Raising it only
    ''' matters together with a new step guarded by a check below the new number.
    ''' </summary>
    Public Shared Version As Integer = 57

    Friend Sub PrüfeDatenbank(PData As Daten)
        Try

            Data = PData
            ' The data version lives in the setting whose id is derived from 1. If it doesn't
            ' exist yet, a new one with value 0 is made in memory; the version write at the end is
            ' what saves it.
            Dim settingid As Guid = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Setting, 1)
            Dim versionSetting As GrundDaten.Settings.Setting
            If PData.Grunddaten.Settings.SettingsListe.ContainsKey(settingid) Then
                versionSetting = PData.Grunddaten.Settings(settingid)
            Else
                versionSetting = New GrundDaten.Settings.Setting(PData.Grunddaten.Settings)
                versionSetting.CreateNewId()
                versionSetting.Id = settingid
                versionSetting.Wert = 0
            End If

            ' Every check reads the same starting value, and nothing in this method changes
            ' versionSetting before the final write. A database at 45 therefore runs every step
            ' from the check below 46 onward in one pass, while a value of 0 reaches all of the
            ' unguarded steps.
            If CDbl(versionSetting.Wert) < 1 Then
                Update1()
            End If

            If CDbl(versionSetting.Wert) < 2 Then
                Update2()
            End If

            If CDbl(versionSetting.Wert) < 3 Then
                Update3()
            End If

            If CDbl(versionSetting.Wert) < 4 Then
                Update4()
            End If
            If CDbl(versionSetting.Wert) < 5 Then
                Update5()
            End If
            If CDbl(versionSetting.Wert) < 6 Then
                Update6()
            End If
            If CDbl(versionSetting.Wert) < 7 Then
                Update7()
            End If
            If CDbl(versionSetting.Wert) < 9 Then
                Update8()
            End If
            If CDbl(versionSetting.Wert) < 10 Then
                Update10()
            End If
            If CDbl(versionSetting.Wert) < 11 Then
                Update11()
            End If
            If CDbl(versionSetting.Wert) < 12 Then
                Update12()
            End If
            If CDbl(versionSetting.Wert) < 13 Then
                Update13()
            End If
            If CDbl(versionSetting.Wert) < 14 Then
                ' This runs here, on the calling thread, so errors inside it reach the Catch at
                ' the end and the version below is not saved.
                Update14Async()
            End If
            If CDbl(versionSetting.Wert) < 16 Then
                NeueObstsorten()
                BodenprobenTo23()
            End If
            If CDbl(versionSetting.Wert) < 17 Then
                NWirkMD()
                DatumSatzADBuchung()
            End If
            If CDbl(versionSetting.Wert) < 18 Then
                ParallelMittel()
            End If
            If CDbl(versionSetting.Wert) < 19 Then
                ArbeitLaubheften()
            End If
            If CDbl(versionSetting.Wert) < 20 Then
                VolumenGewichte()
            End If
            ' With a start value of 0 only ADDatum110001 runs here; at 21 both methods run.
            If CDbl(versionSetting.Wert) < 23 Then
                ADDatum110001()
                If CDbl(versionSetting.Wert) > 0 Then
                    'Zwischen 20 oder 22 eingeflogen
                    Handarbeitsgänge()
                End If
            End If
            ' Like the checks before UpdateGemuesekulturen, the lower bound leaves out databases
            ' starting from 0, so a new database never gets these conversions.
            If CDbl(versionSetting.Wert) > 0 AndAlso CDbl(versionSetting.Wert) < 24 Then
                StärkeAbbauStufen()
            End If
            If CDbl(versionSetting.Wert) < 25 Then
                WeidehaltungVorhanden()
            End If
            If CDbl(versionSetting.Wert) < 27 Then
                SilphieDauerkultur()
                WinterKulturen()
            End If
            If CDbl(versionSetting.Wert) < 28 Then
                Strohumbau()
            End If
            If CDbl(versionSetting.Wert) < 29 Then
                Update28()
            End If
            If CDbl(versionSetting.Wert) > 0 AndAlso CDbl(versionSetting.Wert) < 31 Then
                UpdateGemuesekulturen()
                UmbauSellerie()
            End If
            If CDbl(versionSetting.Wert) < 33 Then
                UpdateGeoPos()
            End If
            If CDbl(versionSetting.Wert) < 34 Then
                MehrereDungBedarfsWerte()
                ValnoniaMAppen()
            End If
            If CDbl(versionSetting.Wert) < 35 Then
                MArechte()
            End If
            If CDbl(versionSetting.Wert) < 36 Then
                KulturumbauErbseDill()
            End If
            If CDbl(versionSetting.Wert) < 36 Then
                HopfenUmbau()
            End If
            If CDbl(versionSetting.Wert) < 37 Then
                Lollo()
            End If
            If CDbl(versionSetting.Wert) < 38 Then
                WeideKontrollen()
            End If
            If CDbl(versionSetting.Wert) < 39 Then
                ArbeitsgangAbflammen()
            End If
            If CDbl(versionSetting.Wert) < 40 Then
                FÖKo24()
            End If
            If CDbl(versionSetting.Wert) < 41 Then
                ' UmbauSellerie is also reached through the check below 31, so a database between
                ' 1 and 30 runs it twice in one pass.
                UmbauSellerie()
            End If
            If CDbl(versionSetting.Wert) < 41 Then
                Quassia()
            End If
            If CDbl(versionSetting.Wert) < 42 Then
                PSGranulat()
                Verpackungen()
            End If
            If CDbl(versionSetting.Wert) < 43 Then
                VPname()
                VerpackungenZuordnen()
                UniversalMitarbeiter()
                BorManganZinkDünger()
            End If
            If CDbl(versionSetting.Wert) < 45 Then
                MaschinenPreisePrüfen()
            End If
            If CDbl(versionSetting.Wert) < 46 Then
                AckergrasKultur()
                Terminals()
                ' The subscriber decides what this does. RaiseEvent calls handlers synchronously,
                ' so that work finishes before Trackingsequenzenprüfen starts.
                RaiseEvent CallExtern(ExternCall.Pflanzenschutzmittel)
                Trackingsequenzenprüfen()
            End If
            If CDbl(versionSetting.Wert) < 47 Then
                ' With AutoDoku off this step does nothing, and the version still moves past it.
                If Data.ProgrammConfig.AutoDoku = True Then
                    Data.Buchungen.TrackingSequenzen.SequenzenPruefen()
                End If
            End If
            If CDbl(versionSetting.Wert) < 48 Then
                ' Databases below 43 already ran Verpackungen and VerpackungenZuordnen above and
                ' run them a second time here.
                Verpackungen()
                VerpackungenZuordnen()
                SymedexMeldungen()
            End If
            If CDbl(versionSetting.Wert) < 49 Then
                With Data.AktuelleSettings

                    ' Adds 65536 only while the value is below it: 300 becomes 65836 and is saved,
                    ' and 65536 or more is left unchanged.
                    If .AnzeigeWert < 65536 Then
                        .AnzeigeWert += 65536

                        .Speichern(True)
                    End If
                End With
            End If
            If CDbl(versionSetting.Wert) < 51 Then
                RaiseEvent CallExtern(ExternCall.WirkstoffeNachpflegen)
            End If
            ' The central-storage check, MaschinenKosten and ReloadPSWirkstoffe run on every call,
            ' whatever the stored version.
            If Data.ProgrammConfig.ZentraleDatenablage Then
                RaiseEvent CallExtern(ExternCall.DatenZentralAblageCheck)
            End If
            MaschinenKosten()
            If CDbl(versionSetting.Wert) < 52 Then
                AgriRouterLöschen()
            End If

            If CDbl(versionSetting.Wert) < 53 Then
                ' Task.Run starts the step on a thread-pool thread and is not awaited. The method
                ' writes the version without waiting, and an exception inside the task never
                ' reaches the Catch below.
                Task.Run(Sub() IndikationenAbrufen())
            End If

            If CDbl(versionSetting.Wert) < 55 Then
                RaiseEvent CallExtern(ExternCall.AbgelaufenePSMittel)
            End If
            If CDbl(versionSetting.Wert) < 55 Then
                RaiseEvent CallExtern(ExternCall.IndikationenRecall)
            End If

            ReloadPSWirkstoffe()

            If CDbl(versionSetting.Wert) < 56 Then
                NeueObstSorten26()
                ' NeueObstSorten26 runs on this thread; IndiAnwendungen and PSMittelAnpassen below
                ' follow the same unawaited pattern as the indication fetch above.
                Task.Run(Sub() IndiAnwendungen())
            End If
            If CDbl(versionSetting.Wert) < 57 Then
                Task.Run(Sub() PSMittelAnpassen())
            End If
            ' CInt rounds the stored value. Any differing value, higher or lower, is replaced by
            ' Version and saved, and this also persists a setting created above.
            If CInt(versionSetting.Wert) <> Version Then
                versionSetting.Wert = Version

                versionSetting.Speichern()
            End If

            ' The second setting, with its id derived from 999, holds a program version. Like the
            ' first, it is only created in memory here.
            settingid = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Setting, 999)
            If PData.Grunddaten.Settings.SettingsListe.ContainsKey(settingid) Then
                versionSetting = PData.Grunddaten.Settings(settingid)
            Else
                versionSetting = New GrundDaten.Settings.Setting(PData.Grunddaten.Settings)
                versionSetting.CreateNewId()
                versionSetting.Id = settingid
                versionSetting.Wert = 0
            End If
            ' Both the running program's version and the stored one go through getVersionInt, so
            ' they are compared as integers.
            Dim intDaten As Integer = getVersionInt(Data.ProgammVersion)
            Dim intVersion As Integer = getVersionInt(versionSetting.Wert)
            ' "\" divides as whole numbers and drops the remainder, so 12600 and 12500 both
            ' give 12. A higher
            ' program version is stored. A restart is requested only when the stored value's
            ' thousands part is higher than the running program's; otherwise nothing happens.
            If intDaten > intVersion Then
                versionSetting.Wert = Data.ProgammVersion
                versionSetting.Speichern()
            ElseIf intDaten \ 1000 < intVersion \ 1000 Then
                'Programmneustart wenn Grossversion ungleich mit DBSQl
                Data.OnRestart()
            End If

        Catch ex As Exception
            ' An exception from a step on this thread ends the sequence here and skips both
            ' version writes. The next call starts from the same stored value and reruns steps
            ' that may already have saved changes.
            Print.FehlerWindow(ex, "PostDatenUpdate", 99)
        End Try
    End Sub
    ''' <summary>
    ''' Exports order bookings as a semicolon-separated UTF-8 file. It covers fields whose main crop
    ''' is the Kultur derived from 116 and whose harvest year is 2019 or later, with one line per
    ''' non-deleted BeDetail of each non-deleted order booking linked to such a field.
    ''' </summary>
    Public Sub TalveviaRucola19_22()
        ' Fields are matched with Is, by reference, so they must point to this same Kultur
        ' instance.
        Dim kultur = Data.Grunddaten.Kulturen(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kultur, 116))
        ' Fields without a number are left out of the export.
        Dim schläge = From s In Data.Grunddaten.Schlaege.SchlagListe.Values Where s.Hauptkultur Is kultur AndAlso s.Erntejahr >= 2019 AndAlso s.NutzNummer > 0
        ' The sort descriptions name properties as strings, so the compiler doesn't check them
        ' against the Schlag properties.
        Dim r As New ListCollectionView(schläge.ToList)
        r.SortDescriptions.Add(New ComponentModel.SortDescription("Erntejahr", ComponentModel.ListSortDirection.Ascending))
        r.SortDescriptions.Add(New ComponentModel.SortDescription("SchlagNr", ComponentModel.ListSortDirection.Ascending))
        r.SortDescriptions.Add(New ComponentModel.SortDescription("NutzNummer", ComponentModel.ListSortDirection.Ascending))
        ' Despite its name, header collects the header line and every data row.
        Dim header As New Text.StringBuilder
        header.AppendLine("Erntejahr;SchlagNr;NutzNummer;SchlagName;Flaeche;Datum;SorteName;Menge;DosierEH;DatenbankTimeStamp")
        For Each schlag As GrundDaten.Schlaege.Schlag In r

            For Each bz As Buchen.BuchungsZuordnung In schlag.BuchungsZuordnungen.Values
                If Not bz.Sammelbuchung.geloescht AndAlso bz.Sammelbuchung.Bereich = Buchen.BuchungsBereich.Bestellung Then
                    For Each det As Buchen.BuchungsDetailElementMaster In bz.Sammelbuchung.Details

                        Dim bdet = TryCast(det, Buchen.BeDetail)
                        If Not bdet Is Nothing AndAlso Not bdet.geloescht Then
                            ' String.Format uses the current culture, so dates and decimals in the
                            ' file follow it. The DatenbankTimeStamp column receives bz.Version.
                            header.AppendLine(String.Format("{0};{1};{2};{3};{4};{5};{6};{7};{8};{9}", schlag.Erntejahr, schlag.SchlagNr, schlag.NutzNummer, schlag.Name, schlag.Flaeche, bz.Datum, bdet.Mittel.Name, bdet.Menge, bdet.Mittel.DosierEH, bz.Version))
                        End If
                    Next
                End If
            Next
        Next
        Debug.WriteLine(r.Count)
        ' Overwrites any earlier export at that path. Encoding.UTF8 makes WriteAllText write a
        ' byte-order mark first.
        System.IO.File.WriteAllText("C:\Quasadex\Talvevia.csv", header.ToString, System.Text.Encoding.UTF8)
    End Sub
    ''' <summary>
    ''' Fills in indication names from the PSMittel schema, only where the in-memory name is empty
    ''' or whitespace; existing names are kept.
    ''' </summary>
    Public Sub PsIndiTexte()
        Dim querys As New List(Of Datenbank.Query)
        Dim query = New Datenbank.Query("SELECT Id, Name FROM PSMittel.psindikation", Datenbank.DatenbankArt.Mysql)
        Dim dt = Data.Query(query, False, False)
        If Not dt Is Nothing Then
            For Each d In dt.Rows
                ' Guid.Parse throws on an Id that isn't a GUID. This method has no Try, so the
                ' exception goes to the caller.
                Dim indikation As Betriebsmittel.PsIndikation = Data.Betriebsmittel.PSIndikationen.IndikationsListe(Guid.Parse(d("Id").ToString))
                If Not indikation Is Nothing AndAlso String.IsNullOrWhiteSpace(indikation.Name) AndAlso Not IsDBNull(d("Name")) Then
                    indikation.Name = d("Name").ToString
                    ' Speichern returns queries that are collected here and sent in one Data.Query
                    ' call after the loop.
                    querys.AddRange(indikation.Speichern(False, False))
                End If
            Next
            Data.Query(querys, False, False)
        End If
    End Sub
    ''' <summary>
    ''' Copies Zulassungsende from the PSMittel schema onto the matching in-memory mittel. NULL
    ''' dates are skipped, and only a changed date adds save queries.
    ''' </summary>
    Public Sub PSZulassungsEndeUpdate()
        Dim querys As New List(Of Datenbank.Query)
        Dim query = New Datenbank.Query("SELECT Id, Zulassungsende FROM PSMittel.psmittel", Datenbank.DatenbankArt.Mysql)
        Dim dt = Data.Query(query, False, False)
        If Not dt Is Nothing Then
            For Each d In dt.Rows
                Dim mittel As Betriebsmittel.PsMittel = Data.Betriebsmittel.Pflanzenschutzmittel.PSListe(Guid.Parse(d("Id").ToString))
                If Not mittel Is Nothing AndAlso Not IsDBNull(d("Zulassungsende")) Then
                    ' The column value converts to Date implicitly; a value that can't convert
                    ' throws.
                    Dim ze As Date = d("Zulassungsende")
                    If mittel.Zulassungsende <> ze Then
                        mittel.Zulassungsende = ze
                        querys.AddRange(mittel.Speichern(False, False))
                    End If

                End If
            Next
            Data.Query(querys, False, False)
        End If
    End Sub
    ''' <summary>
    ''' Started on a background task from PrüfeDatenbank. It sets Vorratsschutz on each mittel
    ''' flagged 1 in the schema and never clears it, then copies each non-null NutzCODE onto its
    ''' indication. Both passes feed one list sent at the end, so the second pass runs even when the
    ''' first query returns Nothing.
    ''' </summary>
    Private Sub PSMittelAnpassen()
        Dim querys As New List(Of Datenbank.Query)
        Dim query = New Datenbank.Query("SELECT Id FROM PSMittel.psmittel where Vorratsschutz=1;", Datenbank.DatenbankArt.Mysql)
        Dim dt = Data.Query(query, False, False)
        If Not dt Is Nothing Then
            For Each d In dt.Rows
                Dim i As Betriebsmittel.PsMittel = Data.Betriebsmittel.Pflanzenschutzmittel.PSListe(Guid.Parse(d("Id").ToString))
                If Not i Is Nothing Then
                    i.Vorratsschutz = True
                    querys.AddRange(i.Speichern(False))
                End If
            Next

        End If
        dt = Data.Query(New Datenbank.Query("SELECT Id, NutzCODE FROM PSMittel.psindikation Where not NutzCODE is null;", Datenbank.DatenbankArt.Mysql), False, False)
        If Not dt Is Nothing Then
            For Each d In dt.Rows
                Dim i As Betriebsmittel.PsIndikation = Data.Betriebsmittel.PSIndikationen.IndikationsListe(Guid.Parse(d("Id").ToString))
                If Not i Is Nothing Then
                    i.NutzCODE = d("NutzCODE").ToString
                    querys.AddRange(i.Speichern(False))
                End If
            Next
        End If
        Data.Query(querys, False, False)
    End Sub
    ''' <summary>
    ''' Relinks indications that have no PSmittel by looking up a mittel key built from the
    ''' indication id's last group. An id ending in -0123456789AB is looked up as
    ''' AAAAAAAA-AAAA-AAAA-0003-0123456789AB.
    ''' </summary>
    Public Sub IndikationenRepair2()
        Dim q As New List(Of Datenbank.Query)
        For Each pi As Betriebsmittel.PsIndikation In Data.Betriebsmittel.PSIndikationen.IndikationsListe.Values
            If pi.PSmittel Is Nothing Then
                Dim guidH As String = pi.Id.ToString.Split("-"c)(4)
                Dim mittelguid = Data.Betriebsmittel.Pflanzenschutzmittel.PSListe(Guid.Parse("AAAAAAAA-AAAA-AAAA-0003-" & guidH))
                If Not mittelguid Is Nothing Then
                    pi.PSmittel = mittelguid
                    ' Uses UpdateQuery rather than Speichern; only relinked indications add a
                    ' query.
                    q.Add(pi.UpdateQuery)
                End If
            End If
        Next
        Data.Query(q, False, False)
    End Sub
    ''' <summary>
    ''' Reloads every PSWirkstoffGehalt whose Wirkstoff is Nothing from the PSMittel schema with one
    ''' SELECT. PrüfeDatenbank calls it on every run.
    ''' </summary>
    Public Sub ReloadPSWirkstoffe()
        Dim wgold As New List(Of Guid)
        For Each relu As GrundDaten.PSWirkstoffGehalte.PSWirkstoffGehalt In Data.Grunddaten.PSWirkstoffGehalte.GehaltsListe.Values
            If relu.Wirkstoff Is Nothing Then
                wgold.Add(relu.Id)
            End If
        Next

        ' Skipping an empty list keeps the statement from ending in a bare WHERE.
        If wgold.Count > 0 Then
            Dim query As New List(Of Datenbank.Query)
            Dim sql As New Text.StringBuilder
            ' First starts False and is set after the first Id, so " OR " goes only between
            ' conditions. Two ids give WHERE Id='a' OR Id='b'.
            Dim First As Boolean
            sql.Append("SELECT * FROM PSMittel.pswirkstoffgehalte WHERE ")
            For Each wg In wgold
                If First Then sql.Append(" OR ")
                sql.Append(String.Format("Id='{0}'", wg.ToString))
                First = True
            Next
            Dim dt = Data.Query(New Datenbank.Query(sql.ToString, Datenbank.DatenbankArt.Mysql), False, False)
            If Not dt Is Nothing Then
                For Each row In dt.Rows
                    ' Each row builds a fresh object through createFromDataRow. SetClone is called
                    ' before Speichern, and the returned queries are sent together after the loop.
                    Dim k As GrundDaten.PSWirkstoffGehalte.PSWirkstoffGehalt = Data.Grunddaten.PSWirkstoffGehalte.createFromDataRow(New GrundDaten.PSWirkstoffGehalte.PSWirkstoffGehalt(Data.Grunddaten.PSWirkstoffGehalte), row)
                    k.SetClone()
                    query.AddRange(k.Speichern(False))
                Next
            End If
            Data.Query(query, False, False)
        End If
    End Sub
    ''' <summary>
    ''' Returns at once unless IstSupportConfig is set, so querysKO is neither filled nor sent.
    ''' </summary>
    Private Sub KontrollenAnlegen()
        If Not Data.IstSupportConfig Then
            Exit Sub
        End If
        AddKontrolle(1350, "Fruchtfäule", 32, 2, 0, 67)
        AddKontrolle(1351, "Blattkrankheiten", 32, 2, 0, 67)
        AddKontrolle(1352, "Wurzelfäule", 32, 2, 0, 67)
        AddKontrolle(1353, "Mehltau", 32, 2, 0, 67)
        AddKontrolle(1354, "Milben qual. Einschränkungen", 32, 1, 0, 67)
        AddKontrolle(1355, "Blattläuse", 32, 1, 0, 67)
        AddKontrolle(1356, "Thripse Fruchtschäden", 32, 1, 0, 67)
        AddKontrolle(1357, "Laufkäfer", 32, 1, 0, 67)
        AddKontrolle(1358, "Schneckenfraß", 32, 1, 0, 67)
        AddKontrolle(1359, "Erdbeerblütenstecher", 32, 1, 0, 67)
        ' Sends the class-level querysKO in one call, so everything it holds at this point goes to
        ' the database.
        Data.Query(querysKO, False, False)
    End Sub

End Class
