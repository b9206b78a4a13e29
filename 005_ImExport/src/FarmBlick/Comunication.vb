Imports System.Net
Imports Newtonsoft.Json

Namespace FarmBlick
    ''' <summary>A field outline kept on the platform.</summary>
    Public Class Skizze
        Public Property SkizzenID As Integer
        Public Property Name As String
        ''' <summary>Outline as "lon,lat,0 lon,lat,0 …" (GeoData.GData).</summary>
        Public Property Geomertry As String
    End Class

    ''' <summary>
    ''' Exchange with the FarmBlick platform (fwpFarmblick): sketches of the user's fields are
    ''' fetched for a crop year, the farm's field outlines are sent, the web app is opened.
    ''' The platform's address is the app setting "FarmBlickUrl".
    ''' </summary>
    Public Class Comunication
        Inherits ViewModelMaster

        Public Enum ImportTyp
            Skizzen
        End Enum

        Public Shared Property BasisUrl As String = System.Configuration.ConfigurationManager.AppSettings("FarmBlickUrl")

        Public Property AnbauJahr As Integer
        Public Property UserName As String
        Public Property ServerOK As Boolean
        Public Property ImportListe As New List(Of Skizze)
        Public Property AppKarten As New List(Of AppKarte)

        Public Function GetControl() As fwpFarmblick
            Return New fwpFarmblick With {.DataContext = Me}
        End Function

        ''' <summary>True when the platform answers at its address.</summary>
        Public Function ServerPrüfen() As Boolean
            ServerOK = False
            If String.IsNullOrWhiteSpace(BasisUrl) Then Return False
            Try
                Using C As New WebClient
                    C.DownloadString(BasisUrl)
                End Using
                ServerOK = True
            Catch ex As Exception
                Datenmodel.Print.Log("FarmBlick -> ServerPrüfen", ex)
            End Try
            Return ServerOK
        End Function

        Public Sub ImportDataFromFarmblick(Typ As ImportTyp)
            ImportListe.Clear()
            If Not ServerOK Then Exit Sub
            Try
                Using C As New WebClient With {.Encoding = Text.Encoding.UTF8}
                    Dim Antwort = C.DownloadString($"{BasisUrl.TrimEnd("/"c)}/{Typ}?user={Uri.EscapeDataString(UserName)}&jahr={AnbauJahr}")
                    ImportListe.AddRange(JsonConvert.DeserializeObject(Of List(Of Skizze))(Antwort))
                End Using
            Catch ex As Exception
                Datenmodel.Print.Log("FarmBlick -> ImportDataFromFarmblick", ex)
            End Try
        End Sub

        ''' <summary>The visible fields of the current farm and crop year with an outline are sent as sketches.</summary>
        Public Sub FarmblickSkizzenExport()
            Dim Liste = DModell.Grunddaten.Schlaege.SchlagListe.Values.Where(Function(S) S.Betrieb Is DModell.AktuellerBetrieb AndAlso S.Erntejahr = AnbauJahr AndAlso S.Anzeigen AndAlso S.GeoDaten IsNot Nothing).
                Select(Function(S) New Skizze With {.SkizzenID = S.SchlagNr, .Name = S.Name, .Geomertry = S.GeoDaten.GData}).ToList
            Senden("Skizzen", JsonConvert.SerializeObject(Liste))
        End Sub

        ''' <summary>Sends the application maps.</summary>
        Public Sub OnSenden()
            Senden("AppKarten", JsonConvert.SerializeObject(AppKarten))
        End Sub

        ''' <summary>A new application map for the current field list.</summary>
        Public Sub OnEditAPK()
            AppKarten.Add(New AppKarte With {.Name = $"Applikationskarte {AppKarten.Count + 1}"})
            OnPropertyChanged("AppKarten")
        End Sub

        ''' <summary>Opens the web app in the browser.</summary>
        Public Sub OnFblick()
            If Not String.IsNullOrWhiteSpace(BasisUrl) Then Process.Start(BasisUrl)
        End Sub

        Private Sub Senden(Pfad As String, Json As String)
            If Not ServerOK AndAlso Not ServerPrüfen() Then
                MsgBox("FarmBlick ist nicht erreichbar.", MsgBoxStyle.Information, "ProFlura")
                Exit Sub
            End If
            Try
                Using C As New WebClient With {.Encoding = Text.Encoding.UTF8}
                    C.Headers(HttpRequestHeader.ContentType) = "application/json"
                    C.UploadString($"{BasisUrl.TrimEnd("/"c)}/{Pfad}?user={Uri.EscapeDataString(UserName)}&jahr={AnbauJahr}", Json)
                End Using
            Catch ex As Exception
                Datenmodel.Print.Log("FarmBlick -> Senden", ex)
            End Try
        End Sub
    End Class
End Namespace
