Imports ImExport.Valnonia

''' <summary>
''' The first lab order of a farm whose folder the lab's SFTP server does not have yet: the folder
''' with its eingang and ausgang is made and the order lands in eingang (SFTP stand-in
''' stubs/SftpServer on this machine).
''' </summary>
Public Class ValnoniaOrdnerTests
    Inherits DatenbankTest

    Public Sub New(fixture As DatenbankFixture)
        MyBase.New(fixture)
    End Sub

    <Fact>
    Public Sub Erster_Auftrag_eines_neuen_Betriebs_landet_in_seinem_Eingang()
        ' Climbs from the test output folder to its parent, one level at a time, until the stub
        ' script is found.
        Dim skript = AppDomain.CurrentDomain.BaseDirectory
        While Not IO.File.Exists(IO.Path.Combine(skript, "stubs", "SftpServer", "server.js"))
            skript = IO.Path.GetDirectoryName(skript.TrimEnd(IO.Path.DirectorySeparatorChar))
        End While
        ' A fresh root folder for the stub server, which starts without any farm folders.
        Dim wurzel = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "sftp_" & Guid.NewGuid.ToString("N"))).FullName
        ' A random farm name, so the farm's folder cannot already exist on the server.
        Dim ordner = "Hof_" & Guid.NewGuid.ToString("N").Substring(0, 8)
        ' The host, port and farm name are shared settings. They are saved here and put back in
        ' Finally, whether sending succeeds or throws.
        Dim vorher = (ValnoniaFtpClient.Host, ValnoniaFtpClient.Port, f.Daten.AktuelleSettings.ValnoniaBetriebName)
        Using server = Process.Start(New ProcessStartInfo("node", $"""{IO.Path.Combine(skript, "stubs", "SftpServer", "server.js")}"" ""{wurzel}""") With {
                .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True})
            Try
                ValnoniaFtpClient.Host = "127.0.0.1"
                ' The stub writes its listening port as the first line of its output. ReadLine
                ' waits for it before anything is sent.
                ValnoniaFtpClient.Port = CInt(server.StandardOutput.ReadLine())
                f.Daten.AktuelleSettings.ValnoniaBetriebName = ordner

                ' One file: its name maps to its JSON content.
                Call New ValnoniaFtpClient().DateienSenden(New Datenmodel.Dictionary(Of String, String) From {{"20260301-1-0-0.json", "{""Version"":""1""}"}})
            Finally
                ValnoniaFtpClient.Host = vorher.Host
                ValnoniaFtpClient.Port = vorher.Port
                f.Daten.AktuelleSettings.ValnoniaBetriebName = vorher.ValnoniaBetriebName
                server.StandardInput.Close()
            End Try
        End Using

        Assert.Equal("{""Version"":""1""}", IO.File.ReadAllText(IO.Path.Combine(wurzel, ordner, "eingang", "20260301-1-0-0.json")))
        Assert.True(IO.Directory.Exists(IO.Path.Combine(wurzel, ordner, "ausgang")))
        ' The farm folder must not be nested inside itself.
        Assert.False(IO.Directory.Exists(IO.Path.Combine(wurzel, ordner, ordner)))
    End Sub
End Class
