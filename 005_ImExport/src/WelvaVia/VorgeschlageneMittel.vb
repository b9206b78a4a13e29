' Loads proposal entries from the PSListen/GetPSListe request, shows them in a modal dialog and
' creates the chosen ones on a background thread. ShowListe first fills MittelListe through
' StandardmittelLaden and then opens fwpVorschlagmittel, and MittelView is a sorted view over that
' same collection. Abarbeiten runs Verarbeiten on a thread, which marks each entry as in progress,
' failed or finished at 100. When the loop completes, Verarbeiten switches ButtonText to
' "Schließen" and sets Resultat, which ShowListe returns after the dialog closes. Abbrechen needs
' Abarbeiten to have run first, because ImportThread is Nothing before that.
Imports System.Windows.Data
Namespace WelvaVia

''' <summary>
''' Verwaltet die Liste der Mittel 
''' und startet die Anlage als hintergrundprozess. 
''' Es können auch ganze Listen angelegt werden
''' </summary>
Public Class VorgeschlageneMittel
    Inherits ViewModelMaster


    Sub New()

        ' This is the first caption; Verarbeiten replaces it with "Schließen" once every entry has
        ' been processed.
        ButtonText = "Abbrechen"

    End Sub

    Public Property ButtonText As String

    Public Property MittelListe As New ObjectModel.ObservableCollection(Of Vorschlagmittel)


    Public Property Owner As Object


    Private _mittelView As ListCollectionView

    Public ReadOnly Property MittelView As ListCollectionView
        Get
            If _mittelView Is Nothing Then
                ' Created on first access and kept, so the sort descriptions added in
                ' StandardmittelLaden stay in place for the dialog.
                _mittelView = New ListCollectionView(MittelListe)
            End If
            Return _mittelView
        End Get
    End Property

    ''' <summary>
    ''' Stays False unless Verarbeiten gets through the whole list without an exception.
    ''' </summary>
    Private Resultat As Boolean

    ''' <summary>
    ''' Hier anstatt Mittel Auswahl , Vorschlagliste 
    ''' </summary>
    Public Function ShowListe(Organisation As String, Zeitpunkt As Date) As Boolean
        'Die Mittelliste zuerst mit den Standard mitteln laden 
        StandardmittelLaden(Organisation, Zeitpunkt)

        Dim Wnd As New fwpVorschlagmittel
        Wnd.DataContext = Me
        Wnd.Owner = DModell.MainWindow
        Wnd.ShowDialog()

        Return Resultat

    End Function

    ''' <summary>
    ''' Die Standard listen PSListen je Betrieb eintragen 
    ''' </summary>
    Private Sub StandardmittelLaden(Organisation As String, Zeitpunkt As Date)

        Dim Result = Datenmodel.Stuff.Http.getHttp("PSListen/GetPSListe",
            New Datenmodel.Dictionary(Of String, String) From {{"gruppe", Organisation}}, True, Nothing)

        ' Status 0 counts as success; any other status leaves MittelListe unchanged and adds no
        ' sorting.
        If Result.status = 0 Then
            Dim Mitteliste As Collections.Generic.List(Of Datenmodel.ListenPSMittel) = Newtonsoft.Json.JsonConvert.DeserializeObject(Result.data, GetType(Collections.Generic.List(Of Datenmodel.ListenPSMittel)))

            For Each M As Datenmodel.ListenPSMittel In Mitteliste

                ' The comparison is strict, so an entry stamped exactly at Zeitpunkt is skipped;
                ' every entry that is added starts preselected.
                If M.DatenStand > Zeitpunkt Then

                    MittelListe.Add(New Vorschlagmittel With {.Gewählt = True, .Gruppe = M.Gruppe, .Mittel = M.Mittel, .PSNummer = M.PSNummer, .DatenStand = M.DatenStand})

                End If

            Next

            ' Sorts by Gruppe, then by Mittel; every call of this method adds both descriptions
            ' again.
            MittelView.SortDescriptions.Add(New ComponentModel.SortDescription("Gruppe", ComponentModel.ListSortDirection.Ascending))
            MittelView.SortDescriptions.Add(New ComponentModel.SortDescription("Mittel", ComponentModel.ListSortDirection.Ascending))

        End If

    End Sub

#Region "Abarbeiten"


    Public Property InArbeit As Boolean


    Private ImportThread As Threading.Thread

    Public Sub Abarbeiten()

        InArbeit = True
        ImportThread = New Threading.Thread(AddressOf Verarbeiten)
        ' As a background thread it does not keep the process alive after the main window closes.
        ImportThread.IsBackground = True
        ImportThread.Name = "Föko Import"
        ImportThread.Start()

    End Sub

    Public Sub Abbrechen()

        ' The abort raises an exception inside Verarbeiten, so its Catch runs and Resultat stays
        ' False if the list was not finished.
        ImportThread.Abort()

    End Sub


    Private PSanlegen As Pflanzenschutz.PSMimport
    ''' <summary>
    ''' Damit die Mitel und Listen angelegt werden können 
    ''' </summary>
    Public Sub Verarbeiten()

        Try
            ' PSanlegen is created once and reused on later runs, while DatenLaden runs on every
            ' call.
            If PSanlegen Is Nothing Then
                PSanlegen = New Pflanzenschutz.PSMimport
            End If
            PSanlegen.DatenLaden()

            Dim ZUanlegen As New Pflanzenschutz.ZusatzstoffAnlegen(True)

            For Each Mittel In MittelListe

                If Mittel.Gewählt Then
                    Mittel.InArbeit = True
                    ' Gruppe "PSL", compared after Trim, is created by PSNummer, and a True result
                    ' from ListenMittelAnlgen means success; all other groups are created by name.
                    If Mittel.Gruppe.Trim = "PSL" Then
                        Mittel.Fehlgeschlagen = Not PSanlegen.ListenMittelAnlgen(Mittel.PSNummer)
                    Else

                        ' This comparison has no Trim, so a Gruppe of "ZU " with a trailing space
                        ' gets the Mittel category.
                        If Mittel.Gruppe = "ZU" Then
                            ZUanlegen.AktuelleKategorie = StoffKategorie.Zusätze
                        Else
                            ZUanlegen.AktuelleKategorie = StoffKategorie.Mittel
                        End If

                        ' The return value of SilentAnlegen is stored as Fehlgeschlagen directly,
                        ' without the negation used for the PSL branch.
                        Mittel.Fehlgeschlagen = ZUanlegen.SilentAnlegen(Mittel.Mittel)
                    End If
                    Mittel.InArbeit = False
                    If Not Mittel.Fehlgeschlagen Then
                        Mittel.Value = 100
                    End If

                End If

                ' This also runs for entries that are not selected, so any entry not marked failed
                ' gets Value 100.
                Mittel.InArbeit = False
                If Not Mittel.Fehlgeschlagen Then
                    Mittel.Value = 100
                End If

            Next
            ' Reached only without an exception; ButtonText is announced through
            ' OnPropertyChanged, while InArbeit is set without a notification.
            InArbeit = False
            ButtonText = "Schließen"
            OnPropertyChanged("ButtonText")

            Resultat = True
        Catch ex As Exception
            ' Any exception ends the loop, leaving InArbeit True, ButtonText "Abbrechen" and
            ' Resultat False.
            Datenmodel.Print.FehlerWindow(ex, "ImExport -> VorgeschlageneMittel -> Verarbeiten", 84)
        End Try

    End Sub
#End Region
End Class

End Namespace
