Imports Datenmodel

''' <summary>
''' Client of the data-exchange portal (ucFADEclient): the connection made by onboarding
''' (FADE.FADEeinrichten), the files received, which are read as task data, and log-out.
''' The portal's address is the one Datenmodel.Stuff.Http uses for it.
''' </summary>
Public Class AgriRouterClient
    Inherits ViewModelMaster

    ''' <summary>Connection data of the onboarding; Nothing while not connected.</summary>
    Public Property Verbindung As FADEdata
    Public Property Eingang As New FADE.DateiInfo

    Public Function GetControl() As System.Windows.Controls.UserControl
        If Verbindung Is Nothing Then
            Dim Einrichten As New FADE.FADEeinrichten With {.Client = Me}
            Einrichten.ShowEinrichten()
        End If
        Return New ucFADEclient With {.DataContext = Me}
    End Function

    ''' <summary>The import's bookings of a received file, handed on to the booking code.</summary>
    Public Event Buchen(SBListe As List(Of Datenmodel.Buchen.Sammelbuchung), ByRef Ausgefuehrt As Boolean)

    ''' <summary>A received task-data file is read and booked by the ISOXML import.</summary>
    Public Sub OnVerarbeiten(param As Object)
        Dim Datei = TryCast(param, FADE.DateiItem)
        If Datei Is Nothing Then Exit Sub
        Dim Analyse As New ISOXML.Lesen.TaskDataAnalyse With {.TaskDataPfad = Datei.Name}
        AddHandler Analyse.Buchen, AddressOf AnalyseBuchen
        Analyse.ShowAuslesen()
        Datei.Status = FADE.DateiStatus.Verarbeitet
        OnPropertyChanged("Eingang")
    End Sub

    Private Sub AnalyseBuchen(SBListe As List(Of Datenmodel.Buchen.Sammelbuchung), ByRef Ausgefuehrt As Boolean)
        RaiseEvent Buchen(SBListe, Ausgefuehrt)
    End Sub

    ''' <summary>
    ''' Sends a task-data zip that the task writer made for a cloud terminal to that terminal's
    ''' endpoint (TaskWriter.SendToAgrirouter). Without a connection the onboarding comes first.
    ''' </summary>
    Public Sub Senden(Endpoint As String, Pfad As String)
        If Verbindung Is Nothing Then
            Dim Einrichten As New FADE.FADEeinrichten With {.Client = Me}
            Einrichten.ShowEinrichten()
            If Verbindung Is Nothing Then Exit Sub
        End If
        Dim Antwort = Stuff.Http.xWwwFormHttpAgriRouter("send", New Datenmodel.Dictionary(Of String, String) From {
            {"endpoint", Uri.EscapeDataString(Endpoint)},
            {"fileName", Uri.EscapeDataString(IO.Path.GetFileName(Pfad))},
            {"content", Uri.EscapeDataString(Convert.ToBase64String(IO.File.ReadAllBytes(Pfad)))}}, Verbindung.Key)
        If Antwort.status <> Stuff.HttpStatus.ok Then MsgBox("Die Auftragsdaten wurden nicht gesendet." & vbCrLf & Antwort.message, MsgBoxStyle.Exclamation, "ProFlura")
    End Sub

    ''' <summary>
    ''' Fetches the files the portal holds for the connection ("receive": a JSON list of fileName
    ''' and base64 content) into the temp folder and lists them as new.
    ''' </summary>
    Public Sub OnAktualisieren()
        If Verbindung Is Nothing Then Exit Sub
        Dim Antwort = Stuff.Http.getHttpAgriRouter("receive", Nothing, Verbindung.Key)
        If Antwort.status <> Stuff.HttpStatus.ok Then Exit Sub
        Dim Ordner = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath, "AgriRouter")).FullName
        Dim Neu As New FADE.DateiInfo
        Neu.DateiListe.AddRange(Eingang.DateiListe)
        For Each D In Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of Collections.Generic.Dictionary(Of String, String)))(Antwort.data)
            Dim Pfad = IO.Path.Combine(Ordner, IO.Path.GetFileName(D("fileName")))
            IO.File.WriteAllBytes(Pfad, Convert.FromBase64String(D("content")))
            Neu.DateiListe.Add(New FADE.DateiItem With {.Name = Pfad, .Status = FADE.DateiStatus.Neu})
        Next
        Eingang = Neu
        OnPropertyChanged("Eingang")
    End Sub

    ''' <summary>The endpoints of the connection ("endpoints"); an upload goes to the chosen one.</summary>
    Public Property Endpunkte As List(Of FADE.Endpoint)
    Public Property AktuellerEndpunkt As FADE.Endpoint

    Public Sub OnEndpunkte()
        If Verbindung Is Nothing Then Exit Sub
        Dim Antwort = Stuff.Http.getHttpAgriRouter("endpoints", Nothing, Verbindung.Key)
        If Antwort.status <> Stuff.HttpStatus.ok Then Exit Sub
        Endpunkte = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of FADE.Endpoint))(Antwort.data)
        OnPropertyChanged("Endpunkte")
    End Sub

    Public Sub OnLogOut()
        Verbindung = Nothing
        Eingang.DateiListe.Clear()
        OnPropertyChanged("Verbindung")
        OnPropertyChanged("Eingang")
    End Sub
End Class

Namespace FADE
    ''' <summary>
    ''' Onboarding at the data-exchange portal (fwpConnectToFADE): the registration code is sent,
    ''' the portal answers with the connection data (key, certificate, address).
    ''' </summary>
    Public Class FADEeinrichten
        Inherits ViewModelMaster

        Public Property Client As AgriRouterClient
        Public Property RegistrierungsCode As String
        Public Property Fehler As String

        Public Function ShowEinrichten() As Boolean
            Dim F As New fwpConnectToFADE With {.DataContext = Me}
            Return F.ShowDialog = True
        End Function

        Public Sub OnOnbording()
            Dim Antwort = Stuff.Http.xWwwFormHttpAgriRouter("onboard", New Datenmodel.Dictionary(Of String, String) From {{"registrationCode", RegistrierungsCode}})
            If Antwort.status = Stuff.HttpStatus.ok AndAlso Not String.IsNullOrEmpty(Antwort.data) Then
                Client.Verbindung = Newtonsoft.Json.JsonConvert.DeserializeObject(Of FADEdata)(Antwort.data)
            Else
                Fehler = Antwort.message
                OnPropertyChanged("Fehler")
            End If
        End Sub
    End Class
End Namespace
