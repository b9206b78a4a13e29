' Builds the crop-planning view model for one farm and harvest year. It clones the year's
' displayed fields and sorts each clone into one entry per main crop, under a fixed set of crop
' groups matched by category letter. When the settings ask for it, it also links each field to its
' land parcels. Show hosts the control from GetControl in a modal container window, and GetControl
' rebuilds the model through ModellErstellen. Single edit, merge, bulk entry, second use and
' delete all replace entries in GesamtSchlagListe and record the edited clones in
' VeränderteSchläge. Speichern then writes that list as one query batch, while AnbauUmfang and
' SortenUmfang are recomputed on every read.
Imports Datenmodel
Imports MapViewer
Imports DatenVerwaltung.SchlagVW
Imports Datenmodel.Stuff
Imports System.ComponentModel
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System
Imports System.Linq
Namespace Anbauplan
    Public Class AnbauVW
        Inherits DatenViewMaster
        ''' <summary>
        ''' Taken from the model's current farm when the object is created. ModellErstellen and
        ''' OnInfo compare fields to this instance by reference, so it must be the same object that
        ''' the fields point to.
        ''' </summary>
        Public Property Betrieb As GrundDaten.Betriebe.Betrieb = DModell.AktuellerBetrieb
        ''' <summary>
        ''' Must be set before ModellErstellen runs, because the field query and the window title
        ''' read it.
        ''' </summary>
        Public Property ErnteJahr As Integer
        ''' <summary>
        ''' Filled with the fixed crop groups in ModellErstellen. Each group's Kürzel is matched
        ''' against a crop's category key when fields are sorted in.
        ''' </summary>
        Public Property AnbauModell As New ObjectModel.ObservableCollection(Of VMAnbauKulturGruppe)
        Public Property AnbauModellView As New ListCollectionView(AnbauModell)
        ''' <summary>
        ''' Declared WithEvents so that KulturListe_PropertyChanged can re-apply the crop filter
        ''' when crop master data changes.
        ''' </summary>
        Private WithEvents KulturListe As GrundDaten.Kulturen = DModell.Grunddaten.Kulturen
        Private fLeer As fwpContainerWindow
        ''' <summary>
        ''' Maps a main-crop Id to its single crop entry, so each crop appears once across all
        ''' groups. Entries are created lazily in SchlagEinsortieren the first time a field with
        ''' that crop is sorted in.
        ''' </summary>
        Private AlleAngebauteKulturen As New Dictionary(Of Guid, VMAnbauKultur)
        ''' <summary>
        ''' Filled only when parcels are enabled in the settings. SchlagEinsortieren looks parcels
        ''' up here by Id.
        ''' </summary>
        Friend FlurstückListe As New List(Of vmFlurstueckeSchlag)
        Public Property FlurstückView As ListCollectionView = New ListCollectionView(FlurstückListe)
        Private FlurstueckFilter As New FlurstueckeFilter
        ''' <summary>
        ''' The key is the property path handed to each crop's Sortieren, and the value is the label
        ''' shown to the user.
        ''' </summary>
        Public Property SortierModusListe As New Dictionary(Of String, String)
        Public Property GLOEZ As VmGLOEZ
        Dim _AktuelleSortierung As String = "Daten.SchlagNr"
        ''' <summary>
        ''' Holds the clones currently shown, not the master fields. Edits replace an entry, found
        ''' by Id or reference, instead of changing it in place.
        ''' </summary>
        Friend GesamtSchlagListe As New ObjectModel.ObservableCollection(Of GrundDaten.Schlaege.Schlag)
        ''' <summary>
        ''' 0 counts every field in AnbauUmfang, and any value above 0 leaves out fields with a
        ''' NutzNummer above 0.
        ''' </summary>
        Dim _AnbauUmfangModus As Integer
        ''' <summary>
        ''' -1 means no tab has been chosen yet. The getter then resolves it from the settings on
        ''' first read.
        ''' </summary>
        Dim _AktuellerTab As Integer = -1
        Public ReadOnly Property HatJahr As Boolean
            Get
                Return DModell.AktuellesJahr > 0
            End Get
        End Property
        ''' <summary>
        ''' MyBase.Show runs first, then the container window is created and becomes Owner. Dialogs
        ''' opened later, such as the edit window given Owner as ParentWindow, are therefore
        ''' parented to it. ShowDialog blocks until Close or Speichern closes the container.
        ''' </summary>
        Public Overrides Sub Show()
            MyBase.Show()
            fLeer = New fwpContainerWindow
            fLeer.Owner = DModell.MainWindow
            fLeer.Title = "Schlagplanung - " & Betrieb.Name & " - " & ErnteJahr.ToString
            Owner = fLeer
            fLeer.Content = GetControl()
            fLeer.ShowDialog()
        End Sub
        ''' <summary>
        ''' Calls ModellErstellen on every call, then binds a new planning control to this instance
        ''' and places the shared map control into its geo panel.
        ''' </summary>
        Public Overrides Function GetControl() As UserControl
            ModellErstellen()
            Dim uc As New ucSchlagplanung
            uc.DataContext = Me
            uc.docGeoView.Children.Add(MapView)
            Return uc
        End Function
        ''' <summary>
        ''' Collects queries for each changed field, then for each of its sets and that set's
        ''' geodata, and sends them all in one DModell.Query call. Afterwards it clears the change
        ''' list and the save prompt, runs the base save under "Anbau", and closes the window, which
        ''' also reloads the data.
        ''' </summary>
        Public Overrides Sub Speichern()
            Dim SL As New List(Of Datenmodel.Datenbank.Query)
            For Each v As GrundDaten.Schlaege.Schlag In VeränderteSchläge
                SL.AddRange(v.Speichern(False, True, Nothing))
                If v.SatzListe IsNot Nothing Then
                    For Each S In v.SatzListe
                        SL.AddRange(S.Speichern(False, True, Nothing))
                        If S.GeoDaten IsNot Nothing Then
                            SL.AddRange(S.GeoDaten.Speichern(False, True, Nothing))
                        End If
                    Next
                End If
            Next
            ' One call for the whole batch, so the field queries come before the queries of their
            ' own sets.
            DModell.Query(SL, False, False)
            VeränderteSchläge.Clear()
            SpeichernAbfragen = False
            MyBase.Speichern("Anbau")
            Close()
        End Sub
        ''' <summary>
        ''' Closes the container only when Show created one. ReloadData runs in every case.
        ''' </summary>
        Public Sub Close()
            If fLeer IsNot Nothing Then fLeer.Close()
            ReloadData()
        End Sub
        ''' <summary>
        ''' Shows the second-use question bound to this view model and returns its dialog result.
        ''' </summary>
        Public Function WeiterNutzungFrage() As Boolean
            Dim fwp As New fwpWeitereNutzung
            fwp.DataContext = Me
            Dim r As Boolean? = fwp.ShowDialog
            Return r
        End Function
        ''' <summary>
        ''' Order matters here. GLOEZ must exist before the OnAnbauWechsel call at the end, and the
        ''' groups must exist before any field is sorted in. The parcel entries must also be built
        ''' before the fields, because SchlagEinsortieren looks up a field's parcels in
        ''' FlurstückListe.
        ''' </summary>
        Public Sub ModellErstellen()
            GLOEZ = New VmGLOEZ
            GLOEZ.Parent = Me
            SortierModusListe.Add("Daten.SchlagNr", "Schlagnummer")
            SortierModusListe.Add("Daten.Flaeche", "Fläche")
            SortierModusListe.Add("Daten.Name", "Schlagname")
            ' Each Kürzel must equal the KulturKategorie.Key of the crops it should hold.
            ' SchlagEinsortieren picks the group with First, so a crop whose key matches no group
            ' fails there and goes to the error handler.
            AnbauModell.Add(New VMAnbauKulturGruppe With {.Gruppe = "Ackerbau", .Kürzel = "A"})
            AnbauModell.Add(New VMAnbauKulturGruppe With {.Gruppe = "Futterbau", .Kürzel = "F"})
            AnbauModell.Add(New VMAnbauKulturGruppe With {.Gruppe = "Gemüsenbau", .Kürzel = "G"})
            AnbauModell.Add(New VMAnbauKulturGruppe With {.Gruppe = "Obstbau", .Kürzel = "O"})
            AnbauModell.Add(New VMAnbauKulturGruppe With {.Gruppe = "Sonstige Kulturen", .Kürzel = "S"})
            AnbauModell.Add(New VMAnbauKulturGruppe With {.Gruppe = "Kräuter", .Kürzel = "H"})
            AnbauModell.Add(New VMAnbauKulturGruppe With {.Gruppe = "Restflächen", .Kürzel = "X"})
            AnbauModell.Add(New VMAnbauKulturGruppe With {.Gruppe = "Zwischenfrüchte - NICHT VERWENDEN, FÜHRT ZU DATENPROBLEMEN", .Kürzel = "Z"})
            ' Deferred query that runs in the loop below. It selects fields of this year that are
            ' marked for display and whose farm is the same Betrieb instance.
            Dim SL = From S As GrundDaten.Schlaege.Schlag In DModell.Grunddaten.Schlaege.SchlagListe.Datacollection
                     Where S.Erntejahr = ErnteJahr And S.Betrieb Is Betrieb And S.Anzeigen

            GesamtSchlagListe.Clear()
            If DModell.AktuelleSettings.FlurStueckeVerwenden Then
                For Each f In DModell.Grunddaten.Flurstuecke.FlurstuecksListe.Values
                    FlurstückListe.Add(New vmFlurstueckeSchlag With {.Flurstück = f})
                Next
            End If
            For Each s In SL
                ' Each field is sorted in as a clone, so edits do not touch the master list until
                ' they are saved. Passing Nothing as the old field makes this a pure insert.
                SchlagEinsortieren(s.Clone(Nothing), Nothing)
            Next
            ' Assigning the property to itself runs the setter, which sorts every crop's fields by
            ' the current sort path once loading is done.
            AktuelleSortierung = AktuelleSortierung
            GLOEZ.OnAnbauWechsel(Nothing)
        End Sub
        ''' <summary>
        ''' The setter re-sorts the fields of every crop in every group by the new property path. It
        ''' raises no change notification itself.
        ''' </summary>
        Public Property AktuelleSortierung As String
            Set(value As String)
                _AktuelleSortierung = value
                For Each vmKulg As VMAnbauKulturGruppe In AnbauModell
                    For Each vmKU As VMAnbauKultur In vmKulg.Kulturen
                        vmKU.Sortieren(_AktuelleSortierung)
                    Next
                Next
            End Set
            Get
                Return _AktuelleSortierung
            End Get
        End Property
        ''' <summary>
        ''' Edited clones waiting for Speichern. Callers remove the old object before adding its
        ''' replacement, so a field that is edited twice is listed once.
        ''' </summary>
        Friend VeränderteSchläge As New List(Of GrundDaten.Schlaege.Schlag)
        ''' <summary>
        ''' Runs the merge dialog for this farm and year. If it succeeds, the new merged field is
        ''' sorted in and each removed field is taken out of the flat list and its crop entry.
        ''' </summary>
        Public Sub OnSchlägeZusammen()
            Dim SZW As New SchlagZusammenlegen
            If SZW.OnSchlagZusammenlegen(Betrieb, ErnteJahr, Nothing) Then
                SpeichernAbfragen = True
                SchlagEinsortieren(SZW.AktuellNeuer, SZW.AktuellNeuer)
                For Each s In SZW.EntfernteSlg
                    ' The view holds clones, so the removed field's view copy is found by Id.
                    Dim vSL = If(GesamtSchlagListe.FirstOrDefault(Function(x) x.Id = s.Id), s)
                    GesamtSchlagListe.Remove(vSL)
                    ' With Nothing as the new field, SchlagEinsortieren only removes the old one
                    ' from its crop entry and returns before any insert.
                    SchlagEinsortieren(Nothing, vSL)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Takes AlterSchlag out of its crop entry, then inserts Schlag under its main crop,
        ''' creating the crop entry on first use. It appends Schlag to GesamtSchlagListe and moves
        ''' parcel assignments from the old field to the new one. Any exception is reported through
        ''' FehlerWindow with code 302 and is not rethrown.
        ''' </summary>
        Private Sub SchlagEinsortieren(Schlag As GrundDaten.Schlaege.Schlag, AlterSchlag As GrundDaten.Schlaege.Schlag)
            Try
                ' The lookup uses the old field's current main crop, and the field itself is
                ' matched by reference. A field whose crop has no entry is silently skipped.
                If AlterSchlag IsNot Nothing AndAlso AlleAngebauteKulturen.ContainsKey(AlterSchlag.Hauptkultur.Id) Then
                    Dim vmKU = AlleAngebauteKulturen(AlterSchlag.Hauptkultur.Id)
                    Dim vmSL As VMAnbauSchlag = (From vmS As VMAnbauSchlag In AlleAngebauteKulturen(AlterSchlag.Hauptkultur.Id).Schläge
                                                 Where vmS.Daten Is AlterSchlag).FirstOrDefault
                    vmKU.Schläge.Remove(vmSL)
                    ' Lets the crop entry recalculate its area after losing a field.
                    vmKU.OnFlächeverändert()
                End If
                ' Nothing means removal only, so no insert and no parcel handling happen.
                If Schlag Is Nothing Then Return

                ' A field without a main crop is given a fixed default crop fetched from Kulturen
                ' by key before it is sorted in.
                If Schlag.Hauptkultur Is Nothing Then
                    Schlag.Hauptkultur = DModell.Grunddaten.Kulturen.GetElement(KeyFunktionen.GetUUIDfromValue(7, 219, Nothing).Value)
                End If
                ' First field of a crop. For example, a crop whose category key is "F" gets a new
                ' entry under the Futterbau group, registered by crop Id. Its FlächenGeändert
                ' event is wired to that group's Aufbereiten.
                If Schlag.Hauptkultur IsNot Nothing AndAlso Not AlleAngebauteKulturen.ContainsKey(Schlag.Hauptkultur.Id) Then
                    Dim vmKU As New VMAnbauKultur With {.Kultur = Schlag.Hauptkultur}
                    Dim vmKUG = AnbauModell.First(Function(B As VMAnbauKulturGruppe) B.Kürzel = Schlag.Hauptkultur.Kulturgruppe.KulturKategorie.Key)
                    vmKUG.Kulturen.Add(vmKU)
                    AlleAngebauteKulturen.Add(Schlag.Hauptkultur.Id, vmKU)
                    AddHandler vmKU.FlächenGeändert, AddressOf vmKUG.Aufbereiten
                End If
                Dim vm = AlleAngebauteKulturen(Schlag.Hauptkultur.Id)
                ' FSZeigen follows the parcel setting, so the field entry shows parcel data only
                ' when parcels are in use.
                vm.Schläge.Add(New VMAnbauSchlag With {.Daten = Schlag, .FSZeigen = DModell.AktuelleSettings.FlurStueckeVerwenden})
                ' The area update runs only when a field is replaced. During the initial load each
                ' insert skips it.
                If AlterSchlag IsNot Nothing Then
                    vm.OnFlächeverändert()
                End If
                ' The new field is appended at the end, so a replaced field does not keep its old
                ' position in the flat list.
                GesamtSchlagListe.Add(Schlag)
                If DModell.AktuelleSettings.FlurStueckeVerwenden Then
                    ' Removes the old field's parcel assignments from their parcels. The parcel is
                    ' found with First, so an unknown parcel throws and is caught by the handler
                    ' below.
                    If AlterSchlag IsNot Nothing AndAlso
                        AlterSchlag.FlurstueckZuordnungen IsNot Nothing Then
                        For i = 0 To AlterSchlag.FlurstueckZuordnungen.Count - 1
                            Dim FSZuord = AlterSchlag.FlurstueckZuordnungen(i)
                            If FSZuord.Flurstueck Is Nothing Then Continue For
                            Dim vmFS = (From FS In FlurstückListe Where FS.Flurstück.Id = FSZuord.Flurstueck.Id).First
                            vmFS.ZuordnungsListe.Remove(FSZuord)
                            vmFS.Refresh()
                        Next
                    End If

                    ' Adds the new field's live assignments, skipping deleted ones and ones
                    ' without a parcel. An unknown parcel produces a message box and the loop
                    ' moves on.
                    If Schlag.FlurstueckZuordnungen IsNot Nothing Then
                        For i = 0 To Schlag.FlurstueckZuordnungen.Count - 1
                            Dim FSZuord = Schlag.FlurstueckZuordnungen(i)
                            If FSZuord.geloescht Then Continue For
                            If FSZuord.Flurstueck Is Nothing Then
                                Continue For
                            End If
                            Dim vmFS = (From FS In FlurstückListe Where FS.Flurstück.Id = FSZuord.Flurstueck.Id).FirstOrDefault
                            If vmFS Is Nothing Then
                                MsgBox("Unbekanntes Flurstück", MsgBoxStyle.Critical)
                                Continue For
                            End If
                            vmFS.ZuordnungsListe.Add(FSZuord)
                            ' Parcels are refreshed one by one only on replacement. Parcels filled
                            ' during the initial load are not refreshed here.
                            If AlterSchlag IsNot Nothing Then
                                vmFS.Refresh()
                            End If
                        Next
                    End If
                End If
            Catch ex As Exception
                FehlerWindow(ex, "DatenVerwaltung -> AnbauVW -> SchlagEinsortieren", 302, False, Nothing)
            End Try
        End Sub
        Public Class AnbauUmfangDaten
            Public Property Kultur As GrundDaten.Kulturen.Kultur
            Public Property Umfang As Double
        End Class
        ''' <summary>
        ''' Raising "AnbauUmfang" makes bound views re-read the crop-area summary under the new
        ''' counting mode.
        ''' </summary>
        Public Property AnbauUmfangModus As Integer
            Set(value As Integer)
                _AnbauUmfangModus = value
                OnPropertyChanged("AnbauUmfang")
            End Set
            Get
                Return _AnbauUmfangModus
            End Get
        End Property
        ''' <summary>
        ''' On first read the default is tab 0 when parcels are used and tab 1 otherwise. After that
        ''' the stored value is returned.
        ''' </summary>
        Public Property AktuellerTab As Integer
            Get
                If _AktuellerTab = -1 Then
                    _AktuellerTab = If(DModell.AktuelleSettings.FlurStueckeVerwenden, 0, 1)
                End If
                Return _AktuellerTab
            End Get
            Set(value As Integer)
                _AktuellerTab = value
            End Set
        End Property
        Public ReadOnly Property ZeigeSkizzen As Boolean
            Get
                Return True
            End Get
        End Property
        ''' <summary>
        ''' Created once, on the first edit. Farm, year, DirektEdit and parent window are captured
        ''' at that moment and are reused by every later edit.
        ''' </summary>
        Dim Schlagverwaltung As SchlagVW
        ''' <summary>
        ''' Opens the field editor and returns the edited field, or Nothing if the edit is not
        ''' confirmed. In the normal mode the edited field replaces the old one in the crop tree. In
        ''' direct mode it replaces the old one only in the flat list and is written to the database
        ''' at once.
        ''' </summary>
        Public Function OnAnbauEdit(value As GrundDaten.Schlaege.Schlag, Optional DirektEdit As Boolean = False) As GrundDaten.Schlaege.Schlag
            Dim AlterSchlag = value
            If Schlagverwaltung Is Nothing Then
                Schlagverwaltung = New SchlagVW With {.AktuellerBetrieb = Betrieb, .AktuellesJahr = ErnteJahr,
                    .AnbauVerwaltung = Me, .DirektEdit = DirektEdit, .ParentWindow = Owner}
            End If
            If Schlagverwaltung.OnSchlagEdit(value, Nothing, Nothing) Then
                SpeichernAbfragen = True
                ' Replaces the old object in the change list so that Speichern writes the edited
                ' one.
                VeränderteSchläge.Remove(AlterSchlag)
                VeränderteSchläge.Add(Schlagverwaltung.EditetSchlag)
                GesamtSchlagListe.Remove(AlterSchlag)
                If Not DirektEdit Then
                    SchlagEinsortieren(Schlagverwaltung.EditetSchlag, AlterSchlag)
                Else
                    GesamtSchlagListe.Add(Schlagverwaltung.EditetSchlag)
                End If
                OnPropertyChanged("SortenUmfang")
                If DirektEdit Then
                    ' Direct mode writes each set, its geodata and then the field in one batch.
                    ' TeilschlagSkizzen is set whenever a set has geodata. The field also stays in
                    ' VeränderteSchläge, so Speichern writes it again.
                    Dim SL As New List(Of Datenbank.Query)
                    If Schlagverwaltung.EditetSchlag.SatzListe IsNot Nothing Then
                        For Each S In Schlagverwaltung.EditetSchlag.SatzListe
                            SL.AddRange(S.Speichern(False, True, Nothing))
                            If S.GeoDaten IsNot Nothing Then
                                Schlagverwaltung.EditetSchlag.TeilschlagSkizzen = True
                                SL.AddRange(S.GeoDaten.Speichern(False, True, Nothing))
                            End If
                        Next
                    End If
                    SL.AddRange(Schlagverwaltung.EditetSchlag.Speichern(False, True, Nothing))
                    DModell.Query(SL, False, False)
                End If
                OnPropertyChanged("AnbauUmfang")
                OnPropertyChanged("SortenUmfang")
                Return Schlagverwaltung.EditetSchlag
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Makes a follow-up copy of each given field for a further use and shows them in the bulk
        ''' form. The result is True and the save prompt is armed only when the form is confirmed.
        ''' </summary>
        Public Function OnWeitereNutzungSammeleingabe(SlgListe As List(Of GrundDaten.Schlaege.Schlag))
            Dim SW As New VmWeiterNutzungSammel
            For Each S In SlgListe
                Dim nS = S.FolgeKopie(False)
                ' NutzNummer 0 marks a first use, so its copy becomes 2. A copy of a field with 2
                ' becomes 3.
                If nS.NutzNummer = 0 Then
                    nS.NutzNummer = 2
                Else
                    nS.NutzNummer += 1
                End If

                SW.SchlagListe.Add(nS)
            Next
            If SW.ShowFormular Then
                SpeichernAbfragen = True
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' A Guid selects fields by main-crop Id, and any other value is compared with the crop's
        ''' category key, such as "A". The query reads the master field list, not the clones, so
        ''' unsaved edits are not reflected on the map.
        ''' </summary>
        Public Sub OnInfo(value As Object)
            Dim SL As List(Of GrundDaten.Schlaege.Schlag)
            If TypeOf value Is Guid Then
                SL = (From S As GrundDaten.Schlaege.Schlag In DModell.Grunddaten.Schlaege.SchlagListe.Values
                           Where S.Anzeigen AndAlso S.Erntejahr = ErnteJahr AndAlso S.Betrieb Is Betrieb AndAlso
                           S.Hauptkultur IsNot Nothing AndAlso S.Hauptkultur.Id = CType(value, Guid)).ToList
            Else
                SL = (From S As GrundDaten.Schlaege.Schlag In DModell.Grunddaten.Schlaege.SchlagListe.Values
                           Where S.Anzeigen AndAlso S.Erntejahr = ErnteJahr AndAlso S.Betrieb Is Betrieb AndAlso
                           S.Hauptkultur IsNot Nothing AndAlso S.Hauptkultur.Kulturgruppe.KulturKategorie.Key = value).ToList
            End If
            MapView.AddAlleSchläge(SL, True, True)
        End Sub
        Dim _AktuellerSchlag As GrundDaten.Schlaege.Schlag
        ''' <summary>
        ''' Setting the current field refreshes the variety summary and passes the field to the map.
        ''' </summary>
        Public Property AktuellerSchlag As GrundDaten.Schlaege.Schlag
            Set(value As GrundDaten.Schlaege.Schlag)
                _AktuellerSchlag = value
                OnPropertyChanged("SortenUmfang")
                MapView.OnAktuellerSchlag(value, False, Nothing)
            End Set
            Get
                Return _AktuellerSchlag
            End Get
        End Property
        Friend Sub SammelEingabeSchläge(SL As List(Of GrundDaten.Schlaege.Schlag))
            MapView.AddAlleSchläge(SL, True, True)
        End Sub
        Dim xSammel As VMSammelErfassung
        ''' <summary>
        ''' Has an effect only after bulk entry has created xSammel. It applies KuFilter's rule to
        ''' that crop list.
        ''' </summary>
        Public Sub kulturenFiltern()
            If xSammel IsNot Nothing Then
                xSammel.KulturListe.Filter = AddressOf KuFilter.Filter
            End If
        End Sub
        Private KuFilter As New DataElementFilter
        ''' <summary>
        ''' A single map control shared by every control that GetControl builds, and used by OnInfo
        ''' and the current-field selection.
        ''' </summary>
        Private WithEvents MapView As New MapViewer.ucMapForm
        ''' <summary>
        ''' The bulk-entry model and its field list are built only on the first call, from clones of
        ''' GesamtSchlagListe taken at that moment. Later calls reuse them and rebuild only the crop
        ''' list, the crop choice and the list of previous crops.
        ''' </summary>
        Public Sub OnSammelErfassung()


            If xSammel Is Nothing Then
                xSammel = New VMSammelErfassung(Me) With {.IstErstkultur = True}


                For Each S In Me.GesamtSchlagListe
                    Dim vm As New VMSammelSchlag With {.Schlag = S.Clone(Nothing)}
                    AddHandler vm.AuswahlWechsel, AddressOf xSammel.OnAuswahländerung
                    xSammel.SchlagListe.Add(vm)
                Next
            End If

            xSammel.Kultur = Nothing
            xSammel.SchlägeFiltern()


            xSammel.KulturListe = New ListCollectionView(DModell.Grunddaten.Kulturen.KulturListe.DataCollection)
            kulturenFiltern()
            xSammel.KulturListe.SortDescriptions.Add(New SortDescription("Name", ListSortDirection.Ascending))


            ' Placeholder entry for "[Alle]" with an empty Guid. It is inserted first and
            ' preselected as the previous-crop filter.
            Dim Alle As New GrundDaten.Kulturen.Kultur(Nothing) With {.Name = "[Alle]", .Id = Guid.Parse("00000000-0000-0000-0000-000000000000")}
            xSammel.VorFrucht = Alle
            xSammel.VorfruchtListe.Clear()
            xSammel.VorfruchtListe.Add(Alle)


            ' Each distinct previous crop among the shown fields is resolved through Kulturen and
            ' grouped, so it is added to the filter list once.
            Dim QR = From S In GesamtSchlagListe Where S.Vorkultur IsNot Nothing
                     Group By Kultur = DModell.Grunddaten.Kulturen.GetElement(S.Vorkultur.Id) Into Anzahl = Count()
            For Each V In QR
                xSammel.VorfruchtListe.Add(V.Kultur)
            Next
            xSammel.OnSortiereVorfrucht()

            Dim fs As New fwpSammelEingabe
            fs.DataContext = xSammel
            ' Only a true dialog result applies the entries.
            If fs.ShowDialog Then
                SpeichernAbfragen = True
                ' Iterates the filtered view, so only fields that are both visible and selected
                ' are changed.
                For Each SM As VMSammelSchlag In xSammel.SchlagView
                    If SM.Gewählt Then
                        SM.Schlag.Hauptkultur = xSammel.Kultur
                        SM.Schlag.Ertrag = xSammel.Ertrag
                        SM.Schlag.StrohBergen = xSammel.StrohErnten
                        SM.Schlag.Satzanbau = xSammel.GemueseSatz
                        ' The bulk entry works on clones, so the shown copy is found by Id. First
                        ' throws if that field is no longer in the flat list.
                        Dim vSL As GrundDaten.Schlaege.Schlag = (From S In GesamtSchlagListe
                            Where S.Id = SM.Schlag.Id).First
                        VeränderteSchläge.Remove(vSL)
                        VeränderteSchläge.Add(SM.Schlag)
                        GesamtSchlagListe.Remove(vSL)
                        ' Moves the field to the entry of its new crop and moves its parcel
                        ' assignments.
                        SchlagEinsortieren(SM.Schlag, vSL)
                    End If
                Next
                OnPropertyChanged("AnbauUmfang")
                OnPropertyChanged("SortenUmfang")
            Else
            End If
        End Sub
        ''' <summary>
        ''' After the user confirms the question, a new bulk-entry model replaces any earlier one.
        ''' Its entries refer to the shown fields themselves, not to clones. Each selected field
        ''' gets a follow-up copy that is inserted as an extra field, while the original stays as it
        ''' is.
        ''' </summary>
        Public Sub OnZweiteNutzung()
            If WeiterNutzungFrage() Then
                xSammel = New VMSammelErfassung(Me) With {.KopfText = "Selektieren Sie die Schläge, die mit der gewählten Zweikultur bestellt werden.",
                    .NurOhneAnbau = False, .ShowOhneAnbau = False, .VorFilterText = "1. Hauptkultur"}


                For Each S In Me.GesamtSchlagListe
                    Dim vm As New VMSammelSchlag With {.Schlag = S}
                    AddHandler vm.AuswahlWechsel, AddressOf xSammel.OnAuswahländerung
                    xSammel.SchlagListe.Add(vm)
                Next

                xSammel.KulturListe = New ListCollectionView(DModell.Grunddaten.Kulturen.KulturListe.DataCollection)
                kulturenFiltern()
                xSammel.KulturListe.Filter = AddressOf KuFilter.Filter
                xSammel.KulturListe.SortDescriptions.Add(New SortDescription("Name", ListSortDirection.Ascending))

                ' Groups the shown fields by main crop to fill the first-crop filter list.
                Dim QR = From S In GesamtSchlagListe
                    Group By Kultur = DModell.Grunddaten.Kulturen.GetElement(S.Hauptkultur.Id) Into Anzahl = Count()

                For Each V In QR
                    xSammel.VorfruchtListe.Add(V.Kultur)
                Next

                Dim fs As New fwpSammelEingabe
                fs.DataContext = xSammel
                If fs.ShowDialog Then
                    SpeichernAbfragen = True
                    For Each SM As VMSammelSchlag In xSammel.SchlagView
                        If SM.Gewählt Then
                            Dim nS = SM.Schlag.FolgeKopie(False)
                            If nS.NutzNummer = 0 Then
                                nS.NutzNummer = 2
                            Else
                                nS.NutzNummer += 1
                            End If
                            ' The copy starts with no booking assignments. It takes the chosen
                            ' crop and yield, with the use number raised as in
                            ' OnWeitereNutzungSammeleingabe.
                            nS.BuchungsZuordnungen.Clear()
                            nS.Hauptkultur = xSammel.Kultur
                            nS.Ertrag = xSammel.Ertrag
                            VeränderteSchläge.Add(nS)
                            ' Nothing as the old field makes this a pure insert beside the
                            ' original.
                            SchlagEinsortieren(nS, Nothing)
                        End If
                    Next

                Else
                End If
            End If
        End Sub
        ''' <summary>
        ''' Set as a side effect of each AnbauUmfang read.
        ''' </summary>
        Public Property GesamtFlaeche As Double
        ''' <summary>
        ''' Sums the area per crop over the displayed fields, returned in descending order of area,
        ''' and recomputes GesamtFlaeche. A container crop is split among its visible sets. For
        ''' example, a 10 ha container field with sets of 3 and 4 ha credits 3 and 4 to the set
        ''' crops and 3 to the container crop. If the sets cover the whole field, the container crop
        ''' gets nothing.
        ''' </summary>
        Public ReadOnly Property AnbauUmfang
            Get
                GLOEZ.OnAnbauWechsel(Nothing)
                GesamtFlaeche = 0
                Dim Result As New Dictionary(Of GrundDaten.Kulturen.Kultur, Double)
                For Each S In GesamtSchlagListe
                    If S.Anzeigen Then
                        ' In the second mode, follow-up uses are skipped so that an area used
                        ' twice counts only once.
                        If AnbauUmfangModus > 0 AndAlso S.NutzNummer > 0 Then Continue For
                        GesamtFlaeche += S.Flaeche
                        If S.Hauptkultur.IstContainer AndAlso S.SatzListe IsNot Nothing Then
                            Dim hf As Double = S.Flaeche
                            For Each SA In S.SatzListe
                                If SA.Anzeigen Then
                                    hf -= SA.Flaeche
                                    FlaecheAddieren(Result, SA.Kultur, SA.Flaeche)
                                End If
                            Next
                            If hf > 0 Then
                                FlaecheAddieren(Result, S.Hauptkultur, hf)
                            End If
                        Else
                            FlaecheAddieren(Result, S.Hauptkultur, S.Flaeche)
                        End If
                    End If
                Next


                Dim erg = Result.OrderByDescending(Function(pair) pair.Value) _
                    .ToDictionary(Function(p) p.Key, Function(p) p.Value)
                OnPropertyChanged("GesamtFlaeche")
                Return erg
            End Get
        End Property
        ''' <summary>
        ''' TryGetValue leaves bisher at 0 for a new crop. The first call stores the area, and later
        ''' calls add to it: 2 then 3 gives 5.
        ''' </summary>
        Private Shared Sub FlaecheAddieren(Result As Dictionary(Of GrundDaten.Kulturen.Kultur, Double), Kultur As GrundDaten.Kulturen.Kultur, Flaeche As Double)
            Dim bisher As Double
            Result.TryGetValue(Kultur, bisher)
            Result(Kultur) = bisher + Flaeche
        End Sub
        ''' <summary>
        ''' Changes to crop master data re-apply the crop filter of the bulk entry.
        ''' </summary>
        Private Sub KulturListe_PropertyChanged(id As Guid) Handles KulturListe.MapObjectChanged
            kulturenFiltern()

        End Sub
        ''' <summary>
        ''' For the current field's crop group, sums the area per planned variety over the shown
        ''' fields of the same group, largest first. The overview is shown only when more than one
        ''' variety occurs: 5 ha and 3 ha of two varieties give two rows, while a single variety
        ''' hides it.
        ''' </summary>
        Public ReadOnly Property SortenUmfang
            Get


                If AktuellerSchlag IsNot Nothing AndAlso AktuellerSchlag.Hauptkultur.Kulturgruppe IsNot Nothing Then
                    Dim AktuelleGruppe = AktuellerSchlag.Hauptkultur.Kulturgruppe
                    Dim SameSorte = From S In GesamtSchlagListe
                                    Where S.Hauptkultur.Kulturgruppe Is AktuelleGruppe And S.PlanSorte IsNot Nothing
                    Dim qr = From S In SameSorte Group By Sorte = S.PlanSorte Into Umfang = Sum(S.Flaeche) Order By Umfang Descending
                    ZeigeSortenÜbersicht = qr.Count > 1

                    OnPropertyChanged("ZeigeSortenÜbersicht")
                    Return qr
                Else
                    ZeigeSortenÜbersicht = False
                    OnPropertyChanged("ZeigeSortenÜbersicht")
                    Return Nothing
                End If
            End Get
        End Property
        Public Property ZeigeSortenÜbersicht As Boolean
        ''' <summary>
        ''' Refuses to delete while any visible booking points to the field. After confirmation it
        ''' removes the field from its crop entry, marks it deleted and queues it so Speichern
        ''' writes the flag. The field stays in the flat list.
        ''' </summary>
        Public Sub OnAnbauDelete(value As GrundDaten.Schlaege.Schlag)
            Dim Bu As Integer = (From B As Buchen.BuchungsZuordnung In value.BuchungsZuordnungen.Values Where B.Anzeigen).Count
            If Bu = 0 Then
                If Prüfen.Rückfrage(Nothing, "") Then
                    SpeichernAbfragen = True
                    Dim vmKU = AlleAngebauteKulturen(value.Hauptkultur.Id)
                    Dim vmSL As VMAnbauSchlag = (From vmS As VMAnbauSchlag In AlleAngebauteKulturen(value.Hauptkultur.Id).Schläge
                                                 Where vmS.Daten Is value).FirstOrDefault
                    vmKU.Schläge.Remove(vmSL)
                    vmKU.OnFlächeverändert()
                    value.geloescht = True
                    VeränderteSchläge.Add(value)

                End If
                ' Both summaries are refreshed even when the confirmation is declined.
                OnPropertyChanged("AnbauUmfang")
                OnPropertyChanged("SortenUmfang")
            Else
                MsgBox("Schlag ist bebucht und kann deshalb nicht gelöscht werden!", MsgBoxStyle.Information, "DorreTec")
            End If
        End Sub

        ''' <summary>
        ''' Keeps parcels that have at least one field assignment, plus parcels that are marked for
        ''' display.
        ''' </summary>
        Private Class FlurstueckeFilter
            Public Function Filter(item As Object) As Boolean
                Dim FS = TryCast(item, vmFlurstueckeSchlag)
                Return (FS IsNot Nothing AndAlso FS.ZuordnungsListe.Count > 0) OrElse FS.Flurstück.Anzeigen
            End Function
        End Class
    End Class
End Namespace
