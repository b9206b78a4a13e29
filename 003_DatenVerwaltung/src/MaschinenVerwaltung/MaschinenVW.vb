' Serves as the data context for the machine management screens. It exposes sorted, grouped and
' filtered list views over machines, machine combinations, ISO-XML machines and ISO solo machines.
' GetControl and GetControlDetail call Einrichten, which resets every view's sorting and grouping,
' attaches the filter objects and re-runs the ambiguous-combination check. Public filter
' properties copy their value into a private filter object and then reassign the view's predicate,
' which refreshes the view. The edit methods clone the chosen entity into an editor view model and
' open a modal window, and they save only when that window returns True.
Imports Datenmodel.GrundDaten
Imports Datenmodel.Stammdaten
Imports System.Windows.Data
Imports System.ComponentModel
Imports Datenmodel.SharedTypes
Imports System.Windows
Imports System.Windows.Controls
Imports Datenmodel
Imports Datenmodel.GrundDaten.MaschinenKombinationen

Namespace MaschinenVerwaltung
Public Class MaschinenVW
    Inherits DatenViewMaster

    ''' <summary>
    ''' Root control built by GetControl(). The VerwaltungsModus setter replaces the content of its
    ''' panDetail, so GetControl must have run before that setter is used.
    ''' </summary>
    Private ucMVW As ucMaschinenverwaltung


    ''' <summary>
    ''' Extra information handed to Show or GetControl. OnMaschineEdit reads it as an IsoXmlMaschine
    ''' when it creates a new machine, and OnWindowBereit clears it after that first use.
    ''' </summary>
    Dim ParaMeterObject As Object
    ''' <summary>
    ''' Backing value for FilterModus. It starts at Aktiv, the same default as
    ''' MaschFilter.FilterModus, so the two agree before the setter is first called.
    ''' </summary>
    Private _FModus As FilterModi = FilterModi.Aktiv

    ''' <summary>
    ''' A mode is taken only if it is a MaschinenModus, so any other value keeps the current mode.
    ''' ZusatzInfo always replaces ParaMeterObject, even when it is Nothing.
    ''' </summary>
    Public Overrides Sub Show(Optional Modus As Object = Nothing, Optional ZusatzInfo As Object = Nothing)
        If TypeOf Modus Is MaschinenModus Then
            _VWModus = Modus
        End If


        ParaMeterObject = ZusatzInfo
        Me.Show()
    End Sub


    Public Sub New()


    End Sub

    ''' <summary>
    ''' The host window becomes the base Owner before anything else opens, so the edit dialogs
    ''' created later with Owner = Me.Owner belong to it. ShowDialog blocks until the host closes.
    ''' </summary>
    Public Overrides Sub Show()
        MyBase.Show()
        Dim DHost As New fwpContainerWindow
        MyBase.Owner = DHost
        DHost.Title = "Maschinenverwaltung"
        DHost.ChildContainer.Children.Add(GetControl())
        DHost.Owner = Me.DModell.MainWindow
        DHost.ShowDialog()
    End Sub
    ''' <summary>
    ''' Takes the mode and extra info the same way as the Show overload, then builds the control.
    ''' </summary>
    Public Overrides Function GetControl(Optional Modus As Object = Nothing, Optional ZusatzInfo As Object = Nothing) As UserControl
        If TypeOf Modus Is MaschinenModus Then
            _VWModus = Modus
        End If


        ParaMeterObject = ZusatzInfo
        Return GetControl()
    End Function

    ''' <summary>
    ''' Einrichten runs on every call, so each new control starts from freshly reset sorting,
    ''' grouping and filters. Each call also creates a new root control and binds it to this
    ''' instance.
    ''' </summary>
    Public Overrides Function GetControl() As UserControl
        Einrichten()
        ucMVW = New ucMaschinenverwaltung
        ucMVW.DataContext = Me
        Return ucMVW
    End Function


    ''' <summary>
    ''' Returns a standalone detail control for one of the four modes without touching ucMVW.
    ''' Whichever control is chosen is bound to this instance.
    ''' </summary>
    Public Function GetControlDetail(value As MaschinenModus) As UserControl
        Einrichten()
        Dim DWind As UserControl
        Select Case value
            Case MaschinenModus.Maschinen
                DWind = New ucMaschinen
            Case MaschinenModus.Kombinationen
                DWind = New ucKombinationen
            Case MaschinenModus.ISOxmlMaschinen
                DWind = New ucIsoMaschinen

            Case MaschinenModus.SoloMaschinen
                DWind = New ucIsoSoloMaschinen
        End Select
        DWind.DataContext = Me
        Return DWind
    End Function
    ''' <summary>
    ''' Setting the mode always clears panDetail and adds a new detail control, even when the same
    ''' value is assigned again.
    ''' </summary>
    Public Property VerwaltungsModus() As MaschinenModus
        Get
            Return _VWModus
        End Get
        Set(ByVal value As MaschinenModus)
            _VWModus = value
            ucMVW.panDetail.Children.Clear()
            Select Case _VWModus
                Case MaschinenModus.Maschinen
                    Dim DWind As New ucMaschinen
                    DWind.DataContext = Me
                    ucMVW.panDetail.Children.Add(DWind)
                Case MaschinenModus.Kombinationen

                    Dim DWind As New ucKombinationen
                    DWind.DataContext = Me
                    ucMVW.panDetail.Children.Add(DWind)
                Case MaschinenModus.ISOxmlMaschinen

                    Dim DWind As New ucIsoMaschinen
                    DWind.DataContext = Me
                    ucMVW.panDetail.Children.Add(DWind)
                Case MaschinenModus.SoloMaschinen

                    Dim DWind As New ucIsoSoloMaschinen
                    DWind.DataContext = Me
                    ucMVW.panDetail.Children.Add(DWind)
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Clearing comes before adding in each block so that repeated calls do not stack duplicate
    ''' sort or group descriptions. For example, two machines "B" and "A" of a type with Id 3 appear
    ''' as A then B under that type's name, and that group comes after groups whose type Id is
    ''' lower.
    ''' </summary>
    Private Sub Einrichten()

        MaschinenView.SortDescriptions.Clear()
        MaschinenView.GroupDescriptions.Clear()
        MaschinenView.SortDescriptions.Add(New SortDescription("MaschinenTyp.Id", ListSortDirection.Ascending))
        MaschinenView.SortDescriptions.Add(New SortDescription("Name", ListSortDirection.Ascending))
        MaschinenView.GroupDescriptions.Add(New PropertyGroupDescription("MaschinenTyp.Name"))

        KombinationenView.SortDescriptions.Clear()
        KombinationenView.GroupDescriptions.Clear()
        KombinationenView.SortDescriptions.Add(New SortDescription("Einsatzbereich.Id", ListSortDirection.Ascending))
        KombinationenView.SortDescriptions.Add(New SortDescription("Name", ListSortDirection.Ascending))
        KombinationenView.GroupDescriptions.Add(New PropertyGroupDescription("Einsatzbereich.Name"))

        ' Filters are attached after the descriptions are in place. The ISO views are only sorted
        ' and get no grouping.
        MaschinenFilterAnwenden()
        KombinationenFilterAnwenden()
        FiltereSoloMaschinen()
        SoloIsoMaschinenView.SortDescriptions.Clear()
        SoloIsoMaschinenView.SortDescriptions.Add(New SortDescription("ISOMaschine.Name", ListSortDirection.Ascending))
        IsoMachinenView.SortDescriptions.Clear()
        IsoMachinenView.SortDescriptions.Add(New SortDescription("Name", ListSortDirection.Ascending))

        ' Re-evaluates ambiguous combinations each time a control is prepared.
        UneindeutigeMK.CheckKombis()

    End Sub

    ''' <summary>
    ''' The setter pushes the mode into MaschFilter and reassigns the predicate, which makes the
    ''' view re-run the filter.
    ''' </summary>
    Public Property FilterModus() As FilterModi
        Get
            Return _FModus
        End Get
        Set(ByVal value As FilterModi)
            _FModus = value
            MaschFilter.FilterModus = _FModus
            MaschinenFilterAnwenden()
        End Set
    End Property

    Private Class KombinationenFilter

        Public Property KombiTyp As Integer

        Public Property FilterModus As FilterModi = FilterModi.Aktiv

        ''' <summary>
        ''' Rows are hidden when the item is dynamic, Entfaellt, Dienstleister or Handarbeit,
        ''' whatever the mode. Otherwise Ausgeblendet keeps rows with Anzeigen False, Aktiv keeps
        ''' rows with Anzeigen True, and any other mode keeps all rows. Wert is an Integer, and any
        ''' nonzero value counts as True on return. Example: KombiTyp 2, mode Aktiv and a visible
        ''' combination with Einsatzbereich.Id 5 give Wert -1 first, then 0, so the row is hidden.
        ''' Items that are not a MaschinenKombi return 0 and are hidden.
        ''' </summary>
        Public Function Filter(item As Object) As Boolean
            Dim Wert As Integer
            Dim DKombi = TryCast(item, MaschinenKombi)
            If DKombi IsNot Nothing Then
                If DKombi.IstDynamisch Then Return False
                If FilterModus = FilterModi.Ausgeblendet Then
                    Wert = (Not DKombi.Anzeigen)
                ElseIf FilterModus = FilterModi.Aktiv Then
                    Wert = CInt(DKombi.Anzeigen)
                Else
                    Wert = True
                End If
                If DKombi.Entfaellt OrElse DKombi.Dienstleister Then Return False
                If DKombi.Handarbeit Then Return False
                If KombiTyp <> 0 Then
                    If DKombi.Einsatzbereich.Id <> KombiTyp Then Wert = False
                End If
            End If

            Return Wert
        End Function
    End Class
    Private Class MaschinenFilter

        Public Property MaschinenTyp As Integer
        Public Property FilterModus As FilterModi = FilterModi.Aktiv
        ''' <summary>
        ''' Visibility by mode works as in KombinationenFilter. A MaschinenTyp of 0 means no type
        ''' restriction. Any machine whose Id text ends in "000000000001" is hidden in every mode
        ''' and type, and any item that is not a Maschine is hidden.
        ''' </summary>
        Public Function Filter(item As Object) As Boolean
            Dim Wert As Boolean
            Dim DKombi = TryCast(item, Maschinen.Maschine)
            If DKombi IsNot Nothing Then
                If FilterModus = FilterModi.Ausgeblendet Then
                    Wert = Not DKombi.Anzeigen

                ElseIf FilterModus = FilterModi.Aktiv Then
                    Wert = DKombi.Anzeigen
                Else
                    Wert = True
                End If
                If MaschinenTyp <> 0 Then
                    If DKombi.MaschinenTyp.Id <> MaschinenTyp Then Wert = False
                End If
                If DKombi.Id.ToString.EndsWith("000000000001") Then
                    Wert = False

                End If
            End If
            Return Wert
        End Function
    End Class
    Private Class SoloMaschinenFilter

        ''' <summary>
        ''' Keeps only ISO solo machines whose Anzeigen is True. This filter has no mode or type
        ''' settings.
        ''' </summary>
        Public Function Filter(item As Object) As Boolean
            Dim DMasch = TryCast(item, MaschinenISOsolo.MaschineISOsolo)
            Return DMasch IsNot Nothing AndAlso DMasch.Anzeigen
        End Function
    End Class


    ''' <summary>
    ''' A new predicate is assigned on each call so that the view re-filters after a filter setting
    ''' or the list changes.
    ''' </summary>
    Private Sub MaschinenFilterAnwenden()

        MaschinenView.Filter = New Predicate(Of Object)(AddressOf MaschFilter.Filter)
    End Sub

    Private Sub FiltereSoloMaschinen()

        SoloIsoMaschinenView.Filter = New Predicate(Of Object)(AddressOf SoloMachFilter.Filter)


    End Sub

    ''' <summary>
    ''' Yields every FilterModi value in the order Enum.GetValues returns them.
    ''' </summary>
    Public ReadOnly Property EnumAnzeigeFilter() As IEnumerable(Of FilterModi)
        Get
            Return [Enum].GetValues(GetType(FilterModi)).Cast(Of FilterModi)()
        End Get
    End Property


    ''' <summary>
    ''' Each list-change event re-applies the matching filter so changed items are shown or hidden
    ''' again. The changed ID is not used.
    ''' </summary>
    Private Sub MaschListe_MapObjectChanged(ID As Guid) Handles MaschListe.MapObjectChanged
        MaschinenFilterAnwenden()
    End Sub
    Private Sub KombiListe_MapObjectChanged(ID As Guid) Handles KombiListe.MapObjectChanged

        KombinationenFilterAnwenden()
    End Sub
    Private Sub SoloXmlListe_MapObjectChanged(ID As Guid) Handles SoloXmlListe.MapObjectChanged

        FiltereSoloMaschinen()
    End Sub
#Region "Maschinen"


    ''' <summary>
    ''' The WithEvents fields are what the Handles clauses above attach to. They are read from
    ''' DModell when the instance is constructed.
    ''' </summary>
    Private WithEvents KombiListe As MaschinenKombinationen = Me.DModell.Grunddaten.MaschinenKombinationen
    Private WithEvents MaschListe As Maschinen = Me.DModell.Grunddaten.Maschinen
    Private WithEvents SoloXmlListe As MaschinenISOsolo = Me.DModell.Grunddaten.MaschinenISOsolo

    Private _MaschinenTyp As Integer
    Private MaschFilter As New MaschinenFilter

    ''' <summary>
    ''' Opens the dynamic-combination editor for a new combination. It returns an existing
    ''' combination with exactly the chosen machines, or the new combination with an Id but not yet
    ''' saved, or Nothing if the user cancels.
    ''' </summary>
    Public Function GetTempKombi() As MaschinenKombi
        Return OnKombitEdit(Nothing, True, True)
    End Function


    ''' <summary>
    ''' 0 shows all machine types. Any other value must match MaschinenTyp.Id.
    ''' </summary>
    Public Property MaschinenTyp() As Integer
        Get
            Return _MaschinenTyp
        End Get
        Set(ByVal value As Integer)
            _MaschinenTyp = value
            MaschFilter.MaschinenTyp = _MaschinenTyp
            MaschinenFilterAnwenden()
        End Set
    End Property

    Private _VWModus As MaschinenModus = MaschinenModus.Maschinen

#Region "IsoSoloMaschinen"
    Private SoloMachFilter As New SoloMaschinenFilter
    ''' <summary>
    ''' The views wrap their data collections once, at construction. Einrichten changes only their
    ''' sorting, grouping and filter, never the source.
    ''' </summary>
    Public Property SoloIsoMaschinenView() As ListCollectionView = New ListCollectionView(Me.DModell.Grunddaten.MaschinenISOsolo.IsoSoloMaschinenListe.DataCollection)
    Public Property AktuelleIsoSoloMaschine As MaschinenISOsolo.MaschineISOsolo

#End Region
    Public Property IsoMachinenView() As ListCollectionView = New ListCollectionView(Me.DModell.Grunddaten.MaschinenISOxml.ISOxmlMachinenListe.DataCollection)

    Public ReadOnly Property HatISOmaschinen() As Boolean
        Get
            If Me.DModell.Grunddaten.MaschinenISOxml.ISOxmlMachinenListe.Count > 0 Then Return True
            Return False
        End Get
    End Property
    Public Property MaschinenView() As ListCollectionView = New ListCollectionView(Me.DModell.Grunddaten.Maschinen.MaschinenListe.DataCollection)
    Public Property AktuelleISOMaschein As MaschinenISOxml.MaschineISOxml

    ''' <summary>
    ''' An unknown Id returns silently. The editor receives a clone, and nothing in this method
    ''' saves it.
    ''' </summary>
    Public Sub OnIsoMaschineEdit(ByVal Id As Guid)
        AktuelleISOMaschein = Me.DModell.Grunddaten.MaschinenISOxml.ISOxmlMachinenListe(Id)
        If AktuelleISOMaschein Is Nothing Then Return
        Dim VM As New VmIsoMaschine
        VM.Daten = AktuelleISOMaschein.Clone()
        VM.ShowForm()
    End Sub

    Public Property AktuelleMaschine As Maschinen.Maschine

    ''' <summary>
    ''' When the extra info is an IsoXmlMaschine, this opens the new-machine editor prefilled from
    ''' it. Clearing ParaMeterObject afterwards makes later new machines use the default values.
    ''' </summary>
    Public Sub OnWindowBereit()


        If ParaMeterObject IsNot Nothing Then
            If TypeOf ParaMeterObject Is IsoXmlMaschine Then
                Me.OnMaschineEdit(Nothing, True)

            End If
        End If
        ParaMeterObject = Nothing
    End Sub
    ''' <summary>
    ''' The local DModell hides the inherited one, so the model is reached through Me.DModell. A
    ''' non-Nothing ParaMeterObject must be an IsoXmlMaschine, because CType casts it directly.
    ''' Without it, a new machine gets type element 1 and billing mode element 0. An existing
    ''' machine is cloned, and for example an Anschaffungspreis of 25000 turns Kostenerfassung on
    ''' while 0 leaves it as it is.
    ''' </summary>
    Public Sub OnMaschineEdit(ByVal Id As Guid, ByVal NeuAnlegen As Boolean)
        Dim DModell As New VMMaschine(Me)
        If NeuAnlegen Then
            DModell.Daten = New Maschinen.Maschine(Me.DModell.Grunddaten.Maschinen)

            If ParaMeterObject IsNot Nothing Then
                Dim X As IsoXmlMaschine = CType(ParaMeterObject, IsoXmlMaschine)

                DModell.Daten.MaschinenTyp = X.Kategorie
                DModell.Daten.Name = X.Name
                DModell.Daten.Hersteller = X.Hersteller
                DModell.Daten.Abrechnungsmodus = X.AbrechnungModus


            Else
                DModell.Daten.MaschinenTyp = Me.DModell.Stammdaten.MaschinenTyp.GetElement(1)
                DModell.Daten.Abrechnungsmodus = Me.DModell.Stammdaten.Abrechnungsmodus.GetElement(0)

            End If
        Else
            AktuelleMaschine =
                Me.DModell.Grunddaten.Maschinen.GetElement(Id)
            If AktuelleMaschine Is Nothing Then Return
            DModell.Daten = AktuelleMaschine.Clone
            If DModell.Daten.Anschaffungspreis > 0 Then
                DModell.Kostenerfassung = True
            End If
        End If
        ' Gives the data a link back to its editor view model.
        DModell.Daten.ViewModell = DModell
        Dim DWindow As New fwpMaschine With {.Owner = Me.Owner, .DataContext = DModell}
        ' Speichern runs only when the dialog returns True. On cancel the clone or new object is
        ' dropped.
        If DWindow.ShowDialog Then
            DModell.Daten.Speichern()

        End If
    End Sub

    ''' <summary>
    ''' Id is ignored when Neu is True. Existing machines are edited as a clone and saved only when
    ''' the dialog returns True.
    ''' </summary>
    Public Sub OnIsoSoloMaschineEdit(Id As Guid?, Neu As Boolean)
        Dim DModell As New VmSoloIsoMaschine
        If Neu Then
            DModell.Daten = New MaschinenISOsolo.MaschineISOsolo(Me.DModell.Grunddaten.MaschinenISOsolo)
        Else
            AktuelleIsoSoloMaschine = Me.DModell.Grunddaten.MaschinenISOsolo.IsoSoloMaschinenListe.Item(Id)
            If AktuelleIsoSoloMaschine Is Nothing Then Return
            DModell.Daten = AktuelleIsoSoloMaschine.Clone()
        End If


        Dim DWind As New fwpSoloIsoMaschine With {.DataContext = DModell, .Owner = Me.Owner}

        If DWind.ShowDialog Then
            DModell.Daten.Speichern()

        End If


    End Sub
    ''' <summary>
    ''' Deletes by setting geloescht and saving rather than calling Delete, and only after the user
    ''' confirms.
    ''' </summary>
    Public Sub OnIsoSoloMaschineDelete(Id As Guid)
        AktuelleIsoSoloMaschine = Me.DModell.Grunddaten.MaschinenISOsolo.IsoSoloMaschinenListe.Item(Id)
        If AktuelleIsoSoloMaschine Is Nothing Then Return

        If MsgBox("Löschen?", vbQuestion + vbYesNo) = vbYes Then
            AktuelleIsoSoloMaschine.geloescht = True
            AktuelleIsoSoloMaschine.Speichern()
        End If
    End Sub

    Public Sub OnMaschineDelete()
        ' Acts on the list's selection (AktuelleMaschine), like the other deletes only after the
        ' user confirms.
        If AktuelleMaschine Is Nothing Then Return
        If MsgBox("Löschen?", vbQuestion + vbYesNo) = vbYes Then
            AktuelleMaschine.Delete()
        End If
    End Sub
    Public Sub OnMaschineStill()
        ' Left empty: Maschine has no retirement flag or date of its own; its only hiding flag is
        ' geloescht, which OnMaschineDelete sets.

    End Sub

#End Region
#Region "Kombinationen"
    Public Property KombinationenView() As ListCollectionView = New ListCollectionView(Me.DModell.Grunddaten.MaschinenKombinationen.MaschinenKombiListe.DataCollection)
    ''' <summary>
    ''' KombiTyp compares against Einsatzbereich Ids, and 0 means no area filter. OnKombitEdit
    ''' leaves the Id 0 entry out of its own area list.
    ''' </summary>
    Public ReadOnly Property KombiTypListe() As Object
        Get
            Return DModell.Stammdaten.Einsatzbereich.GetList
        End Get
    End Property
    Private _KombiTyp As Integer
    Private KombiFilter As New KombinationenFilter

    Public Property KombiTyp() As Integer
        Get
            Return _KombiTyp
        End Get
        Set(ByVal value As Integer)
            _KombiTyp = value
            KombiFilter.KombiTyp = _KombiTyp
            KombinationenFilterAnwenden()
        End Set
    End Property

    ''' <summary>
    ''' Backing value for KombiFilterModus. It starts at Aktiv, matching KombiFilter's default.
    ''' </summary>
    Public Property _KombiFilterModus As FilterModi = FilterModi.Aktiv

    Public Property KombiFilterModus() As FilterModi
        Get
            Return _KombiFilterModus
        End Get
        Set(ByVal value As FilterModi)
            _KombiFilterModus = value
            KombiFilter.FilterModus = _KombiFilterModus
            KombinationenFilterAnwenden()
        End Set
    End Property


    ''' <summary>
    ''' Rechecked in Einrichten, after saving a non-dynamic combination and after deleting one.
    ''' </summary>
    Public Property UneindeutigeMK As New VmUneindeutigeAD
    Public Property AktuelleMaschKombi As MaschinenKombinationen.MaschinenKombi


    ''' <summary>
    ''' Returns the boxed False for an unknown Id. It returns Nothing on cancel and after saving a
    ''' non-dynamic combination, and a MaschinenKombi after a confirmed dynamic edit. The choice
    ''' list gets one entry per machine, seeded from that machine's Anzeigen and wired to
    ''' OnWahlÄndern.
    ''' </summary>
    Public Function OnKombitEdit(ByVal Id As Guid?,
                                 ByVal Neu As Boolean,
                                 Optional ByVal Dynamisch As Boolean = False) As Object

        Dim DModell As New VMKombiEdit
        DModell.TätigkeitView = New ListCollectionView(Me.DModell.Grunddaten.Arbeitsgaenge.TaetigkeitsListe.DataCollection)
        DModell.ArbeitenFiltern()
        For Each MA In Me.DModell.Grunddaten.Maschinen.MaschinenListe.Values
            Dim MaWa As New VMKombiEdit.VMMaschineWählen
            MaWa.Maschine = MA
            MaWa.Anzeigen = MA.Anzeigen
            AddHandler MaWa.Verändert, AddressOf DModell.OnWahlÄndern
            DModell.MaschinenWahlListe.Add(MaWa)
        Next
        For Each LI In Me.DModell.Stammdaten.Einsatzbereich.GetList
            If LI.Id = 0 Then Continue For
            DModell.BereichListe.Add(LI)
        Next
        ' A new dynamic combination starts with both IstDynamisch and geloescht True, and a new
        ' static one with both False.
        If Neu Then
            DModell.Daten = New MaschinenKombinationen.MaschinenKombi(Me.DModell.Grunddaten.MaschinenKombinationen)
            DModell.Daten.Einsatzbereich = Me.DModell.Stammdaten.Einsatzbereich.GetElement(1)
            DModell.Daten.IstDynamisch = Dynamisch
            DModell.Daten.geloescht = Dynamisch
        Else
            AktuelleMaschKombi = Me.DModell.Grunddaten.MaschinenKombinationen.GetElement(Id)
            If AktuelleMaschKombi Is Nothing Then Return False
            DModell.Daten = AktuelleMaschKombi.Clone
        End If
        DModell.Daten.ViewModell = DModell
        ' Each machine enters GewählteMaschinen once, as a clone of its first assignment. If a
        ' combination assigns machine X twice, only the first entry is copied. Assignments without
        ' a machine are flagged geloescht.
        For Each APB In DModell.Daten.MaschinenEinsatzListe
            If APB.Maschine IsNot Nothing Then
                If DModell.GewählteMaschinen.FirstOrDefault(Function(M) M.Maschine.Id = APB.Maschine.Id) Is Nothing Then

                    DModell.GewählteMaschinen.Add(APB.Clone)
                    Dim Wahl = DModell.MaschinenWahlListe.FirstOrDefault(Function(MK) MK.Maschine.Id = APB.Maschine.Id)
                    If Wahl IsNot Nothing Then
                        Wahl.Gewählt = APB.Anzeigen
                        Wahl.Anzeigen = APB.Anzeigen
                    End If
                End If
            Else
                APB.geloescht = True

            End If
        Next

        DModell.Bereich = DModell.Daten.Einsatzbereich


        Dim DBearbIst As Window
        If Dynamisch Then


            DBearbIst = New fwpDymaischeKombination
        Else
            DBearbIst = New fwpMaschinenKombi

        End If
        DBearbIst.DataContext = DModell


        If DBearbIst.ShowDialog Then


            ' Every existing assignment is first marked deleted. Each chosen entry with an Id then
            ' copies its own geloescht back to the matching assignment, so assignments the user
            ' dropped stay deleted. Chosen entries without an Id are linked and appended.
            DModell.Daten.KannDungAusbringen = False
            For Each MA In DModell.Daten.MaschinenEinsatzListe
                MA.geloescht = True
            Next

            For Each APB In DModell.GewählteMaschinen
                ' A chosen machine whose type Id is 7 sets KannDungAusbringen, which was reset to
                ' False above.
                If APB.Maschine.MaschinenTyp.Id = 7 Then
                    DModell.Daten.KannDungAusbringen = True

                End If
                If APB.Id Is Nothing Then
                    APB.Kombination = DModell.Daten
                    DModell.Daten.MaschinenEinsatzListe.Add(APB)
                Else
                    DModell.Daten.MaschinenEinsatzListe.FirstOrDefault(Function(MaKo) MaKo.Id = APB.Id).geloescht =
                        APB.geloescht

                End If

            Next
            ' Narrows all combinations to those containing every chosen machine, then returns the
            ' first with the same machine count. With A and B chosen, Durchläufe is 2, so a
            ' combination of A and B is returned while one of A, B and C is not. With nothing
            ' chosen, a stored combination with zero machines would match.
            If Dynamisch Then
                Dim GefundeneTreffer As New List(Of MaschinenKombinationen.MaschinenKombi)
                GefundeneTreffer = Me.DModell.Grunddaten.MaschinenKombinationen.MaschinenKombiListe.Values.ToList

                Dim Durchläufe As Integer = 0
                For Each APB In DModell.GewählteMaschinen
                    Durchläufe += 1
                    Dim Treffer = GefundeneTreffer.Where(Function(MK) MK.ContainsMaschine(APB.Maschine)).ToList

                    GefundeneTreffer = Treffer
                Next
                If GefundeneTreffer.Count > 0 Then
                    For Each KOmbi In GefundeneTreffer
                        If KOmbi.MaschinenAnzahl = Durchläufe Then Return KOmbi
                    Next
                End If
                ' When there is no match, the new combination only gets an Id and is returned
                ' unsaved.
                If DModell.Daten.Id Is Nothing Then
                    DModell.Daten.CreateNewId()
                End If
                Return DModell.Daten
            Else
                DModell.Daten.Speichern()
                UneindeutigeMK.CheckKombis()
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Works on AktuelleMaschKombi, which OnKombitEdit sets when an existing combination is opened.
    ''' It rechecks ambiguity after the deletion.
    ''' </summary>
    Public Sub OnKombiDelete()
        If AktuelleMaschKombi Is Nothing Then Return
        If MsgBox("Löschen?", vbQuestion + vbYesNo) = vbYes Then
            AktuelleMaschKombi.Delete()
            UneindeutigeMK.CheckKombis()
        End If
    End Sub
    ''' <summary>
    ''' A new predicate is assigned on each call so the combinations view re-filters after KombiTyp,
    ''' the mode or the list changes.
    ''' </summary>
    Private Sub KombinationenFilterAnwenden()
        KombinationenView.Filter = New Predicate(Of Object)(AddressOf KombiFilter.Filter)
    End Sub

#End Region
End Class
End Namespace
