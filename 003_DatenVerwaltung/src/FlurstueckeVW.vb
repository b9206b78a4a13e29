' Supplies a WPF view model that lists parcels (Flurstücke), districts (Gemarkungen) and owners
' (Eigentümer). It shows a detail panel for one of these, or a lease-contract panel, and opens
' edit, delete and batch-edit dialogs. Each list is a ListCollectionView over a shared data
' collection. Its filter delegate points at a filter object held here, so changing the object's
' properties and then reassigning the delegate refilters the list. GetControl (called by Show)
' must run before AnzeigeModus is set, because the setter writes into the panel of the control it
' stores. Changes reported by the underlying lists reapply the matching filter.
Imports System.Windows.Controls
Imports System.Windows.Data
Imports Datenmodel
Imports Datenmodel.GrundDaten
Public Class FlurstueckeVW
        Inherits DatenViewMaster


#Region "Eigenschaften"
    ''' <summary>
    ''' Raised only through OnShowPachtvertrag, so a caller outside this class can ask for the
    ''' lease-contract view.
    ''' </summary>
    Public Event ShowPachtvertrag()
    ''' <summary>
    ''' Relays the Print event of the current lease-contract view model (xPacht) to outside
    ''' listeners.
    ''' </summary>
    Public Event PrintPachtVertrag(value As ImExport.ExportExcel.vmPachtvertrag)
    Private _FModus As FilterModi
    Public ReadOnly Property EnumAnzeigeFilter As IEnumerable(Of FilterModi)
        Get
            Return [Enum].GetValues(GetType(FilterModi)).Cast(Of FilterModi)
        End Get
    End Property
    Public Property FilterModus As FilterModi
        Get
            Return _FModus
        End Get
        Set(value As FilterModi)
            _FModus = value
            ' Only the filter that belongs to the current display mode takes the new value and is
            ' reapplied. In Pachtvertrag mode the value is only stored.
            Select Case AModus
                Case Anzeigemodi.Flurstücke
                    FSFilter.FilterModus = _FModus
                    FilterFlurstücke()
                Case Anzeigemodi.Gemarkungen
                    GemarkungenFilter.FilterModus = _FModus
                    FiltereGemarkungen()
                Case Anzeigemodi.Eigentümer
                    EigentFilter.FilterModus = _FModus
                    FiltereEigentuemer()
            End Select
        End Set
    End Property
    ''' <summary>
    ''' WithEvents lets the MapObjectChanged handlers at the end of the class reapply the view
    ''' filters whenever these lists report a change.
    ''' </summary>
    Private WithEvents EigentListe As Datenmodel.GrundDaten.Eigentuemer = DModell.Grunddaten.Eigentuemer
    Private WithEvents GemarkListe As Gemarkungen = DModell.Grunddaten.Gemarkungen
    Private WithEvents FlurstListe As Flurstuecke = DModell.Grunddaten.Flurstuecke

    Private Sub FiltereGemarkungen()
        ' Reassigning Filter makes the view evaluate every item again. The delegate is bound to
        ' the filter object, so later property changes on that object take effect only at the next
        ' reassignment.
        GemarkungView.Filter = AddressOf GemarkungenFilter.Filter
    End Sub
    Private Sub FilterFlurstücke()
        FlurstückView.Filter = AddressOf FSFilter.Filter
    End Sub
    Private Sub FiltereEigentuemer()
        EigentümerView.Filter = AddressOf EigentFilter.Filter
    End Sub


    Private _EigenTümer As Eigentuemer.Eigner
    Public Property EigenTümer As Eigentuemer.Eigner
        Get
            Return _EigenTümer
        End Get
        Set(value As Eigentuemer.Eigner)
            ' Goes through FSFilter and then refilters, so choosing an owner at once limits the
            ' parcel list to that owner's parcels.
            _EigenTümer = value
            FSFilter.Eigentümer = value
            FilterFlurstücke()
        End Set
    End Property
    Private _Gemarkug As Gemarkungen.Gemarkung
    Public Property Gemarkung As Gemarkungen.Gemarkung
        Get
            Return _Gemarkug
        End Get
        Set(value As Gemarkungen.Gemarkung)
            _Gemarkug = value
            FSFilter.Gemarkung = value
            FilterFlurstücke()
        End Set
    End Property
#End Region
    ''' <summary>
    ''' Einrichten must run before the control exists. The stored control (fFsVw) is what
    ''' AnzeigeModus later fills.
    ''' </summary>
    Public Overrides Function GetControl() As System.Windows.Controls.UserControl
        Einrichten()
        Dim x As New ucFlurstueckeVW
        x.DataContext = Me
        fFsVw = x
        Return x
    End Function
    Private Sub Einrichten()
        FlurstückView.SortDescriptions.Add(New ComponentModel.SortDescription("FlurNr", ComponentModel.ListSortDirection.Ascending))
        FlurstückView.SortDescriptions.Add(New ComponentModel.SortDescription("FlurstuecksNr", ComponentModel.ListSortDirection.Ascending))
        FlurstückView.SortDescriptions.Add(New ComponentModel.SortDescription("UnterNr", ComponentModel.ListSortDirection.Ascending))
        EigentümerView.SortDescriptions.Add(New ComponentModel.SortDescription("Name", ComponentModel.ListSortDirection.Ascending))
        ' Unless this detail is the owner mode, the first filtering runs with NurWerte False,
        ' which keeps the empty-Id and the two fixed-Id elements. Setting it back to True affects
        ' only later refilters, for example after MapObjectChanged.
        If Modus <> Anzeigemodi.Eigentümer Then
            EigentFilter.NurWerte = False
        End If
        FiltereEigentuemer()
        EigentFilter.NurWerte = True

        If Modus <> Anzeigemodi.Gemarkungen Then GemarkungenFilter.NurWerte = False

        GemarkungView.SortDescriptions.Add(New ComponentModel.SortDescription("Name", ComponentModel.ListSortDirection.Ascending))
        FiltereGemarkungen()
        GemarkungenFilter.NurWerte = True
        ' These are set through the backing fields, not the properties, so FSFilter stays
        ' unchanged and no refilter runs. The all-zero Id is the value FlurstückFilter ignores.
        _EigenTümer = DModell.Grunddaten.Eigentuemer.GetElement(Guid.Parse("00000000-0000-0000-0000-000000000000"))
        _Gemarkug = DModell.Grunddaten.Gemarkungen.GetElement(Guid.Parse("00000000-0000-0000-0000-000000000000"))
        ' The guard keeps repeated calls from adding duplicate keys. Keys 1 and 2 match the cases
        ' handled by GruppierenNach.
        If GruppierungsWerte.Count = 0 Then
            GruppierungsWerte.Add(0, "ohne")
            GruppierungsWerte.Add(1, "Eigentümer")
            GruppierungsWerte.Add(2, "Gemarkung")
        End If
    End Sub
    Private fFsVw As ucFlurstueckeVW
    Public Overrides Sub Show()
        MyBase.Show()
        Dim x As New fwpContainerWindow
        ' The container becomes Owner before ShowDialog, so the edit dialogs opened from it by the
        ' On…Edit methods are owned by this window.
        Owner = x
        x.Title = "Flurstücke"
        x.Owner = DModell.MainWindow
        x.ChildContainer.Children.Add(GetControl())
        ' Must follow GetControl, because the setter clears and fills fFsVw.panDetail.
        AnzeigeModus = Anzeigemodi.Flurstücke
        x.ShowDialog()
    End Sub
    Private _GruppienNach As Integer
    Public Property GruppierenNach As Integer
        Get
            Return _GruppienNach
        End Get
        Set(value As Integer)
            _GruppienNach = value
            ' Clearing first ensures only one grouping is active. Values other than 1 and 2, such
            ' as 0 ("ohne"), leave the list ungrouped.
            FlurstückView.GroupDescriptions.Clear()
            Select Case _GruppienNach
                Case 1
                    FlurstückView.GroupDescriptions.Add(New PropertyGroupDescription("Eigentuemer.Name"))
                Case 2
                    FlurstückView.GroupDescriptions.Add(New PropertyGroupDescription("Gemarkung.Name"))
            End Select
        End Set
    End Property
    Public Property GruppierungsWerte As New Dictionary(Of Integer, String)
    Private AModus As Anzeigemodi = Anzeigemodi.Flurstücke
    ''' <summary>
    ''' WithEvents moves the Print handler to each new instance assigned here, so only the latest
    ''' lease-contract view model is relayed.
    ''' </summary>
    Private WithEvents xPacht As ImExport.ExportExcel.vmPachtvertrag
    Private Sub xPacht_Print(value As ImExport.ExportExcel.vmPachtvertrag) Handles xPacht.Print
        RaiseEvent PrintPachtVertrag(value)
    End Sub
    Private Modus As Anzeigemodi
    Public Function GetControlDetail(value As Anzeigemodi) As System.Windows.Controls.UserControl
        ' Modus has to be set before Einrichten, which reads it to decide which filters start with
        ' NurWerte False.
        Modus = value
        Einrichten()
        If value = Anzeigemodi.Pachtvertrag Then
            xPacht = New ImExport.ExportExcel.vmPachtvertrag
            Dim x As New ImExport.ucPachtvertrag
            x.DataContext = xPacht
            Return x
        End If
        Dim y As UserControl
        Select Case value
            Case Anzeigemodi.Gemarkungen
                y = New ucGemarkung
            Case Anzeigemodi.Eigentümer
                y = New ucEigentuemer
            Case Else
                y = New ucFlurstuecke
        End Select
        y.DataContext = Me
        Return y
    End Function
    Public Property AnzeigeModus As Anzeigemodi
        Get
            Return AModus
        End Get
        Set(value As Anzeigemodi)
            AModus = value
            fFsVw.panDetail.Children.Clear()
            ' The lease-contract panel uses its own view model. All other modes bind to this
            ' object and reset FilterModus to Aktiv, which filters the matching list.
            If AModus = Anzeigemodi.Pachtvertrag Then
                xPacht = New ImExport.ExportExcel.vmPachtvertrag
                Dim x As New ImExport.ucPachtvertrag
                x.DataContext = xPacht
                fFsVw.panDetail.Children.Add(x)
            Else
                Dim y As UserControl
                Select Case AModus
                    Case Anzeigemodi.Gemarkungen
                        y = New ucGemarkung
                    Case Anzeigemodi.Eigentümer
                        y = New ucEigentuemer
                    Case Else
                        y = New ucFlurstuecke
                End Select
                FilterModus = FilterModi.Aktiv
                y.DataContext = Me
                fFsVw.panDetail.Children.Add(y)
            End If

        End Set
    End Property
    Public Sub OnEigentümerEdit(Optional ID As Guid? = Nothing)
        Dim vm As New VMEigner
        If ID.HasValue Then
            ' The dialog edits the result of Clone, with the Kontakt cloned as well, not the
            ' element GetElement returned. Speichern runs only when ShowDialog returns True, so
            ' cancelling writes nothing.
            Dim x = CType(DModell.Grunddaten.Eigentuemer.GetElement(ID.Value), Eigentuemer.Eigner)
            vm.Daten = x.Clone()
            vm.Daten.Kontakt = x.Kontakt.Clone
        Else
            ' A new owner is created together with a new contact of type Eigentümer, so the dialog
            ' always has a Kontakt to bind to.
            vm.Daten = New Eigentuemer.Eigner(DModell.Grunddaten.Eigentuemer) With {.Kontakt = New Kontakte.Kontakt(DModell.Grunddaten.Kontakte, KontakType.Eigentümer)}
        End If
        Dim w = New fwpEigentümer
        w.DataContext = vm
        w.Owner = Me.Owner
        If w.ShowDialog Then
            vm.Daten.Speichern()
        End If
    End Sub
    Public Sub OnShowPachtvertrag()
        RaiseEvent ShowPachtvertrag()
    End Sub
    Public Sub OnEigentümerDelete(ID As Guid)
        ' An unknown ID is ignored instead of failing.
        Dim x = DModell.Grunddaten.Eigentuemer.GetElement(ID)
        If x Is Nothing Then Exit Sub
        x.Delete()
    End Sub
    Public Sub OnGemarkungEdit(Optional ID As Guid? = Nothing)
        Dim Gm As Gemarkungen.Gemarkung
        If ID.HasValue Then
            ' Unlike the delete methods, an ID that GetElement cannot find is not checked here.
            Gm = DModell.Grunddaten.Gemarkungen.GetElement(ID.Value).Clone
        Else
            Gm = New Gemarkungen.Gemarkung(DModell.Grunddaten.Gemarkungen)
        End If
        Dim vm As New VMGemarkung With {.Data = Gm}
        Dim x = New fwpGemarkung
        x.Owner = Owner
        x.DataContext = vm
        If x.ShowDialog = True Then
            Gm.Speichern()
        End If

    End Sub
    Public Sub OnGemarkungDelete(ID As Guid)
        Dim Gm = DModell.Grunddaten.Gemarkungen.GetElement(ID)
        If Gm Is Nothing Then Exit Sub
        Gm.Delete()
    End Sub
    Public Sub OnFlurstückEdit(Optional ID As Guid? = Nothing)
        ' The dialog view model gets the owner and district views, so its selection lists follow
        ' the same filters and sorting as this window.
        Dim VM As New VMFlurstueck With {.EGView = EigentümerView, .GMView = GemarkungView, .Parent = Me}
        If ID.HasValue Then
            VM.Daten = DModell.Grunddaten.Flurstuecke.GetElement(ID.Value).Clone
        Else
            VM.Daten = New Flurstuecke.Flurstueck(DModell.Grunddaten.Flurstuecke)
        End If
        Dim x = New fwpFlurstück
        x.DataContext = VM
        x.Owner = Owner
        If x.ShowDialog = True Then
            VM.Daten.Speichern()
        End If
    End Sub

    Public Sub OnFlurstückDelete(ID As Guid)
        Dim FS = DModell.Grunddaten.Flurstuecke.GetElement(ID)
        If FS Is Nothing Then Exit Sub
        FS.Delete()
    End Sub
    Public Property GemarkungsFilterValue As Integer
        Get
            Return 0
        End Get
        Set(value As Integer)
        End Set
    End Property
    ''' <summary>
    ''' Each property wraps the shared collection in its own view, so the filter, sort and grouping
    ''' of one list do not change the others.
    ''' </summary>
    Public Property FlurstückView As System.Windows.Data.ListCollectionView = New System.Windows.Data.ListCollectionView(DModell.Grunddaten.Flurstuecke.FlurstuecksListe.DataCollection)
    Public Property GemarkungView As System.Windows.Data.ListCollectionView = New System.Windows.Data.ListCollectionView(DModell.Grunddaten.Gemarkungen.GemarkungsListe.DataCollection)
    Public Property EigentümerView As System.Windows.Data.ListCollectionView = New System.Windows.Data.ListCollectionView(DModell.Grunddaten.Eigentuemer.EigentuemerListe.DataCollection)
    Public Property EigentümerListe As System.Windows.Data.ListCollectionView = New System.Windows.Data.ListCollectionView(DModell.Grunddaten.Eigentuemer.EigentuemerListe.DataCollection)
    Public Property GemarkungsListe As System.Windows.Data.ListCollectionView = New System.Windows.Data.ListCollectionView(DModell.Grunddaten.Gemarkungen.GemarkungsListe.DataCollection)
    Public Property ShowSammelAktion As Boolean
    Private SelectedFSList As List(Of Flurstuecke.Flurstueck)
    Friend Sub OnMultiSelection(Liste As List(Of Flurstuecke.Flurstueck))
        SelectedFSList = Liste
        ' Any list that is not Nothing, even an empty one, shows the batch actions.
        ' PropertyChanged is raised by hand because ShowSammelAktion is an auto-property.
        If Liste Is Nothing Then
            ShowSammelAktion = False
        Else
            ShowSammelAktion = True
        End If
        OnPropertyChanged("ShowSammelAktion")
    End Sub
    Public Property Eigentuemer As System.Windows.Data.ListCollectionView = New System.Windows.Data.ListCollectionView(DModell.Grunddaten.Eigentuemer.EigentuemerListe.DataCollection)

    Public Sub New()
        ' With NurWerte False these selection lists keep the empty-Id and fixed-Id elements that
        ' the main views may hide.
        Dim WerteFilter As New DatenElementFilter With {.NurWerte = False}
        GemarkungsListe.Filter = AddressOf WerteFilter.Filter
        GemarkungsListe.SortDescriptions.Add(New ComponentModel.SortDescription("Name", ComponentModel.ListSortDirection.Ascending))
        EigentümerListe.Filter = AddressOf WerteFilter.Filter
        EigentümerListe.SortDescriptions.Add(New ComponentModel.SortDescription("Name", ComponentModel.ListSortDirection.Ascending))
    End Sub

    Public Property SammelEigner As Eigentuemer.Eigner
    Friend Sub OnSammelEigentum()
        ' A fresh filter has NurWerte True, so the owner choice in the batch dialog drops the
        ' empty-Id and the two fixed-Id entries.
        Dim Filter As New DatenElementFilter
        Eigentuemer.Filter = AddressOf Filter.Filter
        Dim ww = New fwpSammelVerpacht
        ww.DataContext = Me
        ' The dialog's DataContext is this object. When it returns True, every selected parcel
        ' gets SammelEigner and is saved one by one.
        If ww.ShowDialog Then
            For Each zw In SelectedFSList
                zw.Eigentuemer = SammelEigner
                zw.Speichern()
            Next
        End If
    End Sub

    Public ReadOnly Property Anzahl As Integer
        Get
            ' Reads SelectedFSList directly. Batch actions appear only after OnMultiSelection has
            ' stored a list.
            Return SelectedFSList.Count
        End Get
    End Property
    Public ReadOnly Property Fläche As Double
        Get
            ' Sums BruttoFlaeche of the selection. For example, parcels of 1.2 and 0.8 give 2.0.
            Return SelectedFSList.Sum(Function(FS) FS.BruttoFlaeche)
        End Get
    End Property

    Friend Sub OnSammelPachtData()
        Dim VM As New VmPachtSammeleingabe With {.FlurstücksListe = SelectedFSList}
        Dim ww = New fwpSammelPachtDaten
        ww.DataContext = VM
        If ww.ShowDialog Then
            For Each FS In SelectedFSList
                ' Only fields the dialog filled are copied, so empty inputs keep each parcel's
                ' existing values.
                If VM.PachtEnde.HasValue Then
                    FS.PachtEnde = VM.PachtEnde
                End If
                If Not String.IsNullOrWhiteSpace(VM.PachtFälligkeit) Then
                    FS.Pachtfaelligkeit = VM.PachtFälligkeit
                End If
                If VM.PachtPreis.HasValue Then
                    ' A total price is spread by area. For example, 1000 over a Fläche of 2.5 sets
                    ' a Pachtpreis of 400 on every selected parcel.
                    If VM.IstGesamtpacht Then
                        FS.Pachtpreis = VM.PachtPreis / Fläche
                    Else
                        FS.Pachtpreis = VM.PachtPreis
                    End If
                End If

                FS.Speichern()
            Next
        End If
    End Sub
    Private Sub EigentListe_MapObjectChanged(ID As Guid) Handles EigentListe.MapObjectChanged
        FiltereEigentuemer()
    End Sub
    Private Sub FlurstListe_MapObjectChanged(ID As Guid) Handles FlurstListe.MapObjectChanged
        FilterFlurstücke()
    End Sub
    Private Sub GemarkListe_MapObjectChanged(ID As Guid) Handles GemarkListe.MapObjectChanged
        FiltereGemarkungen()
    End Sub
    Public Class FlurstückFilter
        Public Property Gemarkung As Gemarkungen.Gemarkung
        Public Property Eigentümer As Eigentuemer.Eigner
        Public Property FilterModus As FilterModi
        Public Function Filter(item As Object) As Boolean
            ' Items that are not Flurstueck leave the result at its default False and are hidden.
            Dim FS = TryCast(item, Flurstuecke.Flurstueck)
            If FS IsNot Nothing Then
                ' Alle keeps everything, Aktiv keeps parcels with Anzeigen True, and any other
                ' mode keeps only those with Anzeigen False.
                If FilterModus = FilterModi.Alle Then
                    Filter = True
                Else
                    If FilterModus = FilterModi.Aktiv Then
                        Filter = FS.Anzeigen
                    Else
                        Filter = Not FS.Anzeigen
                    End If
                End If

                If Filter Then
                    ' A district or owner with the all-zero Id puts no limit on the list.
                    ' Otherwise the match is by object identity (IsNot), not by comparing Ids.
                    If Gemarkung IsNot Nothing AndAlso Gemarkung.Id.ToString <> "00000000-0000-0000-0000-000000000000" Then
                        If FS.Gemarkung IsNot Gemarkung Then
                            Filter = False
                        End If
                    End If
                    If Eigentümer IsNot Nothing AndAlso Eigentümer.Id.ToString <> "00000000-0000-0000-0000-000000000000" Then
                        If FS.Eigentuemer IsNot Eigentümer Then
                            Filter = False
                        End If
                    End If
                End If
            End If
        End Function
    End Class


#Region "Filter"
    Public Class DatenElementFilter
        Public Property NurWerte As Boolean = True
        Public Property FilterModus As FilterModi
        Public Function Filter(item As Object) As Boolean

            ' If the item is not a DatenElemetMaster, Filter stays False, so AndAlso below never
            ' reads DE.Id on Nothing.
            Dim DE = TryCast(item, DatenElemetMaster)
            If DE IsNot Nothing Then
                ' Ausgeblendet keeps hidden elements, Aktiv keeps shown ones, and any other mode
                ' keeps all.
                If FilterModus = FilterModi.Ausgeblendet Then
                    Filter = Not DE.Anzeigen
                Else
                    If FilterModus = FilterModi.Aktiv Then
                        Filter = DE.Anzeigen
                    Else
                        Filter = True
                    End If
                End If
            End If
            If Filter AndAlso NurWerte Then
                ' With NurWerte True, the element with Guid.Empty and the two fixed Ids are always
                ' removed, whatever the mode.
                If DE.Id = Guid.Empty OrElse DE.Id.ToString = "aaaaaaaa-aaaa-aaaa-0019-000000000001" OrElse DE.Id.ToString = "aaaaaaaa-aaaa-aaaa-0019-000000000002" Then
                    Filter = False
                End If
            End If
        End Function
    End Class
    ''' <summary>
    ''' Each filter object is shared with its view's delegate, so setting NurWerte or FilterModus
    ''' here takes effect at the next refilter.
    ''' </summary>
    Private EigentFilter As New DatenElementFilter
    Private GemarkungenFilter As New DatenElementFilter
    Private FSFilter As New FlurstückFilter
#End Region

End Class
