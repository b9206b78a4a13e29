''' <summary>
''' Sends log and error messages to several outputs, and Daten.isServer decides which ones apply.
''' DebugAusgabe writes debug or console output, write appends to a local log file, sendToServer
''' posts each distinct text once, and PrintLogServer keeps per-area files on the server only. The
''' Common module holds the In_Debug switch that DebugAusgabe reads. Print is a lazily created
''' singleton whose only instance state is ErrorMap, which the shared methods use to drop repeated
''' messages.
''' </summary>
Public Module Common
    ''' <summary>
    ''' Because this defaults to True, DebugAusgabe writes only to debug output until it is cleared.
    ''' </summary>
    Public In_Debug As Boolean = True
End Module
Public NotInheritable Class Print
    ''' <summary>
    ''' ExecutionAndPublication makes sure only one Print is ever created, even when the first
    ''' accesses run in parallel.
    ''' </summary>
    Private Shared ReadOnly _instance As New Lazy(Of Print)(Function() New Print, System.Threading.LazyThreadSafetyMode.ExecutionAndPublication)

    Public Shared ReadOnly Property Instance As Print
        Get
            Return _instance.Value
        End Get
    End Property
    ''' <summary>
    ''' Holds the texts already posted to the server. Only the key matters, and entries are added
    ''' but never removed, so the map grows for as long as the process runs.
    ''' </summary>
    Dim ErrorMap As New Dictionary(Of String, Integer)

    ''' <summary>
    ''' Writes to debug output and the local file only, and never to the server.
    ''' </summary>
    Public Shared Sub LogLokal(s As String)
        DebugAusgabe(s)
        write(s)
    End Sub
    ''' <summary>
    ''' Writes to debug or console output, to the server unless running as server, and to the local
    ''' file. The exception goes only to DebugAusgabe.
    ''' </summary>
    Public Shared Sub Log(s As String, Optional ex As Exception = Nothing)
        DebugAusgabe(s)
        If ex IsNot Nothing Then DebugAusgabe(ex.ToString)
        If Not Daten.isServer Then sendToServer(s)
        write(s)
    End Sub
    ''' <summary>
    ''' Does nothing on the server. On a client it writes the hierarchy and the exception to debug
    ''' output and to the file, also posts them unless NurLocal is set, and finally raises the
    ''' model's error event with Relefanz.
    ''' </summary>
    Public Shared Sub FehlerWindow(ex As Exception, Aufrufhierachie As String, Relefanz As Integer, Optional NurLocal As Boolean = False, Optional Zusatzinfo As Object = Nothing)
        If Daten.isServer Then Exit Sub
        DebugAusgabe(Aufrufhierachie)
        DebugAusgabe(ex.ToString)

        write(Aufrufhierachie & " " & ex.ToString)
        If Not NurLocal Then sendToServer(Aufrufhierachie & " " & ex.ToString)
        Daten.Instance.OnRaiseError(ex, Aufrufhierachie, Relefanz)
    End Sub
    Public Shared Sub Fehler(s As String)
        Log(s)
        ' The message box appears only on a client whose configuration is the support one.
        If Not Daten.isServer AndAlso Daten.Instance.IstSupportConfig Then MsgBox(s)
    End Sub
    ''' <summary>
    ''' Goes only to DebugAusgabe, so with In_Debug cleared it writes nothing on a client.
    ''' </summary>
    Public Shared Sub AccessAlt(s As String)
        DebugAusgabe(s)
    End Sub
    Private Shared Sub sendToServer(s As String)
        If Daten.isServer = False Then
            _sendToServer(s)
        End If
    End Sub
    ''' <summary>
    ''' Texts are cut to 1000 characters first, so two messages that agree in their first 1000
    ''' characters count as the same one. Checking and adding under the lock lets only one caller
    ''' post a given text. The text is recorded before posting, so a post that fails, or that is
    ''' skipped because Daten.Instance is Nothing, is never tried again. Any exception is swallowed,
    ''' so logging never throws to the caller.
    ''' </summary>
    Private Shared Sub _sendToServer(s As String)
        Try
            If s.Length > 1000 Then s = s.Substring(0, 1000)

            SyncLock Print.Instance.ErrorMap
                If Print.Instance.ErrorMap.ContainsKey(s) Then
                    Exit Sub
                End If

                Print.Instance.ErrorMap.Add(s, 1)
            End SyncLock
            Dim datenInstanz = Daten.Instance
            If datenInstanz Is Nothing Then Exit Sub
            Dim para As New Dictionary(Of String, String)
            para("Error") = s
            para("Rechnername") = System.Environment.MachineName
            ' Along with the message, the server receives the machine name and the entry
            ' assembly's version.
            para("Version") = Reflection.Assembly.GetEntryAssembly().GetName().Version.ToString
            Stuff.Http.postHttp("Service/PostError", para, True, Nothing)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Appends a line stamped with Now to ProFlura.log in the common application data folder. On
    ''' any failure, such as the file being locked, it waits 10 ms and calls itself again. It gives
    ''' up and returns False when attempt 11 fails: versuch goes 1, 2, …, 11, and only 11 &gt; 10
    ''' stops it.
    ''' </summary>
    Private Shared Function write(s As String, Optional versuch As Integer = 1) As Boolean
        Try
            Dim path = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
            Dim folder = IO.Path.Combine(path, "FENNETO-Solutions", "ProFlura")
            If Not IO.Directory.Exists(folder) Then
                IO.Directory.CreateDirectory(folder)
            End If
            Dim fileName = IO.Path.Combine(folder, "ProFlura.log")
            Using sw As IO.StreamWriter = IO.File.AppendText(fileName)
                sw.WriteLine(Now & " " & s)
                sw.Close()
            End Using
            Return True
        Catch ex As Exception
            If versuch > 10 Then
                Return False
            End If
            System.Threading.Thread.Sleep(10)
            Return write(s, versuch + 1)
        End Try
    End Function
    ''' <summary>
    ''' A null value is printed as the text "null", and each pair ends in a comma.
    ''' </summary>
    Public Shared Sub PrintDictionary(dictonary As Dictionary(Of String, Object))
        For Each kvp In dictonary
            DebugAusgabe($"{kvp.Key}: {If(kvp.Value Is Nothing, "null", kvp.Value)},")

        Next
    End Sub
    ''' <summary>
    ''' When In_Debug is True, output goes only to Debug.WriteLine. Otherwise it goes to the console
    ''' on the server, and a client writes nothing.
    ''' </summary>
    Public Shared Sub DebugAusgabe(s)
        If Common.In_Debug Then
            Debug.WriteLine(s)
        Else
            If Daten.isServer Then Console.WriteLine(s)
        End If
    End Sub

    ''' <summary>
    ''' Both LogTracking and LogDbBackup write only on the server, to Tracking.log or DbBackup.log.
    ''' </summary>
    Public Shared Sub LogTracking(message As String)
        PrintLogServer(message, "Tracking")
    End Sub
    Public Shared Sub LogDbBackup(message As String)
        PrintLogServer(message, "DbBackup")
    End Sub
    ''' <summary>
    ''' Writes under the application base directory, for example AppData/Log/Tracking.log for
    ''' bereich "Tracking", and stamps each line as yyyy-MM-dd HH:mm:ss. On a client it does
    ''' nothing. Failures are retried every 10 ms until the 11th attempt, as in write, and after
    ''' that they are dropped silently.
    ''' </summary>
    Private Shared Sub PrintLogServer(message As String, bereich As String, Optional versuch As Integer = 1)
        Try
            If Daten.isServer = True Then
                Dim basisDir = AppContext.BaseDirectory
                Dim logPath = IO.Path.Combine(basisDir, "AppData", "Log", $"{bereich}.log")

                If Not IO.Directory.Exists(IO.Path.GetDirectoryName(logPath)) Then IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(logPath))
                IO.File.AppendAllText(logPath, $"{DateTime.Now:yyyy-MM-dd HH:mm:ss} {message}" & Environment.NewLine)
            End If
        Catch ex As Exception
            If versuch > 10 Then Exit Sub
            versuch += 1
            System.Threading.Thread.Sleep(10)
            PrintLogServer(message, bereich, versuch)
        End Try
    End Sub
End Class
