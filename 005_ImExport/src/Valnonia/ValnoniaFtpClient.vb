' Exchanges files with the lab's SFTP server in a per-farm folder and defines the shapes of the
' lab's JSON results. Each public method of ValnoniaFtpClient opens its own connection and
' resolves the farm folder through GetFolderName. It then calls CheckFolder to create that folder
' if it is missing. It works in the folder's ausgang subfolder to read, rename or delete files, or
' in its eingang subfolder to upload them. DeleteFiles only removes names that DateienLesen queued
' in FilesToDelete on the same instance, so it has to run after DateienLesen. The classes in
' Ergebnis map result JSON keys to properties through Newtonsoft.Json.
Imports Datenmodel
Imports FluentFTP
Imports Renci.SshNet
Imports Renci.SshNet.Common
Imports System.IO
Imports System.Text
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json

Namespace Valnonia

    ''' <summary>
    ''' SFTP access to one farm folder, built on SSH.NET's SftpClient; each call connects, works and
    ''' disconnects inside a Using block.
    ''' </summary>
    Public Class ValnoniaFtpClient : Inherits ViewModelMaster

        Public Sub New()
            FilesToDelete = New List(Of String)
        End Sub

        ''' <summary>
        ''' Names of ausgang files that DateienLesen found to be stale .old files; DeleteFiles
        ''' deletes exactly these names, and the list only grows on this instance.
        ''' </summary>
        Public FilesToDelete As List(Of String)
        ''' <summary>
        ''' Set by every public method before its first remote path is built, and used only for the
        ''' rest of that call.
        ''' </summary>
        Private RootFolder As String

        ''' <summary>
        ''' The lab's SFTP server and login, from the app settings ValnoniaSftpHost, ValnoniaSftpPort,
        ''' ValnoniaSftpUser and ValnoniaSftpPassword, else the values given here.
        ''' </summary>
        Public Shared Property Host As String = If(System.Configuration.ConfigurationManager.AppSettings("ValnoniaSftpHost"), "sftp.example")
        ''' <summary>
        ''' A ValnoniaSftpPort value that is not numeric makes CInt throw when the shared members
        ''' are first initialised.
        ''' </summary>
        Public Shared Property Port As Integer = CInt(If(System.Configuration.ConfigurationManager.AppSettings("ValnoniaSftpPort"), "22"))
        Public Shared Property Benutzer As String = If(System.Configuration.ConfigurationManager.AppSettings("ValnoniaSftpUser"), "SFTP_USER")
        Public Shared Property Passwort As String = If(System.Configuration.ConfigurationManager.AppSettings("ValnoniaSftpPassword"), "SFTP_PASSWORD")

        ''' <summary>
        ''' Returns each regular file in ausgang that does not end in .old, keyed by file name.
        ''' Along the way it queues old .old files for deletion. On any error it prints the
        ''' exception and returns whatever was collected before the failure.
        ''' </summary>
        Public Function DateienLesen() As Dictionary(Of String, MemoryStream)
            Dim Liste = New Dictionary(Of String, MemoryStream)
            Try
                Using Client = New SftpClient(Host, Port, Benutzer, Passwort)
                    Client.Connect()
                    RootFolder = GetFolderName()
                    CheckFolder(Client, RootFolder)
                    Dim Files = Client.ListDirectory($"{RootFolder}/ausgang")
                    For Each File In Files
                        If File.Name.StartsWith(".") Then Continue For
                        If File.IsDirectory Then Continue For
                        ' The check is case-insensitive, so "X.OLD" counts too. These are files
                        ' that ReNameFiles marked as already processed, and they are never
                        ' downloaded again.
                        If File.Name.ToLower.EndsWith(".old") Then
                            ' DateDiff counts day boundaries crossed, so a file last accessed 22
                            ' days ago gives 22 > 21 and is queued, while one from 21 days ago is
                            ' kept.
                            If DateDiff(DateInterval.Day, File.LastAccessTime, Now) > 21 Then
                                FilesToDelete.Add(File.Name)
                            End If
                        Else
                            ' The whole file is held in memory. After the download the stream's
                            ' position sits after the last byte, so readers must set Position to 0
                            ' first.
                            Dim Memory = New MemoryStream()
                            Dim reader = New StreamReader(Memory)
                            Client.DownloadFile($"{RootFolder}/ausgang/{File.Name}", Memory)
                            Liste(File.Name) = Memory
                        End If
                    Next
                    Client.Disconnect()
                End Using
            Catch ex As Exception
                Print.Fehler(ex.ToString)
            End Try
            Return Liste
        End Function

        ''' <summary>
        ''' Writes each value as a file in eingang, named by its key. The keys are taken relative to
        ''' eingang because the client changes into that directory first. Errors are shown in an
        ''' error window, and files already uploaded stay on the server.
        ''' </summary>
        Public Sub DateienSenden(Daten As Dictionary(Of String, String))
            Try
                Using Client = New SftpClient(Host, Port, Benutzer, Passwort)
                    Client.Connect()
                    RootFolder = GetFolderName()
                    CheckFolder(Client, RootFolder)
                    Client.ChangeDirectory($"{RootFolder}/eingang")
                    For Each item In Daten
                        Dim Memory = New MemoryStream()
                        ' Text is encoded as Latin-1, so characters outside that set are replaced
                        ' by the encoder's fallback character.
                        Dim encoding = Text.Encoding.GetEncoding("ISO-8859-1")
                        Dim writer = New StreamWriter(Memory, encoding)
                        writer.Write(item.Value)
                        writer.Flush()

                        ' The StreamWriter leaves the position at the end. Without this rewind
                        ' UploadFile would read from the end and send an empty file.
                        Memory.Position = 0
                        Client.UploadFile(Memory, item.Key)
                    Next
                    Client.Disconnect()
                End Using
            Catch ex As Exception
                Print.FehlerWindow(ex, "ImExport -> ValnoniaFTPClient -> DateiSenden", 90, False, Nothing)
            End Try
        End Sub


        ''' <summary>
        ''' Appends .old to each ausgang file whose name is in Files, which hides it from later
        ''' DateienLesen calls until it ages into deletion. Exceptions are caught and dropped, so
        ''' renames done before a failure remain in place.
        ''' </summary>
        Public Sub ReNameFiles(Files As List(Of String))
            ' When the support configuration is active nothing is renamed, so the same files are
            ' read again next time.
            If DModell.IstSupportConfig Then
                Return
            End If
            Try
                Using Client = New SftpClient(Host, Port, Benutzer, Passwort)
                    Client.Connect()
                    RootFolder = GetFolderName()
                    CheckFolder(Client, RootFolder)
                    Dim DirrList = Client.ListDirectory($"{RootFolder}/ausgang")
                    For Each File In DirrList
                        If File.Name.StartsWith(".") Then Continue For
                        If File.IsDirectory Then Continue For
                        ' Names are compared exactly, as given by the server, including case.
                        If Files.Contains(File.Name) Then
                            Dim name = $"{RootFolder}/ausgang/{File.Name}"
                            Client.RenameFile(name, name & ".old")
                        End If
                    Next
                    Client.Disconnect()
                End Using
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Deletes the ausgang files named in FilesToDelete. Names queued by DateienLesen that have
        ''' since disappeared are simply not matched. As in ReNameFiles, a failure ends the work
        ''' silently.
        ''' </summary>
        Public Sub DeleteFiles()
            Try
                Using Client = New SftpClient(Host, Port, Benutzer, Passwort)
                    Client.Connect()
                    RootFolder = GetFolderName()
                    CheckFolder(Client, RootFolder)
                    Dim DirrList = Client.ListDirectory($"{RootFolder}/ausgang")
                    For Each File In DirrList
                        If File.Name.StartsWith(".") Then Continue For
                        If File.IsDirectory Then Continue For
                        If FilesToDelete.Contains(File.Name) Then
                            Dim name = $"{RootFolder}/ausgang/{File.Name}"
                            Client.Delete(name)
                        End If
                    Next
                    Client.Disconnect()

                End Using
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Creates ausgang and eingang only when the farm folder itself is missing. An existing
        ''' folder is left as it is. The client goes back to the directory it was in, where the
        ''' callers' paths start.
        ''' </summary>
        Private Sub CheckFolder(client As SftpClient, FolderName As String)
            ' Lists the directory the session starts in, which is where the farm folder is looked
            ' for and created.
            Dim DirrList = client.ListDirectory("")
            Dim Folder = DirrList.Where(Function(F) F.Name = FolderName).FirstOrDefault
            If Folder Is Nothing Then
                client.CreateDirectory(FolderName)
                client.ChangeDirectory(FolderName)
                client.CreateDirectory("ausgang")
                client.CreateDirectory("eingang")
                client.ChangeDirectory("..")
            End If
        End Sub

        ''' <summary>
        ''' Returns the farm's folder name. A name stored in the settings is reused. Otherwise it is
        ''' built from the farm's contact name and its number of type Valnonia, then saved, so later
        ''' changes to the contact name do not move the folder.
        ''' </summary>
        Private Function GetFolderName() As String

            Dim Folder = DModell.AktuelleSettings.ValnoniaBetriebName
            If String.IsNullOrWhiteSpace(Folder) Then
                ' First throws if the farm has no number of that type. The exception reaches the
                ' calling method's Catch, and nothing is saved.
                Dim BetrieNummer = DModell.AktuellerBetrieb.Betriebsnummern.Values.Where(Function(Nr) Nr.ZugeordneteNummer.Id = Stammdaten.NummernArt.Valnonia).First.Nummer

                Folder = DModell.AktuellerBetrieb.Kontakt.Name
                ' Umlauts and ß are spelled out and spaces and hyphens become underscores before
                ' truncation, so "Müller-Hof Süd" becomes "Mueller_Hof_Sued", which is 16
                ' characters.
                Folder = Folder.Replace("ä", "ae")
                Folder = Folder.Replace("ö", "oe")
                Folder = Folder.Replace("ü", "ue")
                Folder = Folder.Replace("Ä", "Ae")
                Folder = Folder.Replace("Ö", "Oe")
                Folder = Folder.Replace("Ü", "Ue")
                Folder = Folder.Replace("ß", "ss")
                Folder = Folder.Replace(" ", "_")
                Folder = Folder.Replace("-", "_")
                ' The 20-character limit applies to the converted name only; the suffix is added
                ' afterwards. With number 12345 the example above becomes
                ' "Mueller_Hof_Sued_12345".
                If Folder.Length > 20 Then
                    Folder = Folder.Substring(0, 20)
                End If
                Folder &= "_" & BetrieNummer
                DModell.AktuelleSettings.ValnoniaBetriebName = Folder
                ' The settings are persisted right away, so every later call, including ones from
                ' other instances, uses the same folder.
                DModell.AktuelleSettings.Speichern(True, True, Nothing)
            End If
            Return Folder
        End Function
    End Class

    Namespace Ergebnis

        ''' <summary>
        ''' Soil values and their classes from a result, one property per JSON key.
        ''' </summary>
        Public Class Boden
#Region "Eigenschaften"

            <Newtonsoft.Json.JsonProperty("Unterkultur")>
            Public Property Unterkultur As String


            <Newtonsoft.Json.JsonProperty("Bodennutzung")>
            Public Property Bodennutzung As String


            <Newtonsoft.Json.JsonProperty("Ernteabfuhr")>
            Public Property Ernteabfuhr As String


            <Newtonsoft.Json.JsonProperty("Ertragserwartung")>
            Public Property Ertragserwartung As Integer


            <Newtonsoft.Json.JsonProperty("PH_Wert")>
            Public Property PHWert As Double


            <Newtonsoft.Json.JsonProperty("P_Wert")>
            Public Property PWert As Integer


            <Newtonsoft.Json.JsonProperty("K_Wert")>
            Public Property KWert As Double


            <Newtonsoft.Json.JsonProperty("MG_Wert")>
            Public Property MGWert As Integer


            ''' <summary>
            ''' Nullable, so a missing or null B_Wert stays Nothing instead of becoming 0; Bor is
            ''' handled the same way.
            ''' </summary>
            <Newtonsoft.Json.JsonProperty("B_Wert")>
            Public Property BWert As Double?


            <Newtonsoft.Json.JsonProperty("P_Entzug")>
            Public Property PEntzug As Double


            <Newtonsoft.Json.JsonProperty("PH_Klasse")>
            Public Property PHKlasse As String


            <Newtonsoft.Json.JsonProperty("P_Klasse")>
            Public Property PKlasse As String


            <Newtonsoft.Json.JsonProperty("K_Klasse")>
            Public Property KKlasse As String


            <Newtonsoft.Json.JsonProperty("MG_Klasse")>
            Public Property MGKlasse As String


            <Newtonsoft.Json.JsonProperty("B_Klasse")>
            Public Property BKlasse As String


            <Newtonsoft.Json.JsonProperty("Kalk")>
            Public Property Kalk As Integer


            <Newtonsoft.Json.JsonProperty("Phosphor")>
            Public Property Phosphor As Integer


            <Newtonsoft.Json.JsonProperty("Kalium")>
            Public Property Kalium As Integer


            <Newtonsoft.Json.JsonProperty("Magnesium")>
            Public Property Magnesium As Integer


            <Newtonsoft.Json.JsonProperty("Bor")>
            Public Property Bor As Double?
#End Region
        End Class

        ''' <summary>
        ''' One row of element values, with one nullable column per sampling depth.
        ''' </summary>
        Public Class Elemente
#Region "Eigenschaften"

            <Newtonsoft.Json.JsonProperty("Element")>
            Public Property Element As String


            <Newtonsoft.Json.JsonProperty("Kurz")>
            Public Property Kurz As String


            <Newtonsoft.Json.JsonProperty("Einheit")>
            Public Property Einheit As String


            ''' <summary>
            ''' Depth keys such as "0-15cm" cannot be property names, so JsonProperty maps each one
            ''' to a ValXXcm property. A depth that is absent from the row stays Nothing.
            ''' </summary>
            <Newtonsoft.Json.JsonProperty("0-15cm")>
            Public Property Val015cm As Double?


            <Newtonsoft.Json.JsonProperty("0-30cm")>
            Public Property Val030cm As Double?


            <Newtonsoft.Json.JsonProperty("30-60cm")>
            Public Property Val3060cm As Double?


            <Newtonsoft.Json.JsonProperty("60-90cm")>
            Public Property Val6090cm As Double?


            <Newtonsoft.Json.JsonProperty("15-30cm")>
            Public Property Val1530cm As Double?


            <Newtonsoft.Json.JsonProperty("0-60cm")>
            Public Property Val060cm As Double?


#End Region
        End Class

        ''' <summary>
        ''' Root object of a result document. Elemente is an array with one entry per element row.
        ''' </summary>
        Public Class Ergbenis
#Region "Eigenschaften"

            <Newtonsoft.Json.JsonProperty("Version")>
            Public Property Version As String


            <Newtonsoft.Json.JsonProperty("Kopf")>
            Public Property Kopf As Kopf


            <Newtonsoft.Json.JsonProperty("Elemente")>
            Public Property Elemente As Elemente()


            <Newtonsoft.Json.JsonProperty("Nmin")>
            Public Property Nmin As Nmin


            <Newtonsoft.Json.JsonProperty("PK")>
            Public Property PK As PK


#End Region
        End Class

        Public Class KoordinatenEinzelpunkt
#Region "Eigenschaften"

            <Newtonsoft.Json.JsonProperty("Nord")>
            Public Property Nord As Double?


            <Newtonsoft.Json.JsonProperty("Ost")>
            Public Property Ost As Double?


#End Region
        End Class

        Public Class KoordinatenFlaeche
#Region "Eigenschaften"

            ''' <summary>
            ''' Both lists start out empty, so a document without Nord or Ost still yields a usable,
            ''' empty list.
            ''' </summary>
            <Newtonsoft.Json.JsonProperty("Nord")>
            Public Property Nord As New List(Of Double?)


            <Newtonsoft.Json.JsonProperty("Ost")>
            Public Property Ost As New List(Of Double?)


#End Region
        End Class
    End Namespace
End Namespace
