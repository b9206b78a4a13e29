' View model for assigning sketches (geometries) to fields (Schlag) and their sub-plots (Satz) on
' a map. It shows sketches from the data model, from an Invekos file import and from FarmBlick.
' Each edited field is wrapped in a vmSchlag and recorded in ChangeLog. Speichern later turns
' everything in ChangeLog into one batch of database queries. Selecting a field or sketch redraws
' the shared MapViewer control, and SpeichernAbfragen tracks whether unsaved assignments exist.
Imports System.ComponentModel
Imports System.Windows.Data
Imports System.Collections.ObjectModel
Imports DatenVerwaltung.Skizzen
Imports Datenmodel.GrundDaten
Imports Datenmodel.Stuff
Imports DatenVerwaltung.Schlagkartei
Imports System.Windows
Namespace Skizzen
Public Class vmSkizzenZuordnen
    Inherits Datenmodel.DatenViewMaster

    ''' <summary>
    ''' Handled only so that a changed map object re-runs the sketch filter.
    ''' </summary>
    Private WithEvents SkizzenListe As Datenmodel.GrundDaten.GeoDaten = DModell.Grunddaten.GeoDaten
    ''' <summary>
    ''' Fields whose sketch assignment changed since the last save; the Contains checks before each
    ''' Add keep every field in it once.
    ''' </summary>
    Public ChangeLog As New List(Of Datenmodel.GrundDaten.Schlaege.Schlag)
    Private IstGespeichert As Boolean
    ''' <summary>
    ''' Resets the saved flag and places the lazily created map control inside a new user control
    ''' bound to this view model.
    ''' </summary>
    Public Overrides Function GetControl() As Windows.Controls.UserControl
        IstGespeichert = False
        Dim uc As New ucSkizzenZuordnen
        uc.DataContext = Me
        uc.panContent.Children.Add(Me.MapViewer)
        MapViewer.CenterMap(True)
        Return uc
    End Function

    ''' <summary>
    ''' Reading this property runs Speichern whenever changes are pending. Setting it to True marks
    ''' the state as unsaved, which every edit action below does first.
    ''' </summary>
    Public Overrides Property SpeichernAbfragen As Boolean
        Get
            If IstGespeichert = False Then
                Speichern()
            End If
        End Get
        Set(value As Boolean)
            If value Then IstGespeichert = False
            MyBase.SpeichernAbfragen = value
        End Set
    End Property

    ''' <summary>
    ''' Builds a single batch for all logged fields. For each field, its geometry is queued only
    ''' when flagged Insert (new, e.g. from FarmBlick), and ahead of the field itself. Then every
    ''' Satz is queued the same way. The batch is sent once and the flag is set afterwards, so an
    ''' exception in DModell.Query leaves the state unsaved.
    ''' </summary>
    Public Overrides Sub Speichern()
        Dim Query As New List(Of Datenmodel.Datenbank.Query)
        For Each cl As Schlaege.Schlag In ChangeLog
            If cl.GeoDaten IsNot Nothing AndAlso cl.GeoDaten.Insert = True Then
                Query.AddRange(cl.GeoDaten.Speichern(False, True))
            End If
            Query.AddRange(cl.Speichern(False, True))
            If cl.SatzListe IsNot Nothing Then
                For Each st As Datenmodel.GrundDaten.Saetze.Satz In cl.SatzListe
                    If st.GeoDaten IsNot Nothing AndAlso st.GeoDaten.Insert = True Then
                        Query.AddRange(st.GeoDaten.Speichern(False, True))
                    End If
                    Query.AddRange(st.Speichern(False, True))
                Next
            End If
        Next
        DModell.Query(Query, False, False)
        IstGespeichert = True
    End Sub
    Private WithEvents MapView As MapViewer.ucMapForm
    Public ReadOnly Property MapViewer As MapViewer.ucMapForm
        Get
            ' Created on first access; AktuellerSatzChanged and the selection setters use the
            ' field directly, so they rely on GetControl or this getter having run.
            If MapView Is Nothing Then MapView = New MapViewer.ucMapForm
            Return MapView
        End Get
    End Property
    Public Property SchlagListe As New ObservableCollection(Of vmSchlag)
    Public Property SchlagView As New ListCollectionView(SchlagListe)
    ''' <summary>
    ''' Unfiltered view over the model's field list, used only by the parameterless constructor to
    ''' select the current year's fields.
    ''' </summary>
    Private LocalInitSchlagView As New ListCollectionView(DModell.Grunddaten.Schlaege.SchlagListe.DataCollection)
    Private ContainerWindow As Window
    ''' <summary>
    ''' Builds the list from fields chosen by the caller, keeping their order; no sort is added
    ''' here.
    ''' </summary>
    Public Sub New(SchlagViewData As ListCollectionView, ContWindow As Window)
        ContainerWindow = ContWindow

        For Each curData As Datenmodel.GrundDaten.Schlaege.Schlag In SchlagViewData
            Dim xSchlag As New vmSchlag(Me)
            ' The view model works on the Clone result rather than on the list item itself; every
            ' wrapper reports Satz selection changes back to AktuellerSatzChanged.
            xSchlag.Schlag = CType(curData.Clone, Datenmodel.GrundDaten.Schlaege.Schlag)
            AddHandler xSchlag.SatzChanged, AddressOf AktuellerSatzChanged
            Me.SchlagListe.Add(xSchlag)
        Next
        Init()
    End Sub
    ''' <summary>
    ''' Selects fields of the current year and current farm that are marked Anzeigen, wraps them and
    ''' sorts the list by field number.
    ''' </summary>
    Public Sub New()
        Dim xFilter = New SchlagFilter With {.Jahr = DModell.AktuellesJahr, .Betrieb = DModell.AktuellerBetrieb}
        LocalInitSchlagView.Filter = AddressOf xFilter.Filter

        For Each curData In LocalInitSchlagView
            Dim xSchlag As New vmSchlag(Me)
            xSchlag.Schlag = CType(curData.Clone, Datenmodel.GrundDaten.Schlaege.Schlag)
            AddHandler xSchlag.SatzChanged, AddressOf AktuellerSatzChanged
            Me.SchlagListe.Add(xSchlag)
        Next
        SchlagView.SortDescriptions.Add(New SortDescription("Schlag.SchlagNr", ListSortDirection.Ascending))
        Init()
    End Sub

    Private Sub Init()
        ' Going through the property assigns the filter, so the sketch view starts showing only
        ' sketches that have a Datum.
        NurEigene = True
        ' Same sort as the Zeichendatum mode, matching the initial value of _SortierModus.
        SkizzenView.SortDescriptions.Add(New SortDescription("Datum", System.ComponentModel.ListSortDirection.Descending))
        SkizzenView.SortDescriptions.Add(New SortDescription("Flaeche", System.ComponentModel.ListSortDirection.Descending))
    End Sub
    Private _SortierModus As SkizzenSortierung = SkizzenSortierung.Zeichendatum
    Public Property SortierModus As SkizzenSortierung
        Get
            Return _SortierModus
        End Get
        Set(value As SkizzenSortierung)
            _SortierModus = value
            ' Each mode replaces the whole sort list; Zeichendatum sorts newest first and breaks
            ' ties by larger area.
            SkizzenView.SortDescriptions.Clear()
            Select Case _SortierModus
                Case SkizzenSortierung.Zeichendatum
                    SkizzenView.SortDescriptions.Add(New SortDescription("Datum", System.ComponentModel.ListSortDirection.Descending))
                    SkizzenView.SortDescriptions.Add(New SortDescription("Flaeche", System.ComponentModel.ListSortDirection.Descending))
                Case SkizzenSortierung.Fläche
                    SkizzenView.SortDescriptions.Add(New SortDescription("Flaeche", System.ComponentModel.ListSortDirection.Descending))
                Case SkizzenSortierung.Name
                    SkizzenView.SortDescriptions.Add(New SortDescription("Name", System.ComponentModel.ListSortDirection.Ascending))
            End Select
        End Set
    End Property
    Public Property _SortierModusImport As SkizzenSortierung = SkizzenSortierung.Name
    ''' <summary>
    ''' Same sorting scheme as SortierModus, applied to the import list; OnImport assigns the
    ''' current value again to re-apply it after reloading.
    ''' </summary>
    Public Property SortierModusImport As SkizzenSortierung
        Get
            Return _SortierModusImport
        End Get
        Set(value As SkizzenSortierung)
            _SortierModusImport = value
            ImportSkizzenView.SortDescriptions.Clear()
            Select Case _SortierModusImport
                Case SkizzenSortierung.Zeichendatum
                    ImportSkizzenView.SortDescriptions.Add(New SortDescription("Datum", System.ComponentModel.ListSortDirection.Descending))
                    ImportSkizzenView.SortDescriptions.Add(New SortDescription("Flaeche", System.ComponentModel.ListSortDirection.Descending))
                Case SkizzenSortierung.Fläche
                    ImportSkizzenView.SortDescriptions.Add(New SortDescription("Flaeche", System.ComponentModel.ListSortDirection.Descending))
                Case SkizzenSortierung.Name
                    ImportSkizzenView.SortDescriptions.Add(New SortDescription("Name", System.ComponentModel.ListSortDirection.Ascending))
            End Select
        End Set
    End Property
    Private SKFilter As New SkizzenFilter
    Private _NurEigene As Boolean
    Public Property NurEigene As Boolean
        Get
            Return _NurEigene
        End Get
        Set(value As Boolean)
            _NurEigene = value
            SKFilter.NurEigene = value
            FiltereSkizzen()
        End Set
    End Property
    Public Property SkizzenView As New ListCollectionView(DModell.Grunddaten.GeoDaten.GeometrieListe.DataCollection)
    ''' <summary>
    ''' Hides items that are not GeoData or not marked Anzeigen. With NurEigene, only sketches with
    ''' a Datum pass; otherwise all shown sketches pass.
    ''' </summary>
    Private Class SkizzenFilter
        Public NurEigene As Boolean = True
        Public Function Filter(ByVal item As Object) As Boolean
            Dim xSkizze = TryCast(item, Datenmodel.GrundDaten.GeoDaten.GeoData)
            If xSkizze IsNot Nothing AndAlso xSkizze.Anzeigen = True Then
                If NurEigene Then
                    Return xSkizze.Datum IsNot Nothing
                Else
                    Return True
                End If
            Else
                Return False
            End If
        End Function
    End Class
    ''' <summary>
    ''' Matches the Betrieb by reference, so it must be the same object instance as
    ''' DModell.AktuellerBetrieb.
    ''' </summary>
    Private Class SchlagFilter
        Public Betrieb As Datenmodel.GrundDaten.Betriebe.Betrieb
        Public Jahr As Integer
        Public Function Filter(ByVal item As Object) As Boolean
            Dim xSchlag As Datenmodel.GrundDaten.Schlaege.Schlag = TryCast(item, Datenmodel.GrundDaten.Schlaege.Schlag)
            If xSchlag IsNot Nothing AndAlso xSchlag.Erntejahr = Jahr AndAlso xSchlag.Betrieb Is Betrieb AndAlso xSchlag.Anzeigen = True Then

                Return True
            Else
                Return False
            End If
        End Function
    End Class
    Public Sub FiltereSkizzen()
        ' Assigning a filter to a ListCollectionView refreshes it, so calling this again after
        ' data changes re-evaluates every sketch.
        SkizzenView.Filter = AddressOf SKFilter.Filter
    End Sub
    ''' <summary>
    ''' Passes the new Satz to the map, then switches the selected field only if the Satz belongs to
    ''' a different wrapper. This avoids a map reset when moving between sub-plots of the same
    ''' field.
    ''' </summary>
    Public Sub AktuellerSatzChanged(value As Datenmodel.GrundDaten.Saetze.Satz, xSchlag As vmSchlag)
        MapView.OnAktuellerSatz(value)
        If AktuellerSchlag IsNot xSchlag Then
            AktuellerSchlag = xSchlag
            OnPropertyChanged("AktuellerSchlag")
        End If
    End Sub
    Private _AktuellerSchlag As vmSchlag
    ''' <summary>
    ''' The setter deactivates the old field's Satz and clears the map. It selects the first Satz
    ''' when none is active and draws the field's geometry if it has one. It does not raise
    ''' PropertyChanged; callers do that.
    ''' </summary>
    Public Property AktuellerSchlag As vmSchlag
        Get
            Return _AktuellerSchlag
        End Get
        Set(value As vmSchlag)
            If _AktuellerSchlag IsNot Nothing Then
                _AktuellerSchlag.SetSatzInaktiv()
            End If

            MapView.OnBasisClear()
            _AktuellerSchlag = value
            If _AktuellerSchlag IsNot Nothing AndAlso _AktuellerSchlag.AktuellerSatz Is Nothing Then
                _AktuellerSchlag.SetSatz1Aktiv()
            End If
            If _AktuellerSchlag IsNot Nothing Then
                If Not _AktuellerSchlag.Schlag.GeoDaten Is Nothing Then MapView.OnAktuellerSchlag(_AktuellerSchlag.Schlag, False)
            End If
        End Set
    End Property
    Private _AktuelleSkizze As Datenmodel.GrundDaten.GeoDaten.GeoData
    ''' <summary>
    ''' Only one sketch overlay is kept: the previous one is removed before the new one is drawn in
    ''' fuchsia.
    ''' </summary>
    Public Property AktuelleSkizze As Datenmodel.GrundDaten.GeoDaten.GeoData
        Get
            Return _AktuelleSkizze
        End Get
        Set(value As Datenmodel.GrundDaten.GeoDaten.GeoData)
            If _AktuelleSkizze IsNot Nothing Then
                MapView.RemoveSkizze(_AktuelleSkizze)
            End If
            _AktuelleSkizze = value
            MapView.AddSkizze(_AktuelleSkizze, Media.Colors.Fuchsia, False)
        End Set
    End Property

    ''' <summary>
    ''' Clears the sketch of every field in SchlagView, and of its sub-plots, after one
    ''' confirmation. This covers only fields passing the view's current filter. The change is only
    ''' logged; nothing is written until Speichern.
    ''' </summary>
    Public Sub OnRemoveAll()
        'Abfragen ob überschreiben!
        SpeichernAbfragen = True
        If Prüfen.Rückfrage(Nothing) Then
            For Each xSchlag As vmSchlag In SchlagView
                xSchlag.Skizze = Nothing
                If xSchlag.SatzListe IsNot Nothing Then
                    For Each st As VmSatz In xSchlag.SatzListe
                        st.Skizze = Nothing
                    Next
                End If

                If ChangeLog.Contains(xSchlag.Schlag) = False Then ChangeLog.Add(xSchlag.Schlag)
            Next
        End If

    End Sub
    ''' <summary>
    ''' Removes only the selected field's sketch and leaves its sub-plots unchanged.
    ''' </summary>
    Public Sub OnRemove()
        SpeichernAbfragen = True
        If AktuellerSchlag IsNot Nothing Then
            If Prüfen.Rückfrage(Nothing) Then
                If ChangeLog.Contains(AktuellerSchlag.Schlag) = False Then ChangeLog.Add(AktuellerSchlag.Schlag)
                AktuellerSchlag.Skizze = Nothing
            End If
        End If
    End Sub
    ''' <summary>
    ''' Unlike the assignment actions, deletion is written to the store at once through the sketch's
    ''' own Speichern and does not go through ChangeLog.
    ''' </summary>
    Public Sub OnItemDelete()
        SpeichernAbfragen = True
        If AktuelleSkizze IsNot Nothing Then
            If Prüfen.Rückfrage(Nothing) Then
                AktuelleSkizze.geloescht = True
                AktuelleSkizze.Speichern(True)
            End If
        End If
    End Sub
    ''' <summary>
    ''' ContainerWindow is handed to the details dialog as its parent window.
    ''' </summary>
    Public Sub OnItemDetailEdit()
        If AktuelleSkizze IsNot Nothing Then
            Dim DvG As New VmSkizzenDetails
            DvG.ShowSkizzenDetails(AktuelleSkizze, ContainerWindow)
        End If
    End Sub
    ''' <summary>
    ''' Assigning the property to itself re-runs its setter, which clears and redraws the map with
    ''' the newly attached sketch.
    ''' </summary>
    Public Sub OnAttach()
        SpeichernAbfragen = True
        If AktuellerSchlag IsNot Nothing Then
            If ChangeLog.Contains(AktuellerSchlag.Schlag) = False Then ChangeLog.Add(AktuellerSchlag.Schlag)
            AktuellerSchlag.Skizze = AktuelleSkizze
            AktuellerSchlag = AktuellerSchlag
        End If
    End Sub
    ''' <summary>
    ''' With a Satz, only the matching sub-plot (compared by reference) gets the sketch. Otherwise
    ''' the field itself gets it through SetSchlagSkizze. The field is then selected and the change
    ''' raised.
    ''' </summary>
    Public Sub OnAttachDragDrop(Schlag As vmSchlag, Skizze As Datenmodel.GrundDaten.GeoDaten.GeoData, Optional Satz As VmSatz = Nothing)
        SpeichernAbfragen = True

        If ChangeLog.Contains(Schlag.Schlag) = False Then ChangeLog.Add(Schlag.Schlag)
        If Satz IsNot Nothing Then
            For Each st As VmSatz In Schlag.SatzListe
                If st Is Satz Then
                    st.Skizze = Skizze
                End If
            Next
        Else
            Schlag.SetSchlagSkizze(Skizze)
        End If
        AktuellerSchlag = Schlag
        OnPropertyChanged("AktuellerSchlag")
    End Sub
    ''' <summary>
    ''' Looks the sketch up first in the import list, then in the FarmBlick list, then in the data
    ''' model.
    ''' </summary>
    Public Sub OnCreateSchlag(Id As Guid)
        Dim xID = Id
        Dim xSkizze As Datenmodel.GrundDaten.GeoDaten.GeoData = ImportSkizzenList.FirstOrDefault(Function(g) g.Id = xID)
        If xSkizze Is Nothing Then
            xSkizze = FarmBlickSkizzen.FirstOrDefault(Function(g) g.Id = xID)
        End If
        If xSkizze Is Nothing Then
            xSkizze = CType(DModell.Grunddaten.GeoDaten.GetElement(xID), Datenmodel.GrundDaten.GeoDaten.GeoData)
        End If
        If xSkizze IsNot Nothing Then
            Dim xwerte As New List(Of Object)
            xwerte.Add(xSkizze.Name)
            xwerte.Add(xSkizze.Flaeche)
            ' Numeric words of the sketch name are appended as extra defaults. For example, "Acker
            ' 12" gives the values name, area, "12".
            For Each cs As String In xSkizze.Name.Split(" "c)
                If IsNumeric(cs) Then
                    xwerte.Add(cs)
                End If
            Next

            Dim NeuSchlag As New SchlagVW With {.DirektEdit = True, .AktuellesJahr = DModell.AktuellesJahr}
            ' Only when the edit dialog succeeds are the sketch and then the new field saved
            ' directly. The new field is added to this list as a fresh wrapper and is not put into
            ' ChangeLog.
            If NeuSchlag.OnSchlagEdit(Nothing, xwerte) = True Then
                xSkizze.Speichern(True)

                NeuSchlag.EditetSchlag.GeoDaten = xSkizze
                NeuSchlag.EditetSchlag.Speichern(True)
                Dim xschlag As vmSchlag = New vmSchlag(Me)
                xschlag.Schlag = CType(NeuSchlag.EditetSchlag.Clone, Datenmodel.GrundDaten.Schlaege.Schlag)
                AddHandler xschlag.SatzChanged, AddressOf AktuellerSatzChanged
                SchlagListe.Add(xschlag)
            End If
        End If
    End Sub
#Region "Farmblick"
    ''' <summary>
    ''' Replaces the import list with the sketches read by the Invekos reader, which is created once
    ''' and reused. Each sketch gets a new Id so it does not share one with existing data.
    ''' </summary>
    Public Sub OnImport()
        ImportSkizzenList.Clear()
        If InvekosImport Is Nothing Then
            InvekosImport = New ImExport.Invekos.InvekosReader
        End If
        Dim GDList As List(Of Datenmodel.GrundDaten.GeoDaten.GeoData) = InvekosImport.SkizzenAuslesen
        If GDList IsNot Nothing Then
            For Each xSkizze As Datenmodel.GrundDaten.GeoDaten.GeoData In GDList
                xSkizze.CreateNewId()
                ImportSkizzenList.Add(xSkizze)
            Next
        End If
        SortierModusImport = _SortierModusImport
    End Sub
    Private InvekosImport As ImExport.Invekos.InvekosReader

    Private _AktuellerTabIndex As Integer
    Public Property AktuellerTabIndex As Integer
        Get
            Return _AktuellerTabIndex
        End Get
        Set(value As Integer)
            ' Tab index 2 triggers the FarmBlick download once. While no user name is configured,
            ' _FarmBlick stays Nothing and the message repeats on each visit.
            _AktuellerTabIndex = value
            If _AktuellerTabIndex = 2 Then
                If _FarmBlick Is Nothing Then
                    FarmBlickDatenLaden()
                End If
            End If
        End Set
    End Property
    Public Property FarmBlickSkizzen As New ObservableCollection(Of Datenmodel.GrundDaten.GeoDaten.GeoData)
    Private WithEvents _FarmBlick As ImExport.FarmBlick.Comunication
    Public Sub FarmBlickDatenLaden()
        Dim FarmBlickUser As String = DModell.AktuelleSettings.FarmBlickUser
        If Not String.IsNullOrWhiteSpace(FarmBlickUser) Then
            ' Sets the year and checks the server, sets the user, then imports sketches. Each
            ' result becomes a GeoData with a new Id and Insert set, so Speichern queues its
            ' geometry once it is attached to a field.
            _FarmBlick = New ImExport.FarmBlick.Comunication With {.AnbauJahr = DModell.AktuellesJahr}
            _FarmBlick.ServerPrüfen()
            _FarmBlick.UserName = FarmBlickUser
            _FarmBlick.ImportDataFromFarmblick(ImExport.FarmBlick.Comunication.ImportTyp.Skizzen)
            For Each Skizze As ImExport.FarmBlick.Skizze In _FarmBlick.ImportListe
                FarmBlickSkizzen.Add(New Datenmodel.GrundDaten.GeoDaten.GeoData(DModell.Grunddaten.GeoDaten) With {.GData = Skizze.Geomertry, .Name = Skizze.Name, .GeoID = Skizze.SkizzenID, .Insert = True, .Id = Guid.NewGuid()})
            Next
        Else
            MsgBox("Farmblick Zugangsdaten nicht eingetragen." & vbNewLine & vbNewLine & "Bitte unter 'Allgemeine Einstellungen' ergänzen.", vbInformation, "ProFlura")
        End If
    End Sub
#End Region
    Private Sub SkizzenListe_MapObjectChanged(ID As Guid) Handles SkizzenListe.MapObjectChanged
        FiltereSkizzen()
    End Sub

    ''' <summary>
    ''' Walks up the visual tree starting with the element itself and returns the first element of
    ''' type T, or Nothing when the root is passed without a match.
    ''' </summary>
    Public Shared Function FindAnchestor(Of T As DependencyObject)(ByVal current As DependencyObject) As T
        Do
            If TypeOf current Is T Then
                Return CType(current, T)
            End If
            current = Media.VisualTreeHelper.GetParent(current)
        Loop While current IsNot Nothing

        Return Nothing
    End Function
    ''' <summary>
    ''' Source of ImportSkizzenView; OnImport clears and refills it in place so bindings to the view
    ''' stay valid.
    ''' </summary>
    Public Property ImportSkizzenList As New ObservableCollection(Of Datenmodel.GrundDaten.GeoDaten.GeoData)
    Public Property ImportSkizzenView As New ListCollectionView(ImportSkizzenList)

End Class
End Namespace
