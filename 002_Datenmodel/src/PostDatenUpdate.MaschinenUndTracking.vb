' Maintenance steps for the shared Data model, each run on its own: copying machine cost records
' across years, adding fixed terminals and crop entries, carrying field sketches over, checking
' tracking sequences, and uploading fertiliser PDFs over FTP. Most steps gather the queries
' returned by Speichern(False, True) into one list and send them to Data.Query in a single call.
' Nothing is written until that call runs. Trackingsequenzenprüfen also starts
' AlteSequenzenOhneEnde as a background task, so that step can still be running after the caller
' returns.
Imports Datenmodel.Stuff

Imports System.Net


Partial Public Class PostDatenUpdate

    ''' <summary>
    ''' Uploads the fertiliser demand PDFs to the FTP folder. Files that already exist on the server
    ''' are not uploaded again, and any error in the process is written to Print.Fehler.
    ''' </summary>
    Private Sub PDFzentralAblegen()

        Try
            ' A record is taken only if it is shown, is dated after the year in the filter, and
            ' has a main PDF name.
            Dim PDFfiles = Data.Grunddaten.DuengeBedarfsWerte.BedarfswerteListe.Values.Where(Function(D) D.Anzeigen AndAlso D.Datum.Year > 2024 AndAlso Not String.IsNullOrWhiteSpace(D.PdfN))

            Dim Files As New List(Of String)
            For Each DB As GrundDaten.DungBedarfswerte.DuengeBedarf In PDFfiles
                Dim Lokal = IO.Path.Combine(Stuff.DungePfad(Data.IstMandantenVersion, Data.BetriebsId), DB.PdfN)
                ' A name is added only if the file is present in the local folder, so records
                ' whose PDFs were never created locally are skipped.
                If IO.File.Exists(Lokal) Then Files.Add(DB.PdfN)
                ' The second PDF (PdfPK) is optional and is checked on its own, so one record can
                ' add zero, one or two names.
                If Not String.IsNullOrWhiteSpace(DB.PdfPK) Then
                    Lokal = IO.Path.Combine(Stuff.DungePfad(Data.IstMandantenVersion, Data.BetriebsId), DB.PdfPK)
                    If IO.File.Exists(Lokal) Then Files.Add(DB.PdfPK)
                End If
            Next

            ' The FTP server is contacted only when there is at least one file to upload.
            If Files.Count > 0 Then
                ' The last path segment is cut off to get the parent folder, which is then listed.
                ' For example, "a/b/c" becomes "a/b".
                Dim ordner As String = Data.FTPconnectionPfad.Substring(0, Data.FTPconnectionPfad.LastIndexOf("/"))
                Dim request As FtpWebRequest = DirectCast(WebRequest.Create(ordner), FtpWebRequest)
                request.Credentials = Data.FTPCredntials
                request.Method = WebRequestMethods.Ftp.ListDirectoryDetails
                request.KeepAlive = True
                Using response As FtpWebResponse = DirectCast(request.GetResponse(), FtpWebResponse)
                    Dim reader As New IO.StreamReader(response.GetResponseStream, System.Text.Encoding.ASCII)
                    Dim modell As String = reader.ReadToEnd
                    ' If the parent listing does not contain the BetriebsId text, the target
                    ' folder is created before any upload, because the uploads below need it.
                    If Not modell.Contains(Data.BetriebsId.ToString) Then
                        request = DirectCast(WebRequest.Create(Data.FTPconnectionPfad), FtpWebRequest)
                        request.Credentials = Data.FTPCredntials
                        request.Method = WebRequestMethods.Ftp.MakeDirectory
                        request.GetResponse().Close()
                    End If
                End Using

                Using Datei As New WebClient
                Datei.Credentials = Data.FTPCredntials

                ' A timestamp request is used as an existence check: it succeeds only if the file
                ' is already on the server.
                For Each x In Files
                    Dim req As WebRequest = WebRequest.Create(Data.FTPconnectionPfad & "/" & x)
                    req.Credentials = Data.FTPCredntials
                    req.Method = System.Net.WebRequestMethods.Ftp.GetDateTimestamp
                    Try
                        Dim res As WebResponse = req.GetResponse()
                        res.Close()
                    Catch ex2 As Exception
                        ' Any failure of the timestamp request, not only a missing file, leads to
                        ' an upload of the local copy.
                        Datei.UploadFile(Data.FTPconnectionPfad & "/" & x, IO.Path.Combine(Stuff.DungePfad(Data.IstMandantenVersion, Data.BetriebsId), x))
                    End Try


                Next
                End Using

            End If

        Catch ex As Exception
            Print.Fehler(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Fills in the four years before the filter year for each machine cost record of that year.
    ''' Missing records are created by copying, and zero costs are filled in.
    ''' </summary>
    Private Sub MaschinenKostenKopieren()
        Dim lst As New List(Of Datenbank.Query)

        Dim Maschinen = Data.Grunddaten.JahreskostenMaschinen.JahresKostenListe.Values.Where(Function(M) M.Jahr = 2025).ToList
        For Each K In Maschinen

            ' Looks for an earlier-year record with the same ID. If none is found, a copy of the
            ' newer record is created with a new key and the year changed.
            Dim Y2024 = Data.Grunddaten.JahreskostenMaschinen.JahresKostenListe.Values.Where(Function(M) M.Jahr = 2024 AndAlso M.ID = K.ID).FirstOrDefault
            If Y2024 Is Nothing Then
                Y2024 = New GrundDaten.JahreskostenMaschinen.JahreskostenMaschine(Data.Grunddaten.JahreskostenMaschinen)
                Y2024.CopyFrom(K)
                Y2024.CreateNewId()
                Y2024.Jahr = 2024
            End If
            ' Only zero values are replaced, so costs entered for earlier years are kept. For
            ' example, KostenEH 0 with a newer value of 12 becomes 12, but 8 stays 8.
            If Y2024.KostenEH = 0 Then Y2024.KostenEH = K.KostenEH
            If Y2024.VariableKosten = 0 Then Y2024.VariableKosten = K.VariableKosten
            ' Every earlier-year record is saved, whether or not anything changed.
            lst.AddRange(Y2024.Speichern(False, True))

            Dim y2023 = Data.Grunddaten.JahreskostenMaschinen.JahresKostenListe.Values.Where(Function(M) M.Jahr = 2023 AndAlso M.ID = K.ID).FirstOrDefault
            If y2023 Is Nothing Then
                y2023 = New GrundDaten.JahreskostenMaschinen.JahreskostenMaschine(Data.Grunddaten.JahreskostenMaschinen)
                y2023.CopyFrom(K)
                y2023.CreateNewId()
                y2023.Jahr = 2023
            End If
            If y2023.KostenEH = 0 Then y2023.KostenEH = K.KostenEH
            If y2023.VariableKosten = 0 Then y2023.VariableKosten = K.VariableKosten
            lst.AddRange(y2023.Speichern(False, True))

            Dim y2022 = Data.Grunddaten.JahreskostenMaschinen.JahresKostenListe.Values.Where(Function(M) M.Jahr = 2022 AndAlso M.ID = K.ID).FirstOrDefault
            If y2022 Is Nothing Then
                y2022 = New GrundDaten.JahreskostenMaschinen.JahreskostenMaschine(Data.Grunddaten.JahreskostenMaschinen)
                y2022.CopyFrom(K)
                y2022.CreateNewId()
                y2022.Jahr = 2022
            End If
            If y2022.KostenEH = 0 Then y2022.KostenEH = K.KostenEH
            If y2022.VariableKosten = 0 Then y2022.VariableKosten = K.VariableKosten
            lst.AddRange(y2022.Speichern(False, True))

            Dim y2021 = Data.Grunddaten.JahreskostenMaschinen.JahresKostenListe.Values.Where(Function(M) M.Jahr = 2021 AndAlso M.ID = K.ID).FirstOrDefault
            If y2021 Is Nothing Then
                y2021 = New GrundDaten.JahreskostenMaschinen.JahreskostenMaschine(Data.Grunddaten.JahreskostenMaschinen)
                y2021.CopyFrom(K)
                y2021.CreateNewId()
                y2021.Jahr = 2021
            End If
            If y2021.KostenEH = 0 Then y2021.KostenEH = K.KostenEH
            If y2021.VariableKosten = 0 Then y2021.VariableKosten = K.VariableKosten
            lst.AddRange(y2021.Speichern(False, True))

        Next

        ' All queries for all machines and years go to the database in one call.
        Data.Query(lst)
    End Sub


    Private Sub TrackingPunkteUmspeichern()
        ' The step count comes from the size of the sequence list, so the last progress report
        ' equals max.
        Dim SequenzListe As ICollection(Of Buchen.TrackingSequenzen.TrackingSequenz) = Data.Buchungen.TrackingSequenzen.SequenzListe.Values
        Dim max As Integer = SequenzListe.Count
        Dim ii As Integer

        ' A starting report with progress 0 is sent before the loop, so progress is shown even
        ' when the list is empty.
        RaiseEvent Progress(New ProgressInfo("Trackingpunkte optimieren", 0, max))
        For Each T As Buchen.TrackingSequenzen.TrackingSequenz In SequenzListe
            If T.abgeschlossen Then
            End If
            ii += 1
            RaiseEvent Progress(New ProgressInfo("Trackingpunkte optimieren", ii, max))
        Next
    End Sub

    Private Sub Trackingsequenzenprüfen()
        ' Runs only when AutoDoku is turned on in the program configuration.
        If Not Data.ProgrammConfig.AutoDoku Then Exit Sub
        ' Selects sequences that started in the filter year, are not deleted, and have a
        ' collective booking with an area of zero. These are the ones reset below.
        Dim SL = Data.Buchungen.TrackingSequenzen.SequenzListe.Values.Where(Function(T) T.Beginn.HasValue AndAlso T.Beginn.Value.Year = 2025 AndAlso Not T.geloescht AndAlso T.Sammelbuchung IsNot Nothing AndAlso T.Sammelbuchung.BuchungsFlaeche = 0).ToList
        For Each S In SL
            ' Each reset has its own error handling, so one failing sequence does not stop the
            ' others from being reset.
            Try
                Data.Buchungen.TrackingSequenzen.SequenzReset(S.Id, False)
            Catch ex As Exception
                Print.Fehler("PostdatenUpdate -> Trackingsequenzprüfen")
                Print.Fehler(ex.ToString)
            End Try
        Next

        ' Runs in the background after the resets, without waiting for the result.
        Task.Run(Sub() AlteSequenzenOhneEnde())
    End Sub

    Private Sub AlteSequenzenOhneEnde()
        ' Selects sequences that are marked as completed but have no end time.
        Dim SL = Data.Buchungen.TrackingSequenzen.SequenzListe.Values.Where(Function(T) T.abgeschlossen AndAlso Not T.Ende.HasValue).ToList
        Dim Command As New List(Of Datenbank.Query)
        For Each S In SL
            ' The point list is reset before saving, and all changed sequences are written in one
            ' Data.Query call.
            S.ResetPunktliste()
            Command.AddRange(S.Speichern(False, True))
        Next
        Data.Query(Command)
    End Sub

    ''' <summary>
    ''' Makes sure the two terminals with fixed keys exist, and creates any that are missing.
    ''' </summary>
    Private Sub Terminals()
        Dim Command As New List(Of Datenbank.Query)

        ' The key comes from GetUUIDfromValue with value 0, so the lookup and a new record use the
        ' same key.
        Dim ID As Guid? = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Terminal, 0)
        Dim TeminalNix As GrundDaten.Terminals.Terminal = Data.Grunddaten.Terminal.Item(ID)
        If TeminalNix Is Nothing Then
            TeminalNix = New GrundDaten.Terminals.Terminal(Data.Grunddaten.Terminal)
            TeminalNix.Name = "Keine Daten Schreiben"
            TeminalNix.GeraeteTyp = GrundDaten.GeraeteTypen.Keine
            TeminalNix.Kennung = "keine"
            ' CreateNewId runs first and is then replaced by the fixed ID, so the record is saved
            ' under the known key.
            TeminalNix.CreateNewId()
            TeminalNix.Id = ID
            Command.AddRange(TeminalNix.Speichern(False, True))
        End If


        ID = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Terminal, 1)
        Dim TeminalStick As GrundDaten.Terminals.Terminal = Data.Grunddaten.Terminal.Item(ID)
        If TeminalStick Is Nothing Then
            TeminalStick = New GrundDaten.Terminals.Terminal(Data.Grunddaten.Terminal)
            TeminalStick.Name = "Gerätestick"
            TeminalStick.GeraeteTyp = GrundDaten.GeraeteTypen.USBstick
            TeminalStick.Kennung = "USBstick"
            TeminalStick.CreateNewId()
            TeminalStick.Id = ID
            Command.AddRange(TeminalStick.Speichern(False, True))
        End If

        ' The database is called only if at least one terminal was created.
        If Command.Count > 0 Then Data.Query(Command)
    End Sub

    ''' <summary>
    ''' Adds three catch-crop variants of the base arable grass crop. Each is a clone with a fixed
    ''' ID, old ID, name, code and yield, and none of them is a permanent crop.
    ''' </summary>
    Private Sub AckergrasKultur()
        Dim AckerGrasID = Guid.Parse("AAAAAAAA-AAAA-AAAA-0007-000000000285")
        Dim Ackergras As DatenElemetMaster = Data.Grunddaten.Kulturen.Item(AckerGrasID)
        ' Clone copies the base crop's settings, and CreateNewId comes before the fixed Id, the
        ' same order used for the terminals.
        Dim AgZ3 As GrundDaten.Kulturen.Kultur = Ackergras.Clone
        AgZ3.CreateNewId()
        AgZ3.Id = Guid.Parse("AAAAAAAA-AAAA-AAAA-0007-000000000370")
        AgZ3.AltId = 370
        AgZ3.Dauerkultur = False
        AgZ3.AntragsCode = 0
        AgZ3.Ertrag = 50
        AgZ3.Name = "Ackergras (Zweitkultur, Nutzung im Frühjahr 1 Schnitt)"
        AgZ3.BWCode = "agz3"
        AgZ3.Bezug = "TM"

        Dim AgZ1 As GrundDaten.Kulturen.Kultur = Ackergras.Clone
        AgZ1.CreateNewId()
        AgZ1.Id = Guid.Parse("AAAAAAAA-AAAA-AAAA-0007-000000000371")
        AgZ1.AltId = 371
        AgZ1.Dauerkultur = False
        AgZ1.AntragsCode = 0
        AgZ1.Ertrag = 30
        AgZ1.Name = "Ackergras (Zweitkultur, Nutzung im Herbst 1 Schnitt)"
        AgZ1.BWCode = "agz1"
        AgZ1.Bezug = "TM"

        Dim AgZ2 As GrundDaten.Kulturen.Kultur = Ackergras.Clone
        AgZ2.CreateNewId()
        AgZ2.Id = Guid.Parse("AAAAAAAA-AAAA-AAAA-0007-000000000372")
        AgZ2.AltId = 372
        AgZ2.Dauerkultur = False
        AgZ2.AntragsCode = 0
        AgZ2.Ertrag = 60
        AgZ2.Name = "Ackergras (Zweitkultur, Nutzung im Herbst 2 Schnitte)"
        AgZ2.BWCode = "agz2"
        AgZ2.Bezug = "TM"

        ' All three clones are saved together in one database call.
        Dim querys As New List(Of Datenbank.Query)

        querys.AddRange(AgZ3.Speichern(False, True))
        querys.AddRange(AgZ1.Speichern(False, True))
        querys.AddRange(AgZ2.Speichern(False, True))

        Data.Query(querys)

    End Sub

    ''' <summary>
    ''' Runs only if there are no machine cost records at all for the target year. In that case each
    ''' record of the year before is copied with a new ID and that year set.
    ''' </summary>
    Private Sub MaschinenPreisePrüfen()
        If Data.Grunddaten.JahreskostenMaschinen.JahresKostenListe.Values.Where(Function(M) M.Jahr = 2024).ToList.Count = 0 Then
            Dim l As List(Of GrundDaten.JahreskostenMaschinen.JahreskostenMaschine) = Data.Grunddaten.JahreskostenMaschinen.JahresKostenListe.Values.Where(Function(M) M.Jahr = 2023).ToList
            Dim lst As New List(Of Datenbank.Query)

            For Each M In l
                Dim NM As GrundDaten.JahreskostenMaschinen.JahreskostenMaschine = M.Clone
                NM.CreateNewId()
                NM.Jahr = 2024
                lst.AddRange(NM.Speichern(False, True))
            Next
            Data.Query(lst)
        End If
    End Sub


    ''' <summary>
    ''' For fields of the filter year that have a proposal but no geodata, the proposal's geodata is
    ''' assigned to the field. Fields that already have geodata are left as they are.
    ''' </summary>
    Public Sub SkizzenKopieren()
        Dim l As New List(Of Datenbank.Query)
        For Each S In Data.Grunddaten.Schlaege.SchlagListe.Values.Where(Function(X) X.Erntejahr = 2025 AndAlso X.Vorschlag IsNot Nothing AndAlso X.GeoDaten Is Nothing)
            S.GeoDaten = S.Vorschlag.GeoDaten
            l.AddRange(S.Speichern(False, True))
        Next

        ' The changed fields are saved with one Data.Query call.
        Data.Query(l)
    End Sub

End Class
