' Keeps local copies of the ProFlura.mdb database and restores the application's data from a
' chosen .mdb file. AutoBackupSchreiben rotates numbered copies in DataBase\BackUp, and
' DatenbankSichern writes a user-chosen copy through Tabellen.Backup. DatenbankWiederherstellen
' confirms the choice and hands the file to BackupLesen. BackupLesen stops the services and
' rebuilds the model from a temporary copy of the backup. It then switches the tables back to
' their previous storage kinds, rewrites tracking points in batches and restarts the services. The
' shared Daten singleton carries all state between these steps.
Imports System.IO
Imports System.Windows.Forms
Imports Datenmodel.Datenbank


Public Class DatenbankSicherung

    ''' <summary>
    ''' Daten.Instance is captured once, so every method here works on the same shared model.
    ''' </summary>
    Private Datenmodel As Daten = Daten.Instance
    ''' <summary>
    ''' Root folder; the live database is expected at DatenPfad\DataBase\ProFlura.mdb.
    ''' </summary>
    Private DatenPfad As String


    Public Sub New(ByVal DatenbankPfad As String)
        DatenPfad = DatenbankPfad
    End Sub


    ''' <summary>
    ''' Keeps up to seven rolling copies, ProFlura1.mdb (newest) to ProFlura7.mdb (oldest); errors
    ''' are logged and never rethrown.
    ''' </summary>
    Public Sub AutoBackupSchreiben()
        Try
            Dim Path = System.IO.Path.Combine(DatenPfad, "DataBase", "BackUp")
            If System.IO.Directory.Exists(Path) = False Then
                System.IO.Directory.CreateDirectory(Path)
            End If

            Dim fiOriginal = New FileInfo(System.IO.Path.Combine(DatenPfad, "DataBase", "ProFlura.mdb"))
            ' With no live database there is nothing to copy, so the folder may exist while
            ' staying empty.
            If fiOriginal.Exists = False Then Exit Sub
            Dim PfadBackUpStart = System.IO.Path.Combine(DatenPfad, "DataBase", "BackUp", "ProFlura")
            Dim PfadBackUpEnde = ".mdb"
            Dim Zähler = 1
            Dim fiBackUp = New FileInfo(PfadBackUpStart & CStr(Zähler) & PfadBackUpEnde)
            If fiBackUp.Exists = True Then
                ' A new generation starts only when copy 1 is more than 12 hours old; otherwise
                ' the call does nothing.
                If DateDiff(DateInterval.Hour, fiBackUp.LastWriteTime, Now) > 12 Then
                    If Directory.Exists(System.IO.Path.Combine(DatenPfad, "DataBase", "BackUp")) = False Then
                        Directory.CreateDirectory(System.IO.Path.Combine(DatenPfad, "DataBase", "BackUp"))
                    End If
                    ' Runs from 6 down to 1 so each slot is moved before it is overwritten. With
                    ' copies 1 to 3 present: 3 goes to 4, 2 to 3, 1 to 2, then the live file goes
                    ' to 1. Slot 7 is overwritten each time and drops off.
                    For Zähler = 6 To 1 Step -1
                        Dim fiOld = New FileInfo(PfadBackUpStart & CStr(Zähler) & PfadBackUpEnde)
                        If fiOld.Exists = True Then
                            fiOld.CopyTo(PfadBackUpStart & CStr(Zähler + 1) & PfadBackUpEnde, True)
                        End If
                    Next Zähler
                    fiOriginal.CopyTo(PfadBackUpStart & CStr(1) & PfadBackUpEnde, True)
                End If
            Else
                ' When slot 1 is missing, the live file goes into slot 1 without rotation, even if
                ' higher slots exist.
                fiOriginal.CopyTo(PfadBackUpStart & CStr(1) & PfadBackUpEnde, True)
            End If

        Catch ex As Exception
            Print.Fehler("Datenmodel -> DatenbankSicherung -> AutoBackupSchreiben: " & ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Reads the Version date stored for one table name and gives it to every table held in the
    ''' same storage kind. Single quotes are doubled to keep the name inside the SQL literal. With
    ''' no matching row, the versions stay unchanged.
    ''' </summary>
    Private Sub setTabellenVersion(ByVal tabellenName As String, ByVal DatenbankArt As DatenbankArt)
        Dim da = Datenmodel.Query(New Query("SELECT * FROM " & Datenmodel.Tabellen.Tabelle.Name & " WHERE Name='" & tabellenName.Replace("'", "''") & "'", DatenbankArt), False)
        If Not da Is Nothing AndAlso da.Rows.Count > 0 Then
            Dim Version = CDate(da.Rows(0).Item("Version"))
            For Each tbl In Datenmodel.Tabellen.TabellenListe.Values
                If Datenmodel.Tabellen.getDatenbankArt(tbl.Name) = DatenbankArt Then
                    tbl.Version = Version
                End If
            Next tbl
        End If
    End Sub

    ''' <summary>
    ''' Returns False when the dialog is cancelled or the backup fails or throws.
    ''' </summary>
    Public Async Function DatenbankSichern(Optional ByVal Pfad As String = "") As Task(Of Boolean)
        Dim FileDialog As SaveFileDialog
        Try
            FileDialog = New SaveFileDialog
            FileDialog.Filter = "ProFlura Datenbank|*.mdb"
            FileDialog.FileName = "ProFluraBackUp.mdb"
            ' A blank or whitespace-only Pfad leaves the dialog's default start folder.
            If Not String.IsNullOrWhiteSpace(Pfad) Then FileDialog.InitialDirectory = Pfad
            If FileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim dateiInfo = New FileInfo(System.IO.Path.Combine(FileDialog.FileName))
                ' Only a True result from Tabellen.Backup counts as success; the reminder below is
                ' shown only after a successful copy.
                Dim ok = Await Daten.Instance.Tabellen.Backup(dateiInfo.FullName)
                If Not ok Then Return False
                If Not Datenmodel.IstSupportConfig Then
                    ' The fertiliser PDFs live outside the database, so they are not part of the
                    ' copy; the reminder appears only when that folder exists.
                    If System.IO.Directory.Exists(System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), "ProFlura", "Düngebedarf")) Then
                        MsgBox("Die PDF-Dateien der Düngebedarfsberechnung sind auf Ihrem Rechner gespeichert unter:" & vbNewLine & vbNewLine & "Dokumente\Proflura\Düngebedarf" & vbNewLine & vbNewLine & "Bitte führen Sie auch hier eine Datensicherung durch." & vbNewLine & vbNewLine & "Kopieren Sie den Ordner 'Düngebedarf' an den Speicherort der Datenbank.", vbInformation, "ProFlura")
                    End If
                End If
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Print.Fehler("Datenmodel -> DatenbankSicherung -> DatenbankSichern: " & ex.ToString)
            Dim ErrorStr = "Bitte Verzeichnisname zuerst korrekt anlegen!" &
                vbNewLine & vbNewLine & "Bitte Vorgang wiederholen!"
            MsgBox(ErrorStr, Microsoft.VisualBasic.MsgBoxStyle.Critical, "ProFlura")
            Return False
        End Try
    End Function

    Public Async Function DatenbankWiederherstellen() As Task(Of Boolean)
        Dim FileDialog = New OpenFileDialog
        With FileDialog
            .Title = "Datenbank restaurieren"
            .Filter = "ProFlura-Datenbank|*.mdb"
            If .ShowDialog() = DialogResult.OK Then
                ' This is an exact string comparison, so the live file is rejected only when the
                ' chosen path matches this combined path character for character.
                If .FileName = System.IO.Path.Combine(DatenPfad, "DataBase", "ProFlura.mdb") Then
                    MsgBox("Sie können nicht die aktuelle Datenbankdatei als Quelldatei auswählen!", vbExclamation)
                    Return False
                End If
                ' vbDefaultButton2 makes "No" the default button, so pressing Enter cancels the
                ' restore.
                If MsgBox("Sind Sie sicher, dass Sie die aktuelle Datei durch die gewählte alte Datei ersetzen wollen?", vbQuestion + vbYesNo + vbDefaultButton2) = vbYes Then
                    Dim res = False
                    Try
                        res = Await Me.BackupLesen(.FileName, True)

                    Catch ex As Exception
                        Print.Fehler("Datenmodel -> DatenbankSicherung -> DatenbankWiederherstellen: " & ex.ToString)
                        ' Dateien sind geöffnet. Beginnen wir also von vorne
                        Datenmodel.OnRaiseDatenEvent(DatenEventTyp.LadenKomplett, "")
                    End Try

                    ' The restart prompt appears whether the restore succeeded, failed or threw.
                    MsgBox("Bitte Programm jetzt neu starten!", vbInformation)
                    Return res
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End With
    End Function
    ''' <summary>
    ''' Loads a backup by copying it to BackUp\temp.mdb and rebuilding the model from that copy. It
    ''' then moves the data back into the storage kinds in use before the call. Exceptions after
    ''' DiensteStoppen propagate to the caller without DiensteStarten.
    ''' </summary>
    Public Async Function BackupLesen(ByVal path As String, ByVal trackingPunkte As Boolean) As Task(Of Boolean)
        With Datenmodel
            Dim datenbankArtDaten As DatenbankArt
            Dim datenbankArtTrackingPunkte As DatenbankArt
            .OnRaiseDatenEvent(DatenEventTyp.StartBackup, "Initialisiere Backup-Datei")
            Print.Log($"Datenmodel -> DatenbankSicherung -> BackupLesen: lesen des Backups in {path} gestartet")
            Dim Start = Now
            .DiensteStoppen()
            ' Storage kinds 1 (general data) and 2 (tracking points) are remembered here because
            ' they are switched to Access below and restored at the end.
            datenbankArtDaten = .Tabellen.getDatenbankArt(1)
            datenbankArtTrackingPunkte = .Tabellen.getDatenbankArt(2)
            .Tabellen.TabellenListe.Clear()
            .Grunddaten = New GrundDaten.Grunddaten(Me.Datenmodel)
            .Betriebsmittel = New Betriebsmittel.Betriebsmittel
            .Buchungen = New Buchen.Buchungen
            .Lagerung = New Lagerung.Lagerung
            .Access?.Close()
            .Access = New Access(DatenbankArt.Access)
            .Access.setConnectionString("")
            ' The temp path comes from the live database path, so the backup never opens in place.
            Dim ConnectionString = .Access.getPfad.Replace("ProFlura.mdb", "BackUp\temp.mdb")
            ' File.Copy does not overwrite, so an old temp.mdb must be removed first.
            File.Delete(ConnectionString)
            File.Copy(path, ConnectionString)
            .Access.setConnectionString(ConnectionString)
            ' On a failed connect, the services restart and the caller gets False. The model
            ' objects recreated above stay as they are.
            If .Access.Connect = False Then
                .Access.setConnectionString("")
                .OnRaiseDatenEvent(DatenEventTyp.LadenKomplett, "")
                .DiensteStarten()
                Return False
            End If

            .Tabellen.setDatenbankArtSync(1, DatenbankArt.Access)
            .Tabellen.setDatenbankArtSync(2, DatenbankArt.Access)

            Dim Update = New PreDatenUpdate
            ' Order matters: Grunddaten.init runs before Betriebsmittel.Init, and init2 only after
            ' it, ahead of Buchungen and Lagerung.
            .Tabellen.Init()
            .Grunddaten.init(Me.Datenmodel)
            .Betriebsmittel.Init(Me.Datenmodel)
            .Grunddaten.init2(Me.Datenmodel)
            .Buchungen.Init(Me.Datenmodel)
            .Lagerung.Init(Me.Datenmodel)
            'die neuen TrackingPunkte alle zwischenspeichern, dann .Connect() aufrufen, dann die alten löschen/überschreiben und neu einfügen
            Dim tabelleTrackingPunkte = Me.Datenmodel.Buchungen.TrackingSequenzen.TrackingPunktTabelle
            ' Tracking points are read into memory now, while the temp Access file is still
            ' connected, because the connection closes below.
            Dim data = Me.Datenmodel.Query(New Datenbank.Query("SELECT * FROM " & tabelleTrackingPunkte.Name, DatenbankArt.Access), False, False)
            Dim PostUpdate = New PostDatenUpdate
            PostUpdate.PrüfeDatenbank(Me.Datenmodel)
            .Access.Close()
            .Access = Nothing
            .Tabellen.setDatenbankArtSync(1, DatenbankArt.AccessAlt)
            .Tabellen.setDatenbankArtSync(2, DatenbankArt.AccessAlt)

            tabelleTrackingPunkte.DatenbankArt = datenbankArtDaten
            If datenbankArtDaten = DatenbankArt.Access OrElse datenbankArtDaten = DatenbankArt.AccessAlt Then
                .Access = New Access(datenbankArtDaten)
            End If
            If datenbankArtTrackingPunkte = DatenbankArt.Access OrElse datenbankArtTrackingPunkte = DatenbankArt.AccessAlt Then
                .Access = New Access(datenbankArtTrackingPunkte)
            End If
            ' When either original kind was an Access variant, that database is deleted before the
            ' data is written back. If both were Access variants, only the second Access object
            ' created is used.
            If Not .Access Is Nothing Then
                .Access.setConnectionString("")
                .Access.DeleteDatabase()
                .Access = Nothing
            End If
            ' Both storage switches and the tracking-point rewrite start before any await, so they
            ' run concurrently. All three finish before the version updates.
            Dim taskDaten = .Tabellen.setDatenbankArt(1, datenbankArtDaten, True)
            Dim taskTrackingPunkte = .Tabellen.setDatenbankArt(2, datenbankArtTrackingPunkte, True)
            Dim taskPunkteSchreiben = BackupLesenTrackingPunkte(trackingPunkte, data)

            Await taskDaten
            Await taskTrackingPunkte
            Await taskPunkteSchreiben

            Dim updates = New List(Of Query)
            Dim sAccessTableName As String = ""
            Dim sMySQLTableName As String = ""
            For Each tbl As Datenbank.Tabelle In Me.Datenmodel.Tabellen.TabellenListe.Values
                ' Every table except the tracking-point table gets its UpdateQuery. The last table
                ' name seen in Access and in MySQL is kept for the version lookup.
                If tbl.Name <> tabelleTrackingPunkte.Name Then
                    updates.Add(tbl.UpdateQuery)
                    If Me.Datenmodel.Tabellen.getDatenbankArt(tbl.Name) = DatenbankArt.Access Then
                        sAccessTableName = tbl.Name
                    End If
                    If Me.Datenmodel.Tabellen.getDatenbankArt(tbl.Name) = DatenbankArt.Mysql Then
                        sMySQLTableName = tbl.Name
                    End If
                End If
            Next tbl
            Me.Datenmodel.Query(updates, True)
            Me.setTabellenVersion(sAccessTableName, Me.Datenmodel.Tabellen.getDatenbankArt(1))
            Me.setTabellenVersion(sMySQLTableName, Me.Datenmodel.Tabellen.getDatenbankArt(2))

            Print.Log("Backup in " & Stuff.Stuff.round((Now - Start).TotalMilliseconds / 1000, 1) & "s gelesen: " & path)

            Datenmodel.OnRaiseDatenEvent(DatenEventTyp.LadenKomplett, "")

            Datenmodel.DiensteStarten()
            Return True
        End With
    End Function

    ''' <summary>
    ''' Refills the tracking-point table from rows read out of the backup. It does nothing when the
    ''' flag is off, no rows were read, or the table is stored in Access.
    ''' </summary>
    Private Async Function BackupLesenTrackingPunkte(ByVal trackingPunkte As Boolean, ByVal data As DataTable) As Task
        Dim Start = Now
        If Not trackingPunkte OrElse data Is Nothing Then
            Exit Function
        End If
        Await Task.Delay(0)
        Dim queries = New List(Of Query)
        Dim count = 0
        Dim d = Daten.Instance
        With d

            Dim tabelleTrackingPunkte = .Buchungen.TrackingSequenzen.TrackingPunktTabelle

            If tabelleTrackingPunkte.DatenbankArt = DatenbankArt.Access OrElse tabelleTrackingPunkte.DatenbankArt = DatenbankArt.AccessAlt Then Exit Function
            ' The target table is emptied first, so the inserts replace the old points instead of
            ' adding to them.
            .Query(New Query("TRUNCATE " & tabelleTrackingPunkte.Name, tabelleTrackingPunkte.DatenbankArt), True)
            Dim iLimit = data.Rows.Count
            Dim iAnzahl = data.Rows.Count - 1
            Dim iCount = 0
            Dim iProgress = 0
            For i = 0 To iAnzahl
                ' The list is reused after each flush. Clearing it at count 0 keeps each batch
                ' apart.
                If count = 0 Then queries.Clear()
                queries.Add(Buchen.TrackingPunkt.InsertQuery(data.Rows(i), tabelleTrackingPunkte))
                count += 1
                ' Inserts go out in batches of 1000. For 2,350 rows, batches are sent at rows 1000
                ' and 2000, and the last 350 are sent after the loop.
                If count >= 1000 Then
                    d.Query(queries, True)
                    count = 0
                End If
                iCount += 1
                ' Every 100 rows a progress event reports the rows done against the total (100,
                ' 200 … 2300 of 2350). A 30 ms delay then yields to other work.
                If iCount = 100 Then
                    iCount = 0
                    iProgress += 100
                    d.OnRaiseDatenEvent(DatenEventTyp.TrackingPunkte, "Punkte", iProgress, iLimit)
                    Await Task.Delay(30)
                End If
            Next
            If count > 0 Then .Query(queries, True)
        End With
        Console.WriteLine(data.Rows.Count & " TrackingPunkte in " & Stuff.Stuff.round((Now - Start).TotalMilliseconds / 1000, 1) & "s geschrieben")
    End Function
End Class
