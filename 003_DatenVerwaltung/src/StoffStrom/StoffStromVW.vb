' Builds the view model for recording material-flow bookings of the current farm. It merges the
' stored StoffStromBuchung records with mineral and farm-manure movements taken from the
' Betriebsmittel inflows and outflows into one observable list of VmStoffItem wrappers. That list
' is exposed through a ListCollectionView sorted by date. Year, display mode and farm are held in
' a private StoffBewegungsFilter whose Filter method the view calls, and each criterion setter
' reinstalls that delegate. New or edited entries pass through modal dialogs and are saved only on
' a True result, while a second region manages own materials (Eigenmaterial), whose input
' VmStoffAnlegen validates via IDataErrorInfo.
Imports Datenmodel
Imports Datenmodel.Stammdaten
Imports Datenmodel.GrundDaten.Betriebe
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Controls
Imports System.Windows.Data
Imports Datenmodel.Betriebsmittel

Namespace StoffStrom
Public Class StoffStromVW
    Inherits DatenViewMaster

    ''' <summary>
    ''' Raised by OnNeuStoff for mineral-fertilizer and farm-manure entries, which are captured
    ''' elsewhere; the argument is a ModulModus value chosen by the booking area.
    ''' </summary>
    Public Event ZeigeErfassung(Modul As Integer)

    Private _Modus As ErfassungsModus = ErfassungsModus.Zugang
    Public Property Modus As ErfassungsModus
        Get
            Return _Modus
        End Get
        Set(value As ErfassungsModus)
            _Modus = value
            OnPropertyChanged("Modus")
        End Set
    End Property

    ''' <summary>
    ''' Order matters here: BuchungsListe must exist before the view is built over it, and
    ''' StoffFilter must exist before the AktuellesJahr setter at the end writes into it and
    ''' installs the filter.
    ''' </summary>
    Public Sub New()
        _StoffStromListe = DModell.Grunddaten.StoffStromBuchungen
        BuchungsListe = New ObservableCollection(Of VmStoffItem)
        BuchungsView = New ListCollectionView(BuchungsListe)

        Dim ZZahl As Integer

        StoffFilter = New StoffBewegungsFilter

        JahresListe = New List(Of Integer)

        MatFiler = New EigenMaterialFilter
        EigenMaterialView = New ListCollectionView(DModell.Grunddaten.StoffStromEigenmaterial.MaterialListe.DataCollection)

        ' Assigning the WithEvents field hooks CollectionChanged, so later additions and removals
        ' in the stored bookings are mirrored into BuchungsListe.
        _StoffBuchungsListe = DModell.Grunddaten.StoffStromBuchungen.BuchungsListe.DataCollection
        For Each STB As Datenmodel.GrundDaten.StoffStromBuchungen.StoffStromBuchung In _StoffBuchungsListe
            BuchungsListe.Add(New VmStoffItem With {.Daten = STB})
        Next

        ' Offers the current year and the three before it, e.g. for Now.Year = Y the list is Y-3,
        ' Y-2, Y-1, Y.
        For ZZahl = (Now.Year - 3) To Now.Year
            JahresListe.Add(ZZahl)
        Next

        ' Selects displayable movements where the current farm is receiver or supplier, dated
        ' after Now.Year - 4 (the same four years as JahresListe), whose Mittel is mineral or farm
        ' manure. They are loaded once here and not mirrored afterwards.
        Dim QListe = From Z As Datenmodel.Betriebsmittel.ZuAbgaengeMengen.ZuAbgangMenge In DModell.Betriebsmittel.ZuAbGaenge.BewegungsListe.Values
                     Where Z.Anzeigen _
                        AndAlso (Z.Aufnehmer Is DModell.AktuellerBetrieb OrElse Z.Lieferant Is DModell.AktuellerBetrieb) _
                        AndAlso Z.Datum.Year > (Now.Year - 4) _
                        AndAlso (TypeOf (Z.Mittel) Is MineralDuenger OrElse TypeOf (Z.Mittel) Is WirtschaftsDuenger)


        For Each Z In QListe

            ' Simulated farm-manure movements are skipped. All other selected movements are
            ' wrapped via ZuAbgang, so these wrappers carry no Daten.
            Dim WD = TryCast(Z, Datenmodel.Betriebsmittel.WDZuAbgaengeMengen.WdZuAbgangMenge)

            If WD IsNot Nothing AndAlso WD.Simuliert Then Continue For
            BuchungsListe.Add(New VmStoffItem With {.ZuAbgang = Z})


        Next

        ' Sorting by "Datum" and the filter's year test both rely on VmStoffItem exposing Datum
        ' for both kinds of wrapper.
        BuchungsView.SortDescriptions.Add(New SortDescription("Datum", ListSortDirection.Ascending))
        ' Setting the year last stores it in StoffFilter and installs the filter delegate for the
        ' first time.
        AktuellesJahr = Now.Year

    End Sub

    ''' <summary>
    ''' Hosts the control in a modal container window owned by the main window. ShowDialog blocks
    ''' until that window closes.
    ''' </summary>
    Public Overrides Sub Show()
        MyBase.Show()

        Dim cWin As New fwpContainerWindow
        cWin.Owner = DModell.MainWindow
        cWin.Title = "Datenerfassung Stoffstrombilanz"
        Owner = cWin
        cWin.ChildContainer.Children.Add(GetControl)
        cWin.ShowDialog()
    End Sub
    Public Overrides Function GetControl() As UserControl
        ' The farm is captured when the control is built. A later change of the current farm is
        ' not seen by the filter until GetControl runs again.
        StoffFilter.Betrieb = DModell.AktuellerBetrieb

        FiltereStoff()

        Return New ucStoffStrom With {.DataContext = Me}
    End Function

#Region "Verwaltung Hauptstoffliste"

    Private WithEvents _StoffStromListe As Datenmodel.GrundDaten.StoffStromBuchungen

    Public ReadOnly Property BiogasErfassug As Boolean
        Get
            ' With the null-conditional chain, a missing farm or type yields Nothing instead of a
            ' comparison result, which If treats as False.
            If (DModell.AktuellerBetrieb?.BetriebsTyp?.Id = 10) Then Return True

            If DModell?.AktuelleSettings?.BioGas Then Return True
            Return False

        End Get
    End Property

    ''' <summary>
    ''' Any object change reported by the booking container reapplies the filter, so changed dates,
    ''' areas or deletion flags are re-evaluated.
    ''' </summary>
    Private Sub _StoffListe_MapObjectChanged(ID As Guid) Handles _StoffStromListe.MapObjectChanged
        FiltereStoff()
    End Sub

    '########## neu dabei
    Private WithEvents _StoffBuchungsListe As ObservableCollection(Of Datenmodel.GrundDaten.StoffStromBuchungen.StoffStromBuchung)

    ''' <summary>
    ''' Only Add and Remove actions are handled. Removal finds the wrapper by reference identity of
    ''' Daten; if none matches, Remove receives Nothing and the list stays unchanged.
    ''' </summary>
    Private Sub _StoffBuchungsListe_CollectionChanged(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs) Handles _StoffBuchungsListe.CollectionChanged
        If e.Action = Specialized.NotifyCollectionChangedAction.Remove Then
            For Each SB In e.OldItems
                BuchungsListe.Remove(BuchungsListe.FirstOrDefault(Function(SB1) SB1.Daten Is SB))
            Next
        ElseIf e.Action = Specialized.NotifyCollectionChangedAction.Add Then
            For Each SB In e.NewItems
                BuchungsListe.Add(New VmStoffItem With {.Daten = SB})
            Next
        End If
    End Sub
    '########## neu dabei

    Private StoffFilter As StoffBewegungsFilter

    Private _AnzeigeFilter As AufAbnahmeModi
    Public Property AnzeigeFilter As AufAbnahmeModi
        Get
            Return _AnzeigeFilter
        End Get
        Set(value As AufAbnahmeModi)
            _AnzeigeFilter = value
            ' The mode is pushed into the filter object first, because FiltereStoff only
            ' reinstalls the delegate and the delegate reads these fields.
            StoffFilter.FilterModus = value
            FiltereStoff()
        End Set
    End Property

    Public Property BuchungsListe As ObservableCollection(Of VmStoffItem)
    Public Property BuchungsView As ListCollectionView

    Private _AktuellesJahr As Integer
    Public Property AktuellesJahr As Integer
        Get
            Return _AktuellesJahr
        End Get
        Set(value As Integer)
            _AktuellesJahr = value
            StoffFilter.Jahr = value
            FiltereStoff()
            OnPropertyChanged("AktuellesJahr")
        End Set
    End Property

    ''' <summary>
    ''' Assigning Filter makes the ListCollectionView re-run the predicate over all items. This is
    ''' how changed StoffFilter fields take effect, even though the same method is assigned again.
    ''' </summary>
    Private Sub FiltereStoff()
        BuchungsView.Filter = AddressOf StoffFilter.Filter
    End Sub

    Public Property JahresListe As List(Of Integer)
    Public Property StoffListe As List(Of Object)

    Public Property AktuelleStoffBewegung As VmStoffItem

    ''' <summary>
    ''' Bookings whose area number is above 200 are outflows (Abgabe), matching the filter where
    ''' Zugänge means below 200 and Abgänge means above 200. For example, Art 205 gives Abgabe =
    ''' True, while Art 150 stays an inflow.
    ''' </summary>
    Public Sub OnNeuStoff(Art As AufAbnahmeModi)
        Select Case Art
            Case AufAbnahmeModi.ZuMineralDünger
                RaiseEvent ZeigeErfassung(ModulModus.Mineraldünger)
            Case AufAbnahmeModi.ZuWirtDünger, AufAbnahmeModi.AbWirtDünger
                ' Farm-manure entries additionally require the WDüVO configuration flag; without
                ' it only an information message is shown.
                If DModell.ProgrammConfig.WDüVO Then
                    RaiseEvent ZeigeErfassung(ModulModus.Wirtschaftsdünger)
                Else
                    MsgBox("Um diese Funktion nutzen zu können, wird das Modul 'Wirtschaftsdünger' benötigt!" & vbNewLine & vbNewLine &
                                "Wir beraten Sie gerne!" & vbNewLine & vbNewLine & "Tel.: 01234 567890", MsgBoxStyle.Information, "ProFlura")
                End If
            Case Else
                Dim St As New Datenmodel.GrundDaten.StoffStromBuchungen.StoffStromBuchung(DModell.Grunddaten.StoffStromBuchungen)
                St.Bereich = Art
                If Art > 200 Then St.Abgabe = True
                St.Datum = Now.Date
                St.DosierEH = DModell.Stammdaten.DosierEH.getEinheit(22)
                St.Betrieb = DModell.AktuellerBetrieb
                StoffEdit(St)
        End Select
    End Sub

    ''' <summary>
    ''' Wrappers built from Betriebsmittel movements cannot be edited here. Stored bookings are
    ''' edited through the object returned by Clone.
    ''' </summary>
    Public Sub OnStoffEdit(item As VmStoffItem)
        AktuelleStoffBewegung = item

        If AktuelleStoffBewegung.ZuAbgang IsNot Nothing Then
            MsgBox("Eintrag wird über Betriebsmittel bearbeitet", MsgBoxStyle.Information, "ProFlura")
            Return
        End If


        StoffEdit(AktuelleStoffBewegung.Daten.Clone(Nothing))

    End Sub

    Private _ExcelAusgabe As ImExport.ExportExcel.ExportToExcel

    Public Sub OnDruck()
        ' Created lazily on the first print and reused afterwards. Of the view's criteria, only
        ' the selected year is passed.
        If _ExcelAusgabe Is Nothing Then _ExcelAusgabe = New ImExport.ExportExcel.ExportToExcel
        _ExcelAusgabe.Exportieren(ImExport.ExportExcel.ExportModus.StoffStromListe, ImExport.ExportExcel.ExportUmfang.Detailiert, AktuellesJahr, Nothing)
    End Sub

    ''' <summary>
    ''' Links data and view model both ways before opening the dialog. ShowDialog returns Boolean?,
    ''' and only True leads to Speichern with the flags given here.
    ''' </summary>
    Private Sub StoffEdit(S As Datenmodel.GrundDaten.StoffStromBuchungen.StoffStromBuchung)
        Dim VmStoff As New VmStoffZuAbgang With {.Parent = Me, .Daten = S}
        VmStoff.Daten.ViewModell = VmStoff
        Dim Edit As New fwpStoffZuAbgang With {.DataContext = VmStoff}
        If Edit.ShowDialog() Then
            VmStoff.Daten.Speichern(True, True, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Requires a wrapper with Daten, so movement-based entries return without a prompt. After
    ''' confirmation the data object is deleted and its wrapper is removed from the list explicitly.
    ''' </summary>
    Public Sub OnSoffDelete(item As VmStoffItem)
        AktuelleStoffBewegung = item
        If AktuelleStoffBewegung Is Nothing OrElse AktuelleStoffBewegung.Daten Is Nothing Then Return
        If Prüfen.Rückfrage(Nothing, "") Then
            AktuelleStoffBewegung.Daten.Delete()
            BuchungsListe.Remove(AktuelleStoffBewegung)
        End If
    End Sub

#End Region

#Region "Verwaltung Eigenmaterial"


    ''' <summary>
    ''' When Neu is False, Id must have a value because Id.Value is read. An Id unknown to the
    ''' container ends the method without opening a dialog.
    ''' </summary>
    Public Sub OnEigenmaerial(Id As Guid?, Neu As Boolean)
        Dim VM As New VmStoffAnlegen


        If Neu Then
            VM.Daten = New Datenmodel.GrundDaten.StoffStromEigenmaterialien.StoffStromEingenmaterial(DModell.Grunddaten.StoffStromEigenmaterial)
        Else
            AktuellesFuttermittel = DModell.Grunddaten.StoffStromEigenmaterial.GetElement(Id.Value)
            If AktuellesFuttermittel Is Nothing Then Return
            VM.Daten = AktuellesFuttermittel.Clone(Nothing)
        End If

        VM.Daten.ViewModell = VM

        Dim MatEdit As New fwpStoffEdit With {.DataContext = VM}
        ' Saving happens only when the dialog returns True; otherwise the edited object is
        ' discarded.
        If MatEdit.ShowDialog Then VM.Daten.Speichern(True, True, Nothing)
    End Sub

    Private MatFiler As EigenMaterialFilter
    ''' <summary>
    ''' Follows the same pattern as the booking filter: store the mode in MatFiler, then reassign
    ''' the delegate so the material view refreshes.
    ''' </summary>
    Public Property FuttermittelFiltermodus As FilterModi
        Get
            Return _FuttermittelFiltermodus
        End Get
        Set(value As FilterModi)
            _FuttermittelFiltermodus = value
            MatFiler.FilterModus = value
            EigenMaterialView.Filter = AddressOf MatFiler.Filter
        End Set
    End Property
    Private _FuttermittelFiltermodus As FilterModi

    Public Property AktuellesFuttermittel As Datenmodel.GrundDaten.StoffStromEigenmaterialien.StoffStromEingenmaterial

    Public Property EigenMaterialView As ListCollectionView

    ''' <summary>
    ''' Resets the mode to Aktiv on every call. Clearing the sort descriptions first keeps repeated
    ''' calls from stacking duplicate Name sorts.
    ''' </summary>
    Public Function GetMaterialVerwaltung() As UserControl
        FuttermittelFiltermodus = FilterModi.Aktiv
        EigenMaterialView.SortDescriptions.Clear()

        EigenMaterialView.SortDescriptions.Add(New SortDescription("Name", ListSortDirection.Ascending))
        Return New ucStoffstromEigenmaterial With {.DataContext = Me}
    End Function

#End Region

#Region "Filter"
    ''' <summary>
    ''' Only VmStoffItem entries can pass. Stored bookings are rejected if they are deleted or
    ''' belong to another farm (reference comparison); movement wrappers skip this check because
    ''' their query already restricted the farm. A matching year is then required. For example, with
    ''' mode Zugänge an item with Bereich 150 in the selected year is shown, while Bereich exactly
    ''' 200 never passes Zugänge or Abgänge; any other mode demands an exact area match.
    ''' </summary>
    Private Class StoffBewegungsFilter
        Public Jahr As Integer
        Public FilterModus As AufAbnahmeModi = AufAbnahmeModi.Alle
        Public Betrieb As Betrieb

        Public Function Filter(item As Object) As Boolean
            Dim SB = TryCast(item, VmStoffItem)

            If SB IsNot Nothing Then

                If SB.Daten IsNot Nothing Then
                    If SB.Daten.geloescht Then Return False
                    If SB.Daten.Betrieb IsNot Betrieb Then Return False
                End If

                If SB.Datum.Year = Jahr Then
                    If FilterModus = AufAbnahmeModi.Alle Then
                        Return True
                    ElseIf FilterModus = AufAbnahmeModi.Zugänge Then
                        Return SB.Bereich < 200
                    ElseIf FilterModus = AufAbnahmeModi.Abgänge Then
                        Return SB.Bereich > 200
                    Else
                        Return SB.Bereich = FilterModus
                    End If
                End If
            End If

            Return False
        End Function

    End Class

    ''' <summary>
    ''' Alle passes every material and Aktiv passes those with Anzeigen set. Any other mode passes
    ''' only deleted materials.
    ''' </summary>
    Private Class EigenMaterialFilter
        Public FilterModus As FilterModi
        Public Function Filter(item As Object) As Boolean
            Dim EM = TryCast(item, Datenmodel.GrundDaten.StoffStromEigenmaterialien.StoffStromEingenmaterial)

            If EM IsNot Nothing Then
                If FilterModus = FilterModi.Alle Then
                    Return True
                ElseIf FilterModus = FilterModi.Aktiv Then
                    Return EM.Anzeigen
                Else
                    Return EM.geloescht
                End If

            End If

            Return False
        End Function

    End Class
#End Region

End Class


''' <summary>
''' Each of the N, P and K fields counts as valid as soon as one of the other two holds a positive
''' value; otherwise its own WertCheck decides. For example, with N=0, P=2 and K=0, bN and bK become
''' True without a check and bP depends on WertCheck of P. Daten must be assigned before the dialog
''' binds, since every check reads it.
''' </summary>
Public Class VmStoffAnlegen
    Inherits ViewModellMaster
    Implements IDataErrorInfo

    Public Sub New()


    End Sub

    Private _Daten As Datenmodel.GrundDaten.StoffStromEigenmaterialien.StoffStromEingenmaterial
    Public Property Daten As Datenmodel.GrundDaten.StoffStromEigenmaterialien.StoffStromEingenmaterial
        Get
            Return _Daten
        End Get
        Set(value As Datenmodel.GrundDaten.StoffStromEigenmaterialien.StoffStromEingenmaterial)
            ' The value must not be Nothing, because its contents are read immediately. The flags
            ' are seeded from the stored contents, so an existing material with only P set already
            ' satisfies the N and K checks.
            _Daten = value
            hatWertN = _Daten.NGehalt > 0
            hatWertP = _Daten.PGehalt > 0
            hatWertK = _Daten.KGehalt > 0
        End Set
    End Property

    ''' <summary>
    ''' Mg and Ca are not checked and do not affect DatenOK. Raising the DatenOK change after every
    ''' check keeps the dialog's overall state in step with field validation.
    ''' </summary>
    Public Function ItemCheck(columnName As String) As String
        Dim Fehler As String = ""

        Select Case columnName
            Case "Name" : bName = Prüfen.WertCheck(Daten.Name, Fehler, 3, False, False, Nothing, 0, False)
            Case "NGehalt" : bN = hatWertP Or hatWertK OrElse Prüfen.WertCheck(Daten.NGehalt, Fehler, 0, True, False, Nothing, 0, False)
            Case "PGehalt" : bP = hatWertN Or hatWertK OrElse Prüfen.WertCheck(Daten.PGehalt, Fehler, 0, True, False, Nothing, 0, False)
            Case "KGehalt" : bK = hatWertP Or hatWertN OrElse Prüfen.WertCheck(Daten.KGehalt, Fehler, 0, True, False, Nothing, 0, False)
            Case "MgGehalt"
            Case "CaGehalt"
            Case "TSGehalt" : bTS = Prüfen.WertCheck(Daten.TSGehalt, Fehler, 0, True, False, Nothing, 0, False)
        End Select
        OnPropertyChanged("DatenOK")
        Return Fehler
    End Function

    Public Property NGehalt As String
        Get
            Return Daten.NGehalt
        End Get
        Set(value As String)
            ' Empty input is stored as 0, and the flag is set only for numeric values above 0.
            ' Raising change notifications for the other two fields makes WPF query their errors
            ' again, so entering N=5 clears errors shown on P and K.
            Daten.NGehalt = If(String.IsNullOrEmpty(value), 0, value)
            hatWertN = (IsNumeric(value) AndAlso value > 0)

            OnPropertyChanged("PGehalt")
            OnPropertyChanged("KGehalt")
        End Set
    End Property

    Public Property PGehalt As String
        Get
            Return Daten.PGehalt
        End Get
        Set(value As String)
            Daten.PGehalt = If(String.IsNullOrEmpty(value), 0, value)
            hatWertP = (IsNumeric(value) AndAlso value > 0)

            OnPropertyChanged("NGehalt")
            OnPropertyChanged("KGehalt")
        End Set
    End Property

    Public Property KGehalt As String
        Get
            Return Daten.KGehalt
        End Get
        Set(value As String)
            Daten.KGehalt = If(String.IsNullOrEmpty(value), 0, value)
            hatWertK = (IsNumeric(value) AndAlso value > 0)

            OnPropertyChanged("PGehalt")
            OnPropertyChanged("NGehalt")
        End Set
    End Property

    Private bN As Boolean, bP As Boolean, bK As Boolean, bMg As Boolean, bCa As Boolean, bTS As Boolean, _
                bName As Boolean

    ''' <summary>
    ''' Declared without a type, so these are Object values holding Booleans, and the Or in
    ''' ItemCheck is evaluated late-bound.
    ''' </summary>
    Private hatWertN, hatWertP, hatWertK

    Public ReadOnly Property DatenOK As Boolean
        Get
            ' The flags start False and are set only when the corresponding column is queried, so
            ' DatenOK stays False until all five have been checked and passed.
            Return bN And bP And bK And bTS And bName
        End Get
    End Property

    Public ReadOnly Property Item(columnName As String) As String Implements IDataErrorInfo.Item
        Get
            Return ItemCheck(columnName)
        End Get
    End Property

    Public ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
        Get
            ' Always empty; per-field messages come only through Item.
            Return ""
        End Get
    End Property
End Class

End Namespace
