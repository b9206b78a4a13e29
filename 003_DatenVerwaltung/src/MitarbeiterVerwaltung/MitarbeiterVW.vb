' Manages a dialog that lists employees, service providers and advisers from the data model and
' edits their web logins. The constructor wraps each model employee in a row view model and builds
' two filtered ListCollectionViews: one over those rows and one directly over the model's
' collection. It then loads the logins from the server and counts how many use the app, the fleet
' system and AutoDok. GetControl must run before VerwaltungsModus is set, because the setter fills
' a panel of the control created there. Editing works on a clone that is saved only when the
' dialog returns true; the login is then posted to the server as new, changed or deleted.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Controls
Imports System.Windows.Data
Imports DatenVerwaltung.MitarbeiterVerwaltung
Imports Datenmodel
Imports Datenmodel.DatenTypenExtensions
Imports Datenmodel.Export
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.Kontakte
Imports Datenmodel.GrundDaten.Mitarbeitende
Imports Datenmodel.Stuff
Imports Newtonsoft.Json

Namespace MitarbeiterVerwaltung
Public Class MitarbeiterVW
    Inherits DatenViewMaster
    Private ucMitarbeiterVW As ucMitarbeiterverwaltung

    ''' <summary>
    ''' The container window becomes Owner, so every later dialog (edit, import, proposal) is
    ''' parented to it. ShowDialog blocks until the window is closed.
    ''' </summary>
    Public Overrides Sub Show()
        MyBase.Show()
        Dim fens = New fwpContainerWindow
        fens.Owner = DModell.MainWindow
        Owner = fens
        fens.ChildContainer.Children.Add(GetControl())
        fens.Title = "Betriebszugehörige"
        fens.ShowDialog()
    End Sub

    ''' <summary>
    ''' The control must exist before VerwaltungsModus is assigned, because the setter writes into
    ''' ucMitarbeiterVW.panDetail. Each call replaces the previous control.
    ''' </summary>
    Public Overrides Function GetControl() As UserControl
        ucMitarbeiterVW = New ucMitarbeiterverwaltung()
        ucMitarbeiterVW.DataContext = Me
        VerwaltungsModus = MitarbeiterModus.Mitarbeiter
        FiltereMitarbeiter()
        Return ucMitarbeiterVW

    End Function
    ''' <summary>
    ''' Providers and advisers both install a fresh DienstleisterFilter on the shared
    ''' DienstleisterView, so the two modes differ only in the control returned.
    ''' </summary>
    Public Function GetControlDetail(value As MitarbeiterModus) As UserControl
        Dim retControl As UserControl = Nothing
        Select Case value
            Case MitarbeiterModus.Mitarbeiter
                retControl = New ucMitarbeiter
                FiltereMitarbeiter()
            Case MitarbeiterModus.Dienstleister
                retControl = New ucDienstleister
                Dim df = New DienstleisterFilter
                DienstleisterView.Filter = New Predicate(Of Object)(AddressOf df.Filter)
            Case MitarbeiterModus.Berater
                retControl = New ucBereater
                Dim df = New DienstleisterFilter
                DienstleisterView.Filter = New Predicate(Of Object)(AddressOf df.Filter)
        End Select
        retControl.DataContext = Me
        Return retControl
    End Function

    Private _VModus As MitarbeiterModus
    Public Property VerwaltungsModus As MitarbeiterModus
        Get
            Return _VModus
        End Get
        Set(value As MitarbeiterModus)
            _VModus = value
            ' Clearing first keeps exactly one detail view in the panel. The employee view is
            ' built inline here, while the other two modes go through GetControlDetail.
            ucMitarbeiterVW.panDetail.Children.Clear()
            Select Case _VModus
                Case MitarbeiterModus.Mitarbeiter
                    Dim Ansicht = New ucMitarbeiter
                    Ansicht.DataContext = Me
                    ucMitarbeiterVW.panDetail.Children.Add(Ansicht)
                Case MitarbeiterModus.Dienstleister, MitarbeiterModus.Berater
                    ucMitarbeiterVW.panDetail.Children.Add(GetControlDetail(_VModus))
            End Select
            OnPropertyChanged("VerwaltungsModus")
        End Set
    End Property


    ''' <summary>
    ''' WithEvents lets MAListe_MapObjectChanged receive the model's change notifications.
    ''' </summary>
    Private WithEvents MAListe As Mitarbeitende
    Sub New()
        MAListe = DModell.Grunddaten.Mitarbeiter
        Me.Titel = "Dienstleister verwalten"
        Me._QualifikationsListe = New List(Of String)
        ' UnzugeodrneteList and the lists below must exist before GetUserOnlineDaten runs, because
        ' it adds to them and AnzahlPrüfen counts them.
        MitarbeiterListe = New ObservableCollection(Of vmMitarbeiterDaten)
        ' MAView shows the wrapped rows, but DienstleisterView sits directly on the model
        ' collection. That is why the two filter classes cast to different types.
        Me._MAView = New ListCollectionView(MitarbeiterListe)
        Me.MAFilter = New MitarbeiterFilter
        Me._DienstleisterView = New ListCollectionView(DModell.Grunddaten.Mitarbeiter.MitarbeiterListe.DataCollection)
        UnzugeodrneteList = New ObservableCollection(Of MAWebDaten)
        ' Each model employee is wrapped once here; later rows are added only by
        ' OnMitarbeiterEdit.
        For Each MA In DModell.Grunddaten.Mitarbeiter.MitarbeiterListe.Values
            MitarbeiterListe.Add(New vmMitarbeiterDaten With {.Daten = MA})
        Next

        GetUserOnlineDaten()
    End Sub
    ''' <summary>
    ''' Name des Views, der das Master-Widget bildet
    ''' </summary>
    Public Property Titel As String

    ''' <summary>
    ''' Liste der Qualifikationen
    ''' </summary>
    ''' <returns></returns>
    Public Property QualifikationsListe As List(Of String)

    Private MitarbeiterListe As ObservableCollection(Of vmMitarbeiterDaten)

    ''' <summary>
    ''' Für die Detailanzeige, bindet die aktive
    ''' Person an das Dateielement
    ''' </summary>
    ''' <returns></returns>
    Public Property MAView As ListCollectionView

    ''' <summary>
    ''' wird für die Übersicht benötigt
    ''' </summary>
    ''' <returns></returns>
    Public Property DienstleisterView As ListCollectionView

    ''' <summary>
    ''' Supplies every FilterModi value, for binding a selection list.
    ''' </summary>
    Public ReadOnly Property EnumAnzeigeFilter() As IEnumerable(Of FilterModi)
        Get
            Return [Enum].GetValues(GetType(FilterModi)).Cast(Of FilterModi)()
        End Get
    End Property
    ''' <summary>
    ''' Assigning a new predicate makes the view re-run the filter over all items, so this doubles
    ''' as a refresh.
    ''' </summary>
    Private Sub FiltereMitarbeiter()
        MAView.Filter = New Predicate(Of Object)(AddressOf MAFilter.Filter)
    End Sub
    Dim MAFilter As MitarbeiterFilter
    Private _FModus As FilterModi = FilterModi.Aktiv
    Public Property FilterModus As FilterModi
        Get
            Return _FModus
        End Get
        Set(value As FilterModi)
            ' The mode is pushed into the shared filter object before the predicate is reassigned,
            ' so the re-evaluation already uses the new mode.
            _FModus = value
            MAFilter.FilterModus = _FModus
            FiltereMitarbeiter()
        End Set
    End Property

    ''' <summary>
    ''' Anzahl der User, die die App nutzen
    ''' </summary>
    ''' <returns></returns>
    Public Property AnzahlApp As Integer

    ''' <summary>
    ''' Anzahl der User, die das Flottensystem nutzen
    ''' </summary>
    ''' <returns></returns>
    Public Property AnzahlFlotte As Integer

    ''' <summary>
    ''' Anzahl der User, die an AutoDok teilnehmen
    ''' </summary>
    ''' <returns></returns>
    Public Property AnzahlAutoDok As Integer


    Private _AktuellerMitarbeiter As vmMitarbeiterDaten
    Public Property AktuellerMitarbeiter As vmMitarbeiterDaten
        Get
            Return _AktuellerMitarbeiter
        End Get
        Set(value As vmMitarbeiterDaten)
            _AktuellerMitarbeiter = value
            OnPropertyChanged("AktuellerMitarbeiter")
        End Set
    End Property
    ''' <summary>
    ''' For an existing person, the dialog edits clones of the data and web data, so cancelling
    ''' leaves the list row untouched. A new person is built from scratch.
    ''' </summary>
    Public Sub OnMitarbeiterEdit(Id As Guid, Neu As Boolean)
        Dim MA = New vmMitarbeiter
        If Neu Then
            ' A new person gets rights, a new Id, a new contact and empty web data. The function
            ' and qualification defaults come from positions 2 and 0 of the master data lists.
            MA.Daten = New Mitarbeiter(DModell.Grunddaten.Mitarbeiter)
            MA.Daten.RechteErstellen()
            MA.Daten.CreateNewId()
            MA.Daten.Kontakt = New Kontakt(DModell.Grunddaten.Kontakte)
            MA.WebData = New MAWebDaten
            MA.Daten.MitarbeiterFunktion = DModell.Stammdaten.MitarbeiterFunktion.GetElement(2)
            MA.Daten.MitarbeiterQualifikation = DModell.Stammdaten.MitarbeiterQualifikation.GetElement(0)
        Else
            ' If the Id matches no row, the method returns before any dialog is shown and before
            ' the counts are rechecked.
            AktuellerMitarbeiter = MitarbeiterListe.FirstOrDefault(Function(m) m.Daten.Id = Id)
            If AktuellerMitarbeiter Is Nothing Then
                Exit Sub
            End If
            MA.Daten = AktuellerMitarbeiter.Daten.Clone(Nothing)
            MA.WebData = AktuellerMitarbeiter.WebData.Clone
        End If
        MA.RechteView = New ListCollectionView(MA.Daten.Rechte.BuchungsRechte.Values.ToList)
        MA.RechteFiltern()
        ' HatteKeinWeb records that the person had no web feature before editing. It later decides
        ' whether the login is created, or changed and deleted.
        If MA.WebData.HatAutoDok OrElse MA.WebData.HatFlotte OrElse MA.WebData.HatWeb Then
            MA.PasswortÄnderbar = True
        Else : MA.HatteKeinWeb = True
        End If

        MA.Daten.ViewModell = MA
        MA.Daten.Kontakt.ViewModell = MA

        ' A feature can be allowed if the person already has it or the channel count is below the
        ' configured limit. Example: AppKanäle 5 and AnzahlApp 4 allows the app; AnzahlApp 5 with
        ' HatWeb false leaves AllowApp unchanged.
        If MA.WebData.HatWeb OrElse AnzahlApp < DModell.ProgrammConfig.AppKanäle Then MA.AllowApp = True
        If MA.WebData.HatAutoDok OrElse AnzahlAutoDok < DModell.ProgrammConfig.AutoDokKanäle Then MA.AllowAutoDok = True
        If MA.WebData.HatFlotte OrElse AnzahlFlotte < DModell.ProgrammConfig.FlottenKanäle Then MA.AllowFlotte = True

        Dim AnlageFenster = New fwpMitarbeiter
        MA.App = MA.App
        AnlageFenster.DataContext = MA
        AnlageFenster.Owner = Owner
        ' Saving happens only when the dialog returns true; the list rows and the server are
        ' updated after the save.
        If AnlageFenster.ShowDialog Then
            MA.Daten.Speichern(True, True, Nothing)
            If Neu Then
                MitarbeiterListe.Add(New vmMitarbeiterDaten With {.Daten = MA.Daten})
            Else
                ' Every row with the same Id gets the edited data and web data. The view is then
                ' refiltered, because the edit may change the person's visibility.
                For Each MAuser As vmMitarbeiterDaten In MitarbeiterListe
                    If MAuser.Daten.Id = MA.Daten.Id Then
                        MAuser.Daten = MA.Daten
                        MAuser.WebData = MA.WebData
                    End If
                Next
                FiltereMitarbeiter()
            End If

            Dim Login = New UserLoginData
            Login.Nachname = MA.Daten.Kontakt.Name
            Login.Vorname = MA.Daten.Kontakt.Vorname
            Login.Password = MA.UserPWD
            Login.UserName = MA.UserName
            ' The numeric login Id is derived from the Guid. GetUserOnlineDaten maps it back with
            ' GetUUIDfromValue.
            Login.UserId = CLng(GetValueFromUUID(MA.Daten.Id.Value))

            ' Unset nullable flags become False.
            Login.App = If(MA.App, False)
            Login.Auftrag = CBool(MA.Auftrag.ToString)
            Login.Flotte = If(MA.Flotte, False)
            Login.Tracking = If(MA.AutoDok, False)
            ' Had no web and login shown gives Neu. Had web and login not shown asks, and deletes
            ' only on Yes. Had web and login shown gives Ändern. No web and no login posts
            ' nothing.
            Dim Postit As Boolean
            If MA.HatteKeinWeb AndAlso MA.ShowLogin() Then
                Login.Modus = EditModi.Neu
                Postit = True
            ElseIf Not MA.HatteKeinWeb AndAlso Not MA.ShowLogin Then
                If MsgBox("Soll der Login komplett gelöscht werden?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "ProFlura") = MsgBoxResult.Yes Then
                    Postit = True
                    Login.Modus = EditModi.Löschen
                End If
            ElseIf Not MA.HatteKeinWeb AndAlso MA.ShowLogin Then
                Postit = True
                Login.Modus = EditModi.Ändern
            End If
            If Postit Then
                Dim Ergebnis As HttpResult = Http.postHttp("User/PostLogin", Login.toJson(), True, Nothing)
                ' An error is only reported; the web flags below are updated whatever the result.
                If Ergebnis.status = HttpStatus.Err Then
                    MsgBox(Ergebnis.message, MsgBoxStyle.Information, "ProFlura")
                End If
                ' A delete clears HatWeb and then drops the web data. Otherwise the flags mirror
                ' what was posted.
                If Login.Modus = EditModi.Löschen Then
                    MA.WebData.HatWeb = False
                    MA.WebData = Nothing
                Else
                    MA.WebData.HatWeb = Login.App
                    MA.WebData.HatFlotte = Login.Flotte
                    MA.WebData.HatAutoDok = Login.Tracking
                End If
            End If
        End If

        ' The counts are rechecked after every edit, including a cancelled dialog.
        AnzahlPrüfen()
    End Sub
    Public Sub OnMitarbeiterDelete()
        ' Acts on the list's selection; the filter then moves the entry to the hidden ones.
        If AktuellerMitarbeiter Is Nothing Then Exit Sub
        AktuellerMitarbeiter.Daten.Delete()
    End Sub

    Public Sub OnNeuDienstleister()
        ImportZeigen(ImportDienstleister.AnlageModi.Dienstleister)
    End Sub
    ''' <summary>
    ''' The take-over list of providers or advisers, as Modus; its "Neu" opens the proposal form.
    ''' </summary>
    Private Sub ImportZeigen(Modus As ImportDienstleister.AnlageModi)
        ' The handler reads dla.AnlageModus when the event fires, so the proposal form opens in
        ' the import's current mode.
        Dim dla = New ImportDienstleister(Me)
        dla.AnlageModus = Modus
        AddHandler dla.NeuDiestleisterVorschlagen, Sub() OnVorschlag(dla.AnlageModus)
        Dim Fenster = New fwpDiensstleisterImport
        Fenster.Owner = Owner
        Fenster.DataContext = dla
        Fenster.ShowDialog()
    End Sub
    Public Sub OnDienstleisterDelete(Id As Guid)
        ' An unknown Id is ignored. A deletion raises MapObjectChanged, which refreshes both
        ' views.
        Dim DL = DModell.Grunddaten.Mitarbeiter.GetElement(Id)
        If DL Is Nothing Then Exit Sub
        DL.Delete()
    End Sub
    Public Sub OnNeuBerater()
        ImportZeigen(ImportDienstleister.AnlageModi.Berater)
    End Sub
    Public Sub OnBeraterDelete(Id As Guid)
        ' Advisers are taken over as Mitarbeiter like service providers.
        OnDienstleisterDelete(Id)
    End Sub
    ''' <summary>
    ''' "Neu" in the take-over list: the proposal form for a new adviser or provider, as the import's mode.
    ''' </summary>
    Private Sub OnVorschlag(Modus As ImportDienstleister.AnlageModi)
        ' Berater mode produces an adviser proposal; any other mode produces a provider proposal.
        Dim VS = New Vorschlag With {.Base = New Datenmodel.DienstLeister With {
            .VorschlagTyp = If(Modus = ImportDienstleister.AnlageModi.Berater, VorschlagsTypen.Berater, VorschlagsTypen.Dienstleister)}}
        AddHandler VS.VorschlagSenden, Sub() VorschlagSenden(VS)
        Dim Fenster = New fwpBeraterVorschlag
        Fenster.Owner = Owner
        Fenster.DataContext = VS
        Fenster.ShowDialog()
    End Sub
    Private Sub VorschlagSenden(VS As Vorschlag)
        ' On success the form's bound text confirms the transfer. Statuses other than ok and Err
        ' pass silently.
        Dim Ergebnis As HttpResult = Http.postHttp("Dienstleister/PostVorschlag", VS.Base.toJson(), True, Nothing)
        If Ergebnis.status = HttpStatus.ok Then
            VS.VorschlagText = "Der Vorschlag wurde übermittelt."
        ElseIf Ergebnis.status = HttpStatus.Err Then
            MsgBox(Ergebnis.message, MsgBoxStyle.Information, "ProFlura")
        End If
    End Sub

    ''' <summary>
    ''' If the request fails, no login is matched, but the counts are still computed at the end.
    ''' </summary>
    Private Sub GetUserOnlineDaten()

        Dim Ergebnis As HttpResult = Http.getHttp("User/GetUserData", Nothing, True, Nothing)
        If Ergebnis.status = Datenmodel.Stuff.HttpStatus.OK Then
            Dim UserListe As List(Of UserLoginData) = JsonConvert.DeserializeObject(Ergebnis.data, GetType(List(Of UserLoginData)))
            Try
                For Each Nutzer In UserListe
                    Dim Mitarb As Mitarbeiter = Nothing
                    ' Mod 100000000 keeps the last eight decimal digits, so the value fits CInt.
                    ' For example, 1234567890123 becomes 67890123, which is turned into an
                    ' employee Guid and looked up.
                    Mitarb = DModell.Grunddaten.Mitarbeiter.GetElement(GetUUIDfromValue(UUIDArt.MA, CInt(Nutzer.UserId Mod 100000000), Nothing).Value)
                    If Mitarb IsNot Nothing Then
                        ' Rows are matched by reference to the model instance. The password mask
                        ' is set only when the server sent a user name.
                        For Each Eintrag In MitarbeiterListe
                            If Eintrag.Daten Is Mitarb Then
                                With Eintrag
                                    .WebData.HatWeb = Nutzer.App
                                    .WebData.HatFlotte = Nutzer.Flotte
                                    .WebData.HatAutoDok = Nutzer.Tracking
                                    If Not String.IsNullOrWhiteSpace(Nutzer.UserName) Then
                                        .WebData.UserName = Nutzer.UserName
                                        .WebData.UserPW = "••••••"
                                    End If
                                    .OnPropertyChanged("WebData")
                                End With
                            End If
                        Next
                    Else
                        ' A login with no matching employee is kept with its server Id, so it can
                        ' be deleted later and still counts toward the channel totals. A missing
                        ' name shows as "???".
                        HatUnzugeordneteMitarbeiter = True
                        CountOhne += 1
                        Dim ohne = New MAWebDaten With {.HatWeb = Nutzer.App,
                                                        .HatFlotte = Nutzer.Flotte,
                                                        .HatAutoDok = Nutzer.Tracking,
                                                        .OnlineID = Nutzer.UserId}
                        If Not String.IsNullOrWhiteSpace(Nutzer.UserName) Then
                            ohne.UserName = Nutzer.UserName
                        Else
                            ohne.UserName = "???"
                        End If
                        UnzugeodrneteList.Add(ohne)
                        OnPropertyChanged("HatUnzugeordneteMitarbeiter")
                    End If
                Next
            Catch ex As Exception
                ' An exception stops the loop; users handled before it keep their updates.
                FehlerWindow(ex, "DatenVerwaltung -> MitarbeiterVW -> GetUserOnlineDaten", 1002, False, Nothing)
            End Try

        End If

        AnzahlPrüfen()
    End Sub
    Dim CountOhne As Integer

    ''' <summary>
    ''' Wird in der Übersicht angezeigt
    ''' </summary>
    ''' <returns></returns>
    Public Property HatUnzugeordneteMitarbeiter As Boolean


    Public Property UnzugeodrneteList As ObservableCollection(Of MAWebDaten)

    Public Property AktuelleOhneZuordnung As MAWebDaten

    ''' <summary>
    ''' OnlineID 0 deletes by user name, any other value by Id. The request is not awaited, and the
    ''' entry is removed locally straight away.
    ''' </summary>
    Public Sub OnOhneZuordnungLöschen(DelMA As MAWebDaten)
        AktuelleOhneZuordnung = DelMA
        If AktuelleOhneZuordnung IsNot Nothing Then
            If MsgBox("Soll der Login" & vbCrLf _
                          & "'" & AktuelleOhneZuordnung.UserName & "'" & vbCrLf _
                          & "gelöscht werden?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "ProFlura") = MsgBoxResult.Yes Then
                If AktuelleOhneZuordnung.OnlineID = 0 Then
                    Http.getHttpAsync("User/DeleteUserByName", New Dictionary(Of String, String) From {{"name", AktuelleOhneZuordnung.UserName}}, True, Nothing)
                Else
                    Http.getHttpAsync("User/DeleteUser", New Dictionary(Of String, String) From {{"Id", CStr(AktuelleOhneZuordnung.OnlineID)}}, True, Nothing)
                End If
                UnzugeodrneteList.Remove(AktuelleOhneZuordnung)
                If UnzugeodrneteList.Count = 0 Then
                    HatUnzugeordneteMitarbeiter = False
                End If
                OnPropertyChanged("HatUnzugeordneteMitarbeiter")
                AnzahlPrüfen()
            End If
        End If

    End Sub


    ''' <summary>
    ''' Unassigned logins count as well, since they occupy channels. Example: 3 rows with HatWeb
    ''' plus 1 unassigned login give AnzahlApp 4, which OnMitarbeiterEdit compares against
    ''' AppKanäle.
    ''' </summary>
    Public Sub AnzahlPrüfen()
        AnzahlApp = MitarbeiterListe.Where(Function(M) M.WebData.HatWeb).Count()
        AnzahlApp += UnzugeodrneteList.Where(Function(U) U.HatWeb).Count()
        AnzahlAutoDok = MitarbeiterListe.Where(Function(M) M.WebData.HatAutoDok).Count()
        AnzahlAutoDok += UnzugeodrneteList.Where(Function(U) U.HatAutoDok).Count()
        AnzahlFlotte = MitarbeiterListe.Where(Function(M) M.WebData.HatFlotte).Count()
        AnzahlFlotte += UnzugeodrneteList.Where(Function(U) U.HatFlotte).Count()

        OnPropertyChanged("AnzahlApp")
        OnPropertyChanged("AnzahlAutoDok")
        OnPropertyChanged("AnzahlFlotte")
    End Sub

    ''' <summary>
    ''' This refilters whenever the model reports a changed employee, so edits and removals show up
    ''' in the lists of employees, providers and advisers.
    ''' </summary>
    Private Sub MAListe_MapObjectChanged(ID As Guid) Handles MAListe.MapObjectChanged
        ' Both views are refreshed, because one model change can affect either list.
        FiltereMitarbeiter()
        DienstleisterView.Refresh()
    End Sub

    ''' <summary>
    ''' The checks run in order: hidden admin, Universal, function Id 44, then the mode. So even
    ''' Alle excludes the first three groups. The last mode shows only deleted entries, and non-row
    ''' items are always rejected.
    ''' </summary>
    Public Class MitarbeiterFilter
        Public FilterModus As FilterModi = FilterModi.Aktiv
        Public Function Filter(item As Object) As Boolean
            Dim Eintrag = TryCast(item, vmMitarbeiterDaten)

            If Eintrag IsNot Nothing Then
                'vermeidet den versteckten ADMIN-User
                If Eintrag.Daten.Id = GetUUIDfromValue(UUIDArt.MA, 1, Nothing) Then
                    Return False
                    'Ausschluss eingesperrter Mitarbeiter
                ElseIf Eintrag.Daten.Universal = True Then
                    Return False
                ElseIf Eintrag.Daten.MitarbeiterFunktion?.Id = 44 Then 'Bitte diese Art von Dienstleister ausblenden
                    Return False
                ElseIf FilterModus = FilterModi.Alle Then
                    Return True
                ElseIf FilterModus = FilterModi.Aktiv Then
                    Return Eintrag.Daten.Anzeigen
                Else
                    Return Eintrag.Daten.geloescht
                End If
            Else : Return False
            End If
        End Function
    End Class
    ''' <summary>
    ''' Passes only visible model employees with function Id 44, exactly the group MitarbeiterFilter
    ''' excludes, so the two views never overlap.
    ''' </summary>
    Public Class DienstleisterFilter
        Public Function Filter(item As Object) As Boolean
            Dim MA = TryCast(item, Mitarbeiter)
            Return MA IsNot Nothing AndAlso MA.MitarbeiterFunktion IsNot Nothing AndAlso MA.MitarbeiterFunktion.Id = 44 AndAlso MA.Anzeigen
        End Function
    End Class
End Class
End Namespace
