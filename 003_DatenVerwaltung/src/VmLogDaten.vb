' Shows the communication log in a window as a filtered, date-sorted view over the shared log
' collection, with read-state and direction filters set through two properties. ShowLog opens at
' most one window at a time and restores its saved position. The window's Closing handler calls
' SavePos, which marks the shown entries as read, stores the window geometry and sends all
' resulting queries in one batch. Clicking an entry opens the named file from a local folder, or
' first fetches it from the FTP server when central storage is configured.
Imports System.ComponentModel
Imports System.Net
Imports System.Windows
Imports System.Windows.Data
Imports Datenmodel
Imports Datenmodel.Datenbank
Imports Datenmodel.GrundDaten.KommunikationsLogs

Public Class VmLogDaten
    Inherits ViewModellMaster
    Public Sub New()
        ' The view wraps the shared collection, so filtering and sorting here change only what
        ' this window shows, not the underlying list.
        LogView = New ListCollectionView(DModell.Grunddaten.KommunikationsLog.LogListe.DataCollection)
    End Sub
    ''' <summary>
    ''' Set while a log window is open and cleared in SavePos when it closes, so ShowLog can open a
    ''' new one.
    ''' </summary>
    Private Offen As Boolean
    Public Property LogView As ListCollectionView
    Public Sub ShowLog()
        If Offen = False Then
            Dim fwp As New fwpLogContainer
            Offen = True
            fwp.DataContext = Me
            fwp.Owner = DModell.MainWindow
            fwp.Left = DModell.AktuelleSettings.LogWinLeft
            fwp.Height = DModell.AktuelleSettings.LogWinHeight
            fwp.Top = DModell.AktuelleSettings.LogWinTop
            fwp.Width = DModell.AktuelleSettings.LogWinWidth
            FiltereLog()
            ' Clearing first keeps repeated openings from stacking the same sort; entries then
            ' appear newest first by Datum.
            LogView.SortDescriptions.Clear()
            LogView.SortDescriptions.Add(New SortDescription("Datum", ListSortDirection.Descending))
            fwp.Show()
        End If

    End Sub

    Private KLogFilter As New KommunikationsLogFilter
    ''' <summary>
    ''' The view calls Filter for each item. Example: Gesendet with Ungelesen keeps only sent
    ''' entries not yet read. Items that are not KommunikationsLog are hidden, and Alle, like any
    ''' FilterArten other than Gelesen or Ungelesen, skips that check.
    ''' </summary>
    Private Class KommunikationsLogFilter
        Public NarichtenArt As NachrichtenArten = NachrichtenArten.Alle
        Public FilterArt As FilterArten = FilterArten.Ungelesen
        Public Function Filter(item As Object) As Boolean
            Dim LI As KommunikationsLog = TryCast(item, KommunikationsLog)
            If LI IsNot Nothing Then
                If NarichtenArt = NachrichtenArten.Empfangen AndAlso LI.Gesendet = True Then Return False
                If NarichtenArt = NachrichtenArten.Gesendet AndAlso LI.Gesendet = False Then Return False
                If FilterArt = FilterArten.Gelesen AndAlso LI.Gelesen = False Then Return False
                If FilterArt = FilterArten.Ungelesen AndAlso LI.Gelesen = True Then Return False
                Return True
            Else
                Return False
            End If
        End Function
    End Class
    Private Sub FiltereLog()
        ' Re-assigning the delegate makes the view run the predicate again, so changes to
        ' KLogFilter's fields show only after this call.
        LogView.Filter = AddressOf KLogFilter.Filter
    End Sub

    ''' <summary>
    ''' Marks every entry that passes the current filter as read and stores the window geometry. It
    ''' then sends all collected queries in one DModell.Query call.
    ''' </summary>
    Public Sub SavePos(ByVal left As Double, ByVal top As Double, ByVal height As Double, ByVal width As Double)
        Try
            Dim QL As New List(Of Query)
            For Each LI As KommunikationsLog In LogView
                If LI.Gelesen = False Then
                    LI.Gelesen = True
                    QL.AddRange(LI.Speichern(False, True, Nothing))
                End If
            Next
            DModell.AktuelleSettings.LogWinLeft = left
            DModell.AktuelleSettings.LogWinTop = top
            DModell.AktuelleSettings.LogWinHeight = height
            DModell.AktuelleSettings.LogWinWidth = width
            QL.AddRange(DModell.AktuelleSettings.Speichern(False, True, Nothing))
            Offen = False
            DModell.Query(QL, False, False)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Local folder for files named in log entries, under the user's Documents folder. The tenant
    ''' version adds a subfolder per BetriebsId.
    ''' </summary>
    Private Function DungePfad() As String
        If DModell.IstMandantenVersion Then
            Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "ProFlura", DModell.BetriebsId, "Düngebedarf")
        Else
            Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "ProFlura", "Düngebedarf")
        End If
    End Function

    Private _FilterArt As FilterArten = FilterArten.Ungelesen
    ''' <summary>
    ''' The setter mirrors the value into KLogFilter and refilters. The defaults match the filter's
    ''' own, so the property and the view agree before any set.
    ''' </summary>
    Public Property FilterArt As FilterArten
        Set(value As FilterArten)
            _FilterArt = value
            KLogFilter.FilterArt = value
            FiltereLog()
        End Set
        Get
            Return _FilterArt
        End Get
    End Property
    Private _NachritenArt As NachrichtenArten = NachrichtenArten.Alle
    Public Property NachrichtenArt As NachrichtenArten
        Set(value As NachrichtenArten)
            _NachritenArt = value
            KLogFilter.NarichtenArt = value
            FiltereLog()
        End Set
        Get
            Return _NachritenArt
        End Get
    End Property

    ''' <summary>
    ''' Works only with central storage. It asks the server for the file size first. A size above
    ''' zero downloads the file into the local folder and opens it; otherwise it reports the file
    ''' missing on the server as well.
    ''' </summary>
    Private Sub FtpSuche(ByVal Datei As String)
        If DModell.ProgrammConfig.ZentraleDatenablage Then
            If IO.Directory.Exists(DungePfad) = False Then IO.Directory.CreateDirectory(DungePfad)
            Dim neueDatei As String = PfadInOrdner(DungePfad, Datei)
            If neueDatei Is Nothing Then Return
            Dim FPfad As String = DModell.FTPconnectionPfad & "/" & Datei
            Try
                Dim request As FtpWebRequest = CType(WebRequest.Create(FPfad), FtpWebRequest)
                request.Credentials = DModell.FTPCredntials
                request.Method = "SIZE"
                Dim response As FtpWebResponse = CType(request.GetResponse, FtpWebResponse)

                Dim size As Long = response.ContentLength
                response.Close()

                If size > 0 Then
                    Dim request1 As New WebClient
                    request1.Credentials = DModell.FTPCredntials

                    Dim response1 As Byte() = request1.DownloadData(FPfad)
                    Try
                        Using FileStream1 As IO.FileStream = IO.File.Create(neueDatei)
                            FileStream1.Write(response1, 0, response1.Length)
                        End Using

                        ShowFile(neueDatei)
                    Catch ex As Exception
                        MessageBox.Show(ex.Message)
                    End Try
                Else
                    MsgBox(Datei & vbCrLf & vbCrLf & "nicht gefunden! (auch Server)", MsgBoxStyle.Information, "ProFlura")
                End If
            Catch ex As Exception

            End Try
        Else
            MsgBox(Datei & vbCrLf & vbCrLf & "nicht gefunden!", MsgBoxStyle.Information, "ProFlura")
        End If
    End Sub
    ''' <summary>
    ''' Opens the local copy if it exists; otherwise it tries the server through FtpSuche.
    ''' </summary>
    Public Sub OnItemClick(Datei As String)
        Try
            Dim Pfad As String = PfadInOrdner(DungePfad, Datei)
            If Pfad Is Nothing Then Return
            If IO.File.Exists(Pfad) = True Then
                ShowFile(Pfad)
            Else
                FtpSuche(Datei)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the full path only if it lies inside basis, otherwise Nothing. The added separator
    ''' stops sibling folders from matching: with basis C:\D\A, the name ..\A2\x.pdf gives
    ''' C:\D\A2\x.pdf, which does not start with C:\D\A\.
    ''' </summary>
    Private Function PfadInOrdner(ByVal basis As String, ByVal datei As String) As String
        Dim basisVoll As String = IO.Path.GetFullPath(basis).TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
        Dim voll As String = IO.Path.GetFullPath(IO.Path.Combine(basis, datei))
        If voll.StartsWith(basisVoll, StringComparison.OrdinalIgnoreCase) Then Return voll
        Return Nothing
    End Function
    Public Sub ShowFile(ByVal pfad As String)
        Dim PSI As New ProcessStartInfo
        PSI.FileName = pfad
        ' Opens the file with the program registered for its extension.
        PSI.UseShellExecute = True
        Process.Start(PSI)
    End Sub
End Class
