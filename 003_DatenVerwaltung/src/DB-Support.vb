' Sends a copy of the database for support. ShowDB2Support derives the base folder and opens the
' dialog bound to the view model. OK locks the form and calls OnÜbertragen, which zips and uploads
' the copy, closes the dialog through OnKomplett and posts the typed message over HTTP.
Imports System.Windows
Imports Datenmodel
Imports Datenmodel.Stuff

''' <summary>
''' Interaktionslogik für fwpDatenbankSupport.xaml
''' </summary>
Partial Public Class fwpDatenbankSupport
    Inherits Window
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    Private Sub BtOK_Click(sender As Object, e As RoutedEventArgs) Handles btOK.Click
        ' Visibility 0 is Visible. The 2 used below is Collapsed, which hides both buttons so the
        ' transfer is neither restarted nor cancelled midway.
        txAktion.Visibility = 0

        txNachricht.IsReadOnly = True


        Dim vm As vmDB2Support = TryCast(Me.DataContext, vmDB2Support)
        btCancel.Visibility = 2
        btOK.Visibility = 2
        ' As an Async Sub it returns at its first Await, and OnKomplett closes the dialog later.
        vm.OnÜbertragen()
    End Sub

    Private Sub btCancel_Click(sender As Object, e As RoutedEventArgs) Handles btCancel.Click
        Me.DialogResult = False
    End Sub

    Public Sub OnKomplett()
        Me.DialogResult = True
    End Sub
End Class
Public Class vmDB2Support
    Inherits ViewModellMaster
    Private WithEvents ClientFTP As FTPclient
    Private fSupport As fwpDatenbankSupport
    Private Pfad As String = DModell.Access.getPfad
    Public Sub ShowDB2Support()
        'Pfad ermitteln
        Dim pf As String = DModell.Access.getPfad
        Dim i As Integer = pf.IndexOf("DataBase")

        ' Drops the separator and everything from "DataBase" on: for "C:\App\DataBase\x.mdb", i is
        ' 7 and Pfad becomes "C:\App".
        Pfad = pf.Substring(0, i - 1)
        'Support anbieten
        fSupport = New fwpDatenbankSupport
        fSupport.Owner = DModell.MainWindow
        fSupport.DataContext = Me

        If fSupport.ShowDialog Then

        End If

    End Sub
    Public Async Sub OnÜbertragen()
        fSupport.txAktion.Text = "Datenbankdatei übertragen"

        ClientFTP = New FTPclient With {.Betrieb = DModell.BetriebsId}
        Dim mdb As String = System.IO.Path.Combine(Pfad, "Temp", "ProFlura.mdb")
        Dim MdbOrg As String = System.IO.Path.Combine(Pfad, "DataBase", "ProFlura.mdb")
        Dim ZF As String = System.IO.Path.Combine(Pfad, "ZIP", "ProFlura.zip")

        IO.Directory.CreateDirectory(System.IO.Path.Combine(Pfad, "Temp"))
        IO.Directory.CreateDirectory(System.IO.Path.Combine(Pfad, "ZIP"))
        IO.File.Copy(MdbOrg, mdb, True)
        ' CreateFromDirectory fails on an existing archive, so the old one is deleted first. It
        ' then zips the Temp folder, which holds the fresh copy.
        If IO.File.Exists(ZF) Then
            IO.File.Delete(ZF)
        End If
        IO.Compression.ZipFile.CreateFromDirectory(System.IO.Path.Combine(Pfad, "Temp"), ZF)


        Dim b As Boolean = Await ClientFTP.DateiÜbertragenProgress(System.IO.Path.Combine(Pfad, "Temp", ZF))

        'Temp löschen
        IO.File.Delete(mdb)
        ' A non-recursive Delete needs Temp to be empty, so the copy is removed first.
        IO.Directory.Delete(System.IO.Path.Combine(Pfad, "Temp"))


        'Nachricht senden
        Dim txt As String = fSupport.txNachricht.Text

        fSupport.OnKomplett()
        Dim erg As HttpResult = Http.getHttp("Service/DatenbankSupport", New DatenVerwaltung.Dictionary(Of String, String) From {{"Nachricht", txt}}, True, Nothing)
        If erg.status = HttpStatus.OK Then
            MsgBox("Daten erfolgreich übertragen!", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "ProFlura")
        End If

    End Sub

    ''' <summary>
    ''' Aktuell bytes of Gesamt are sent; the bar shows the share in percent.
    ''' </summary>
    Private Sub ClientFTP_Progress(Aktuell As Integer, Gesamt As Integer) Handles ClientFTP.Progress
        ' Progress may arrive off the UI thread, so the update goes through the Dispatcher.
        ' Multiplying by 100.0 avoids integer division: 5120 of 20480 bytes gives 25.
        fSupport.Dispatcher.Invoke(Sub() fSupport.progUp.Value = Aktuell * 100.0 / Gesamt)
    End Sub

End Class
