' Keeps the image records attached to consultation bookings and maps them to the BeratungBilder
' table. It makes sure each image file exists in a local Images folder. Init must run first,
' because it sets the folder that every loaded record copies into its Pfad. ElementIsCreated
' resolves each record's Sammelbuchung, adds the image to that booking's first BeratungsDetail and
' starts BildLaden, which fetches a missing file through LadeBildFTP. The Image property later
' reads the local file, corrects its rotation and hands it to WPF as a BitmapImage.
Imports System.Data.Common
Imports System.Net.Cache
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports Datenmodel.Buchen.BeratungsDetails
Imports Datenmodel.Datenbank
Imports Datenmodel.Stuff
Imports MySql.Data.MySqlClient
Imports Renci.SshNet

Namespace Buchen
Public Class BeratungsBilder
    Inherits DatenMaster
    Public Property BilderListe As New ObservableDictionary(Of Guid, BeratungsBild)
    Public Sub New(Datenmodel As Daten)
        MyBase.New(Datenmodel)
        Variablenname = "BilderListe"
        MyType = GetType(BeratungsBild)
        _datenArt = KeyFunktionen.UUIDArt.BeratungBild

        ' Sammelbuchung and BeratungsDetail both read the legacy column BerarungsIS, and only
        ' Sammelbuchung passes the Id key argument.
        Tabelle = New Tabelle(Me, "BeratungBilder", "tblBeratungBilder", New Dictionary(Of String, Spalte) From {
            {"Id", New Spalte("", DatenArt.UUID, KeyFunktionen.UUIDArt.BeratungBild, Nothing, False, False)},
            {"Datei", New Spalte("DateiName", DatenArt.VARCHAR(255))},
            {"geloescht", New Spalte("", DatenArt.BOOL)},
            {"Sammelbuchung", New Spalte("BerarungsIS", DatenArt.UUID, KeyFunktionen.UUIDArt.Sammelbuchung, "Id", False, False)},
            {"BeratungsDetail", New Spalte("BerarungsIS", DatenArt.UUID, KeyFunktionen.UUIDArt.BeratungDetail, Nothing, False, False)}}, False, Nothing)

    End Sub
    Protected Overrides Function ElementIsCreated(o2 As Object, row As DataRow) As Object
        Dim b = CType(o2, BeratungsBild)
        ' In legacy access mode the row has no Guid, so a new Id is made and the old integer
        ' consultation number is looked up in BeratungsZuordnungsListe, which
        ' BeratungsDetails.ElementIsCreated fills. Consultations must therefore load before
        ' images; a row whose number is missing is dropped by returning Nothing.
        If Me.Tabelle.AccessAlt Then
            b.CreateNewId()
            Dim B1 As Object = getDBItem(row, "BerarungsIS", Nothing)
            If Me.Datenmodel.Buchungen.BeratungsZuordnungsListe.ContainsKey(CInt(B1)) Then
                b.Sammelbuchung = Me.Datenmodel.Buchungen.BeratungsZuordnungsListe(CInt(B1))

            Else
                Return Nothing
            End If
        End If

        ' Pfad is the Images folder set in Init, and it stays Nothing if Init has not run.
        b.Pfad = Pfad
        Dim S As Sammelbuchung = b.Sammelbuchung
        If S IsNot Nothing Then

            ' A booking without details gets no display link and no download, but the record is
            ' still returned.
            If S.Details.Count = 0 Then Return b

            Dim D As BeratungsDetail = TryCast(S.Details(0), BeratungsDetail)
            If D IsNot Nothing Then
                ' Removing any entry with the same Id before adding keeps a reload from listing
                ' the image twice.
                Dim B2 As BeratungsBild = D.Bilder.FirstOrDefault(Function(e) e.Id = b.Id)
                If B2 IsNot Nothing Then D.Bilder.Remove(B2)
                D.Bilder.Add(b)
            End If
        End If

        b.BildLaden()
        Return b
    End Function
    Private Pfad As String
    Public Overrides Function Init() As Boolean
        ' Appends "Images" directly to DatenPfad without adding a separator. The folder is created
        ' before the base Init loads any rows.
        Pfad = Me.Datenmodel.DatenPfad & "Images"
        If Not IO.Directory.Exists(Pfad) Then IO.Directory.CreateDirectory(Pfad)

        Return MyBase.Init()
    End Function
    ''' <summary>
    ''' Server base address for LadeBildFTP; LadeBildRenci reuses only its host and path.
    ''' </summary>
    Private FTPconnection = "ftp://files.example/httpdocs/KundenBilder/"
    Private FTPcredential = New System.Net.NetworkCredential("<ftp-user>", "<ftp-password>")
    Public Class BeratungsBild
        Inherits DatenElemetMaster
        Sub New(P As DatenMaster)
            parent = P
        End Sub
        Public Pfad As String

        Public Sub BildLaden()
            If Not geloescht Then
                ' The task is not awaited. Everything up to its delay, including the synchronous
                ' download, still runs during this call.
                Dim r = _BildLaden()


            End If
        End Sub
        Public Property BeratungsDetail As Guid
        Public Property Sammelbuchung As Sammelbuchung

        Public Property Datei As String
        Public ReadOnly Property IstLokal As Boolean
            Get
                ' A backslash marks a full path; forward slashes are not checked here, unlike in
                ' Image.
                Return Not Datei.Contains("\")
            End Get
        End Property

        Public ReadOnly Property Image As BitmapImage
            Get

                ' A Datei with any slash or backslash is used as a full path. A bare name such as
                ' "a.jpg" resolves to Pfad\a.jpg.
                Dim r = If(Datei.Contains("\") Or Datei.Contains("/"), Datei, IO.Path.Combine(Pfad, Datei))
                If IO.File.Exists(r) Then
                    Dim i As System.Drawing.Image = System.Drawing.Image.FromFile(r)
                    Dim rotateFlipType As System.Drawing.RotateFlipType = System.Drawing.RotateFlipType.RotateNoneFlipNone

                    ' Only the first property with id &H112 is read, using its first two bytes.
                    ' Values 1, 3, 6 and 8 choose no turn, 180°, 90° and 270°; any other value
                    ' leaves the image unturned.
                    For Each prop As System.Drawing.Imaging.PropertyItem In i.PropertyItems
                        If prop.Id = &H112 Then
                            Dim orientationValue As Integer = BitConverter.ToInt16(prop.Value, 0)

                            Select Case orientationValue
                                Case 1
                                    rotateFlipType = System.Drawing.RotateFlipType.RotateNoneFlipNone
                                    Exit For

                                Case 3
                                    rotateFlipType = System.Drawing.RotateFlipType.Rotate180FlipNone
                                    Exit For
                                Case 6
                                    rotateFlipType = System.Drawing.RotateFlipType.Rotate90FlipNone
                                    Exit For
                                Case 8
                                    rotateFlipType = System.Drawing.RotateFlipType.Rotate270FlipNone
                                    Exit For
                            End Select
                            Exit For

                        End If
                    Next
                    ' RotateNoneFlipNone has the value 0, so the image is turned only when a
                    ' rotation was chosen.
                    If rotateFlipType <> 0 Then
                        i.RotateFlip(rotateFlipType)
                    End If
                    Dim V As New BitmapImage()

                    ' The image is re-encoded as JPEG in memory. OnLoad makes the BitmapImage read
                    ' all its data during EndInit, so it stays usable after the stream is
                    ' disposed. Every access reloads the file.
                    Using MemStream = New IO.MemoryStream()
                        i.Save(MemStream, System.Drawing.Imaging.ImageFormat.Jpeg)
                        MemStream.Position = 0
                        V.BeginInit()
                        V.CacheOption = System.Windows.Media.Imaging.BitmapCacheOption.OnLoad
                        V.UriSource = Nothing
                        V.StreamSource = MemStream
                        V.EndInit()

                    End Using
                    i.Dispose()

                    Return V
                Else
                    Return Nothing
                End If
            End Get
        End Property
        ''' <summary>
        ''' Acts only when the local file is missing. geloescht is True while the synchronous
        ''' LadeBildFTP runs. After a 1 ms delay it is set back to False, whether or not the
        ''' download succeeded.
        ''' </summary>
        Private Async Function _BildLaden() As Task

            If Not IO.File.Exists(IO.Path.Combine(Pfad, Datei)) Then
                geloescht = True
                Dim r = CType(Me.parent, BeratungsBilder)

                r.LadeBildFTP(Datei, Id.Value)

                Await Task.Delay(1)
                geloescht = False
            End If

        End Function

    End Class
    ''' <summary>
    ''' The remote path is the base address's path without its leading slash, plus the file name.
    ''' The bytes are written to the Images folder. A missing remote file writes nothing, and any
    ''' exception is swallowed.
    ''' </summary>
    Public Sub LadeBildRenci(DateiName As String, Id As Guid)
        Dim r = New Uri(CStr(FTPconnection)).AbsolutePath.TrimStart("/"c) & DateiName


        Try
            Using client As New SftpClient(New Uri(CStr(FTPconnection)).Host, "<ftp-user>", "<ftp-password>")
                client.Connect()

                If client.Exists(r) Then
                    Dim ms As New IO.MemoryStream()
                    Dim sr As New IO.StreamReader(ms)
                    client.DownloadFile(r, ms)
                    Dim zielPfad = IO.Path.Combine(Me.Pfad, DateiName)
                    IO.File.WriteAllBytes(zielPfad, ms.ToArray())

                End If

                client.Disconnect()

            End Using
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Queries the file size first. A positive size triggers a full download that overwrites any
    ''' local file of that name. A size of zero or less, or a file-unavailable FTP reply, shows a
    ''' "not found" message. Other errors are swallowed without notice.
    ''' </summary>
    Public Sub LadeBildFTP(DateiName As String, Id As Guid)

        Dim Datei = FTPconnection & "/" & DateiName

        Dim reqFTP As System.Net.FtpWebRequest
        Try
            reqFTP = DirectCast(System.Net.WebRequest.Create(Datei), System.Net.FtpWebRequest)
            reqFTP.Credentials = FTPcredential
            reqFTP.UseBinary = True
            reqFTP.Method = System.Net.WebRequestMethods.Ftp.GetDateTimestamp
            ' This second assignment replaces the first, so the request sent is the file-size
            ' query.
            reqFTP.Method = System.Net.WebRequestMethods.Ftp.GetFileSize
            Dim response As System.Net.FtpWebResponse = DirectCast(reqFTP.GetResponse(), System.Net.FtpWebResponse)


            Dim size As Long = response.ContentLength
            response.Close()
            If size > 0 Then

                Dim webClient As New System.Net.WebClient()
                webClient.Credentials = FTPcredential
                Dim dateiInhalt As Byte() = webClient.DownloadData(Datei)
                Try
                    Dim Pfad = IO.Path.Combine(Me.Pfad, DateiName)
                    Dim fs As IO.FileStream = IO.File.Create(Pfad)

                    fs.Write(dateiInhalt, 0, dateiInhalt.Length)
                    fs.Close()
                Catch ex As Exception
                    System.Windows.MessageBox.Show(ex.Message)
                End Try
            Else
                MsgBox(DateiName & vbCrLf & vbCrLf & "nicht gefunden! (auch Server)", vbInformation, "DorreTec")
            End If

        Catch ex As System.Net.WebException When TypeOf ex.Response Is System.Net.FtpWebResponse AndAlso DirectCast(ex.Response, System.Net.FtpWebResponse).StatusCode = System.Net.FtpStatusCode.ActionNotTakenFileUnavailable
            MsgBox(DateiName & vbCrLf & vbCrLf & "nicht gefunden! (auch Server)", vbInformation, "DorreTec")
        Catch ex As Exception

        End Try
    End Sub

End Class
End Namespace
