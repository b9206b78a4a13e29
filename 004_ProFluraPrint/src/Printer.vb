' Prints a WinForms WebBrowser's page either straight to the "Microsoft Print to PDF" printer or
' through the print dialog, after overwriting the Internet Explorer page setup values in the
' current user's registry with fixed duplex and orientation values, an empty header and footer and
' zero margins. setPrintSettings saves the originals into fields and writes the fixed values.
' setPrintSettingsBack, an Async Sub, writes them back about one second later, and pendingRestores
' makes overlapping calls share one saved set. PrintAsPDF also switches the Windows default
' printer and schedules switching it back the same way.
Imports System.Drawing.Printing
Imports Microsoft.Win32

Public Class Printer

    Private PrintDocument As New System.Drawing.Printing.PrintDocument

    Private keyDuplex As String
    Private keyOrientation As String
    Private keyHeader As String
    Private keyFooter As String
    Private keyBottom As String
    Private keyLeft As String
    Private keyRight As String
    Private keyTop As String
    ''' <summary>
    ''' Counts setPrintSettings calls whose restore has not run yet. For example, two dialog prints
    ''' within a second raise it to 1 and then 2. The first restore drops it to 1 and exits, and the
    ''' second drops it to 0 and writes back the values saved by the first call.
    ''' </summary>
    Private pendingRestores As Integer

    Public Function PrintAsPDF(ByVal Browser As System.Windows.Forms.WebBrowser) As Boolean

        Dim default_printer As String

        ' A new PrintDocument starts on the current default printer, so this reads that printer's
        ' name before it is changed.
        default_printer = PrintDocument.DefaultPageSettings.PrinterSettings.PrinterName

        If SetPrinterDefault("Microsoft Print to PDF") = True Then

            setPrintSettings()

            Browser.Print()

            ' This is an Async Sub that returns at its first Await, so True is returned before the
            ' old default printer is set back.
            SetPrinterDefaultAsync(default_printer)

            setPrintSettingsBack()

            Return True

        Else

            Return False

        End If

    End Function

    Public Sub PrintWithDialog(ByVal Browser As System.Windows.Forms.WebBrowser)

        setPrintSettings()

        Browser.ShowPrintDialog()

        setPrintSettingsBack()

    End Sub

    ''' <summary>
    ''' Declares the ANSI SetDefaultPrinterA from winspool, where a nonzero result means success.
    ''' </summary>
    Private Declare Function SetPrinterDef Lib "winspool.drv" Alias "SetDefaultPrinterA" (ByVal lpPrinter As String) As Integer

    ''' <summary>
    ''' A missing registry value is kept as Nothing, so the restore deletes that value instead of
    ''' writing it back. The saved values live in fields and are read only when no restore is
    ''' pending, so a second call before the restore has run keeps the first originals.
    ''' </summary>
    Private Sub setPrintSettings()

        Dim Basiskey As String

        Basiskey = "HKEY_CURRENT_USER\Software\Microsoft\Internet Explorer\PageSetup"

        If pendingRestores = 0 Then
        keyDuplex = My.Computer.Registry.GetValue(Basiskey, "duplex", Nothing)
        keyOrientation = My.Computer.Registry.GetValue(Basiskey, "orientation", Nothing)
        keyHeader = My.Computer.Registry.GetValue(Basiskey, "header", Nothing)
        keyFooter = My.Computer.Registry.GetValue(Basiskey, "footer", Nothing)
        keyBottom = My.Computer.Registry.GetValue(Basiskey, "margin_bottom", Nothing)
        keyLeft = My.Computer.Registry.GetValue(Basiskey, "margin_left", Nothing)
        keyRight = My.Computer.Registry.GetValue(Basiskey, "margin_right", Nothing)
        keyTop = My.Computer.Registry.GetValue(Basiskey, "margin_top", Nothing)
        End If
        pendingRestores += 1

        ' These fixed values are written on every call, whether or not the originals were just
        ' saved.
        My.Computer.Registry.SetValue(Basiskey, "duplex", "1")
        My.Computer.Registry.SetValue(Basiskey, "orientation", "2")
        My.Computer.Registry.SetValue(Basiskey, "header", "")
        My.Computer.Registry.SetValue(Basiskey, "footer", "")
        My.Computer.Registry.SetValue(Basiskey, "margin_bottom", "0.00000")
        My.Computer.Registry.SetValue(Basiskey, "margin_left", "0.00000")
        My.Computer.Registry.SetValue(Basiskey, "margin_right", "0.00000")
        My.Computer.Registry.SetValue(Basiskey, "margin_top", "0.00000")

    End Sub

    Private Function SetPrinterDefault(ByVal sPrinter As String) As Boolean

        Dim nReturnValue As Integer

        nReturnValue = SetPrinterDef(sPrinter)

        Return nReturnValue <> 0

    End Function

    Public Async Sub setPrintSettingsBack()

        ' The caller does not wait, because this method returns here and finishes about one second
        ' later.
        Await Task.Delay(1000)

        If pendingRestores > 0 Then pendingRestores -= 1
        If pendingRestores > 0 Then Exit Sub

        ' The key is opened writable. DeleteValue throws when a value is absent, and each value
        ' here was written by setPrintSettings.
        Using Key As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Internet Explorer\PageSetup", True)

        If keyDuplex Is Nothing Then
            Key.DeleteValue("duplex")
        Else
            Key.SetValue("duplex", keyDuplex)
        End If

        If keyOrientation Is Nothing Then
            Key.DeleteValue("orientation")
        Else
            Key.SetValue("orientation", keyOrientation)
        End If

        If keyHeader Is Nothing Then
            Key.DeleteValue("header")
        Else
            Key.SetValue("header", keyHeader)
        End If

        If keyFooter Is Nothing Then
            Key.DeleteValue("footer")
        Else
            Key.SetValue("footer", keyFooter)
        End If

        If keyBottom Is Nothing Then
            Key.DeleteValue("margin_bottom")
        Else
            Key.SetValue("margin_bottom", keyBottom)
        End If

        If keyLeft Is Nothing Then
            Key.DeleteValue("margin_left")
        Else
            Key.SetValue("margin_left", keyLeft)
        End If

        If keyRight Is Nothing Then
            Key.DeleteValue("margin_right")
        Else
            Key.SetValue("margin_right", keyRight)
        End If

        If keyTop Is Nothing Then
            Key.DeleteValue("margin_top")
        Else
            Key.SetValue("margin_top", keyTop)
        End If
        End Using

    End Sub

    Private Async Sub SetPrinterDefaultAsync(ByVal sPrinter As String)

        Await Task.Delay(1000)
        SetPrinterDefault(sPrinter)

    End Sub

End Class
