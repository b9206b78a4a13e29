' Serves as the view model for editing one machine record, its current-year cost entry and its
' spray nozzles. Daten must be assigned first, because its setter builds the filtered, name-sorted
' nozzle view and finds or creates the cost entry that Kosten and VariableKosten read and write. A
' calculator derives yearly fixed costs from the machine's purchase data and fills a table of cost
' per unit for fixed usage amounts, plus one bold row for an amount the user enters.
' Kosteneintragen copies that row's value into Kosten. Validation flags set by the IDataErrorInfo
' indexer and by ItemCheck combine into DatenOK, DüseOK and Rechenbar.
Imports System.ComponentModel
Imports System.Windows
Imports DatenVerwaltung.ArtikelVerwaltung
Imports DatenVerwaltung.KulturVerwaltung
Imports System.Windows.Data
Imports DatenVerwaltung.GrundDaten
Imports DatenVerwaltung.SortimentVerwaltung
Imports DatenVerwaltung.ViewModell
Imports Datenmodel
Imports Datenmodel.DatenElemetMaster
Imports DatenVerwaltung.Stammdaten
Imports DatenVerwaltung.LagerVerwaltung

Namespace MaschinenVerwaltung
    Public Class VMMaschine
        Inherits ViewModellMaster
        Implements IDataErrorInfo
        ''' <summary>
        ''' One filter instance is reused for every nozzle view this view model creates, both in
        ''' FiltereDüsen and when OnDüseEdit creates a new list.
        ''' </summary>
        Dim DüFilter As New DüsenFilter
        Dim Parent As MaschinenVW
        Private _Kostenerfassung As Boolean
        Property Kostenerfassung As Boolean
            Set(value As Boolean)
                _Kostenerfassung = value
                OnPropertyChanged("Kostenerfassung")
            End Set
            Get
                Return _Kostenerfassung
            End Get
        End Property
        ''' <summary>
        ''' Both lists come from the shared DModell; WithEvents lets the handlers below react to
        ''' their MapObjectChanged events.
        ''' </summary>
        Private WithEvents MaschListe As Datenmodel.GrundDaten.Maschinen = DModell.Grunddaten.Maschinen

        Private WithEvents DüseListe As Datenmodel.GrundDaten.SpritzDuesen = DModell.Grunddaten.SpritzDuesen

        ''' <summary>
        ''' EinsatzView already exists here because property initializers run before the constructor
        ''' body, and EinsatzListe is declared ahead of it. Sorting by Umfang places the bold
        ''' reference row among the fixed amounts.
        ''' </summary>
        Public Sub New(p As MaschinenVW)
            Parent = p
            EinsatzView.SortDescriptions.Add(New SortDescription("Umfang", System.ComponentModel.ListSortDirection.Ascending))
        End Sub

        Private _Daten As Datenmodel.GrundDaten.Maschinen.Maschine
        Property Daten As Datenmodel.GrundDaten.Maschinen.Maschine
            Set(value As Datenmodel.GrundDaten.Maschinen.Maschine)
                _Daten = value
                ' This reads through the Daten getter, so _Daten must be set first. A machine
                ' without a nozzle list gets no view here; OnDüseEdit builds one when its first
                ' nozzle is saved.
                If Not Daten.DuesenListe Is Nothing Then
                    DüsenView = New ListCollectionView(Daten.DuesenListe)
                    FiltereDüsen()
                    DüsenView.SortDescriptions.Add(New SortDescription("Name", System.ComponentModel.ListSortDirection.Ascending))
                End If
                ' A machine without Id is not searched for an existing entry; one with Id takes
                ' its entry for DModell.AktuellesJahr.
                If Not _Daten.Id Is Nothing Then
                    JahresKosten = _Daten.JahresKostenListe.FirstOrDefault(Function(JK) JK.Jahr = DModell.AktuellesJahr AndAlso JK.Maschine.Id = _Daten.Id)
                End If
                ' When no entry matches, a new one for the current year is created and attached to
                ' the machine's list right away, so Kosten and VariableKosten have an object to
                ' write to.
                If JahresKosten Is Nothing Then
                    JahresKosten = New Datenmodel.GrundDaten.JahreskostenMaschinen.JahreskostenMaschine(DModell.Grunddaten.JahreskostenMaschinen)
                    JahresKosten.Jahr = DModell.AktuellesJahr
                    JahresKosten.Maschine = _Daten
                    _Daten.JahresKostenListe.Add(JahresKosten)
                End If
            End Set
            Get
                Return _Daten
            End Get
        End Property
        Property JahresKosten As Datenmodel.GrundDaten.JahreskostenMaschinen.JahreskostenMaschine
        ''' <summary>
        ''' Assigning Filter makes the ListCollectionView refresh, so calling this again
        ''' re-evaluates Anzeigen for every nozzle. It does nothing before a view exists.
        ''' </summary>
        Private Sub FiltereDüsen()
            If Not DüsenView Is Nothing Then
                DüsenView.Filter = AddressOf DüFilter.Filter
            End If
        End Sub

        Property EinsatzListe As System.Collections.ObjectModel.ObservableCollection(Of EinsatzItem) = New System.Collections.ObjectModel.ObservableCollection(Of EinsatzItem)
        Property EinsatzView As ListCollectionView = New ListCollectionView(EinsatzListe)
        Private _Umfang As Nullable(Of Integer)
        Property Umfang As Nullable(Of Integer)
            Set(value As Nullable(Of Integer))
                _Umfang = value
                ' Each new value replaces the previous reference row instead of adding another.
                ' For example, with Festkosten 6800 and VariableKosten 12, Umfang 40 gives 6800 /
                ' 40 + 12 = 182.00 per billing unit, shown bold.
                If Umfang.HasValue Then
                    If Not RefUmfang Is Nothing Then
                        EinsatzListe.Remove(RefUmfang)
                    End If
                    RefUmfang = New EinsatzItem With {.Umfang = Umfang.Value, .Kosten = Math.Round(Festkosten / Umfang.Value + VariableKosten, 2),
                        .FontW = FontWeights.Bold, .FlächeEH = Daten.Abrechnungsmodus.Name, .KostenEH = "€/" & Daten.Abrechnungsmodus.Name}
                    EinsatzListe.Add(RefUmfang)
                Else
                    ' Clearing the amount removes the reference row and forgets it, which
                    ' Kosteneintragen relies on.
                    If Not RefUmfang Is Nothing Then
                        EinsatzListe.Remove(RefUmfang)
                    End If
                    RefUmfang = Nothing
                End If
                OnPropertyChanged("Umfang")
            End Set
            Get
                Return _Umfang
            End Get
        End Property
        ''' <summary>
        ''' Holds the bold row currently in EinsatzListe so the Umfang setter can remove it.
        ''' Rechenbar clears the list without resetting this field, so that Remove may then find
        ''' nothing.
        ''' </summary>
        Private RefUmfang As EinsatzItem
        Property DüsenView As ListCollectionView

        Property Abrechnungsmodus As Datenmodel.Stammdaten.StammdatenMaster.StammdatenElement
            Set(value As Datenmodel.Stammdaten.StammdatenMaster.StammdatenElement)
                ' Writes straight into the machine and raises AbrechnungsEH so the displayed unit
                ' text follows the new mode.
                Daten.Abrechnungsmodus = value
                OnPropertyChanged("AbrechnungsEH")
            End Set
            Get
                Return Daten.Abrechnungsmodus
            End Get

        End Property
        ''' <summary>
        ''' The setter discards values; the getter reads the name of the machine's billing mode.
        ''' </summary>
        Property AbrechnungsEH As String
            Set(value As String)

            End Set
            Get
                Return Daten.Abrechnungsmodus.Name
            End Get
        End Property
        Property MaschinenTyp As Datenmodel.Stammdaten.StammdatenMaster.StammdatenElement
            Set(value As Datenmodel.Stammdaten.StammdatenMaster.StammdatenElement)
                Daten.MaschinenTyp = value
                OnPropertyChanged("MaschinenTyp")
            End Set
            Get
                Return Daten.MaschinenTyp
            End Get
        End Property
        ReadOnly Property TypListe As List(Of Datenmodel.Stammdaten.StammdatenMaster.StammdatenElement)
            Get
                ' Built once per view model from the machine type master data, skipping entries
                ' with Id 0 or below. Later changes to that master data are not picked up.
                If _TypeListe Is Nothing Then
                    _TypeListe = New List(Of Datenmodel.Stammdaten.StammdatenMaster.StammdatenElement)
                    For Each it In DModell.Stammdaten.MaschinenTyp.GetList
                        If it.Id > 0 Then
                            _TypeListe.Add(it)
                        End If
                    Next
                End If
                Return _TypeListe
            End Get

        End Property
        Private _TypeListe As List(Of Datenmodel.Stammdaten.StammdatenMaster.StammdatenElement)
        Property Kosten As Double
            Set(value As Double)
                ' Stored on the current-year cost entry, not on the machine, so Daten must have
                ' been assigned before this is used.
                JahresKosten.KostenEH = value
                OnPropertyChanged("Kosten")
            End Set
            Get
                Return JahresKosten.KostenEH
            End Get
        End Property
        ''' <summary>
        ''' The setter raises no change notification; RechnerZeigen raises it when the calculator
        ''' opens.
        ''' </summary>
        Property VariableKosten As Double
            Set(value As Double)
                JahresKosten.VariableKosten = value
            End Set
            Get
                Return JahresKosten.VariableKosten
            End Get
        End Property
        Private _RechnerZeigen As Boolean
        Property RechnerZeigen As Boolean
            Set(value As Boolean)
                _RechnerZeigen = value
                ' Raising Festkosten and VariableKosten on opening makes the calculator's bindings
                ' read fresh values from the current machine data.
                If value Then
                    OnPropertyChanged("Festkosten")
                    OnPropertyChanged("VariableKosten")

                End If
            End Set
            Get
                Return _RechnerZeigen
            End Get
        End Property
        ''' <summary>
        ''' Takes over the bold row's value as the machine cost, then clears the entered amount and
        ''' hides the calculator. If no amount was entered, RefUmfang is Nothing, reading it throws,
        ''' the exception is caught and nothing changes.
        ''' </summary>
        Sub Kosteneintragen()
            Try
                Kosten = RefUmfang.Kosten
                OnPropertyChanged("Kosten")
                ' Nothing leaves the Nullable(Of Integer) without a value, so the setter's else
                ' branch removes the reference row.
                Umfang = Nothing
                OnPropertyChanged("Umfang")
                RechnerZeigen = False
                OnPropertyChanged("RechnerZeigen")

            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' The nozzle selected in the list, or, during OnDüseEdit, the working copy the dialog
        ''' edits. ItemCheck validates Fabrikat and NennWeite from it.
        ''' </summary>
        Property AktuelleDüse As Datenmodel.GrundDaten.SpritzDuesen.SpritzDuese
        Sub OnDüseDelete()
            ' Like OnDüseEdit this changes only the machine copy's nozzle list; the machine's OK
            ' saves it. Setting the filter again hides the nozzle.
            If AktuelleDüse Is Nothing Then Return
            AktuelleDüse.geloescht = True
            FiltereDüsen()
        End Sub
        ''' <summary>
        ''' Edits happen on a new nozzle or on a clone, so cancelling leaves the list untouched. The
        ''' dialog binds to this view model and reaches the working copy through AktuelleDüse, which
        ''' keeps pointing at the copy after the dialog closes.
        ''' </summary>
        Sub OnDüseEdit(Neu As Boolean)
            Dim apm As Datenmodel.GrundDaten.SpritzDuesen.SpritzDuese
            If Neu Then
                apm = New Datenmodel.GrundDaten.SpritzDuesen.SpritzDuese(DModell.Grunddaten.SpritzDuesen)
                apm.Maschine = Daten
            Else
                apm = AktuelleDüse.Clone(Nothing)
            End If
            Dim eView As New fwpDuesen
            eView.DataContext = Me
            AktuelleDüse = apm
            AktuelleDüse.ViewModell = Me
            If eView.ShowDialog Then
                ' A saved clone replaces its original, found by Id; First throws if no nozzle in
                ' the list has that Id.
                If Not apm.Id Is Nothing Then
                    Daten.DuesenListe.Remove(Daten.DuesenListe.First(Function(D) D.Id = apm.Id))
                End If
                ' For a machine without a list, the first nozzle gets a new collection and view,
                ' and DüsenView is announced so bound controls switch to it.
                If Daten.DuesenListe Is Nothing Then
                    Daten.DuesenListe = New System.Collections.ObjectModel.ObservableCollection(Of Datenmodel.GrundDaten.SpritzDuesen.SpritzDuese)
                    DüsenView = New ListCollectionView(Daten.DuesenListe)
                    DüsenView.Filter = AddressOf DüFilter.Filter
                    DüsenView.SortDescriptions.Add(New SortDescription("Name", System.ComponentModel.ListSortDirection.Ascending))
                    OnPropertyChanged("DüsenView")

                End If
                Daten.DuesenListe.Add(apm)
                ' When the saved nozzle is marked Standard, the first other nozzle found with
                ' Standard loses the flag. It is removed and re-added so the collection raises
                ' change notifications for it. Exit For is required because the collection was
                ' modified, and continuing the For Each would throw.
                If apm.Standard Then
                    For Each Du In Daten.DuesenListe
                        If Du.Standard Then
                            If Not Du Is apm Then
                                Daten.DuesenListe.Remove(Du)
                                Du.Standard = False
                                Daten.DuesenListe.Add(Du)
                                Exit For

                            End If
                        End If
                    Next
                End If
            End If
        End Sub
        Property AbdriftListe As List(Of Integer) = New List(Of Integer) From {0, 50, 75, 90}
        ''' <summary>
        ''' Each flag holds the last WertCheck result for one field. It is set only when that column
        ''' is validated through ItemCheck or the Item indexer, and it starts False, so the OK
        ''' properties stay False until every needed field has been checked.
        ''' </summary>
        Dim bName As Boolean, bApreis As Boolean, bNutz As Boolean, bZins As Boolean, bRest As Boolean, bUnter As Boolean
        Dim bVarKo As Boolean, bMaKo As Boolean, bDüName As Boolean, bDüTyp As Boolean
        ReadOnly Property DatenOK As Object
            Get
                ' With Kostenerfassung, the cost inputs must also be valid. Evaluating Rechenbar
                ' here also rebuilds the cost table.
                If Kostenerfassung Then
                    Return Rechenbar And bName And bMaKo
                Else
                    Return bName And bMaKo
                End If

            End Get
        End Property
        ReadOnly Property DüseOK As Boolean
            Get
                Return bDüName And bDüTyp
            End Get
        End Property
        ReadOnly Property Rechenbar As Boolean
            Get
                ' Assigning to the property name sets the return value. When all six cost inputs
                ' are valid, the getter refills EinsatzListe with seven amounts; for example,
                ' Festkosten 6800 and VariableKosten 12 give 6800 / 100 + 12 = 80.00 for 100
                ' units. The refill also drops any bold reference row.
                Rechenbar = bApreis And bNutz And bZins And bRest And bUnter And bVarKo
                If Rechenbar Then
                    EinsatzListe.Clear()
                    For Each v In {10, 20, 50, 100, 200, 500, 1000}
                        EinsatzListe.Add(New EinsatzItem With {.Umfang = v, .Kosten = Math.Round(Festkosten / v + VariableKosten, 2),
                                .FlächeEH = Daten.Abrechnungsmodus.Name, .KostenEH = "€/" & Daten.Abrechnungsmodus.Name})
                    Next

                End If
            End Get
        End Property
        ReadOnly Property Festkosten As Double
            Get
                ' If any of the five inputs is zero or below, the result is 0 instead of a partial
                ' sum. For example, price 50000, residual value 5000, 10 years, 4 % and housing
                ' 300 give 4500 + 2000 + 300 = 6800.
                If Daten.Unterbringung > 0 And Daten.Restwert > 0 And Daten.Zinssatz > 0 And Daten.Nutzungsdauer > 0 And Daten.Anschaffungspreis > 0 Then
                    'Kosten(nach)=[(Anschaffungspreis-Restwert)/Nutzungsdauer]+[Anschaffungspreis×Zinssatz(%)/100]+unterstellte Unterbringungskosten 
                    Festkosten = (Daten.Anschaffungspreis - Daten.Restwert) / Daten.Nutzungsdauer
                    Festkosten += Daten.Anschaffungspreis * Daten.Zinssatz / 100
                    Festkosten += Daten.Unterbringung
                Else
                    Return 0
                End If
            End Get
        End Property
        ''' <summary>
        ''' Validates columns named after properties of the machine and of the current nozzle,
        ''' reading the values from Daten and AktuelleDüse rather than from this view model. ergeb
        ''' starts empty and is returned as the error text after WertCheck has received it; an
        ''' unknown name returns an empty string.
        ''' </summary>
        Public Function ItemCheck(columName As String) As String


            Dim ergeb As String = ""
            Select Case columName
                Case "Name"
                    bName = WertCheck(Daten.Name, ergeb, 3, False, False, Nothing, 0, False)
                Case "Anschaffungspreis"
                    bApreis = WertCheck(Daten.Anschaffungspreis, ergeb, 0, True, False, Nothing, 0, False)
                Case "Nutzungsdauer"
                    bNutz = WertCheck(Daten.Nutzungsdauer, ergeb, 0, True, False, Nothing, 0, False)
                Case "Zinssatz"
                    bZins = WertCheck(Daten.Zinssatz, ergeb, 0, True, False, Nothing, 0, False)
                Case "Restwert"
                    bRest = WertCheck(Daten.Restwert, ergeb, 0, True, False, Nothing, 0, False)
                Case "Unterbringung"
                    bUnter = WertCheck(Daten.Unterbringung, ergeb, 0, True, False, Nothing, 0, False)
                Case "VariabeleKosten"
                    bVarKo = WertCheck(VariableKosten, ergeb, 0, True, False, Nothing, 0, False)
                Case "Fabrikat"
                    bDüName = WertCheck(AktuelleDüse.Fabrikat, ergeb, 3, False, False, Nothing, 0, False)
                Case "NennWeite"
                    bDüTyp = WertCheck(AktuelleDüse.NennWeite, ergeb, 2, False, False, Nothing, 0, False)
            End Select
            ' Every check, even for an unknown column, re-announces the three OK properties so
            ' bindings re-evaluate them.
            OnPropertyChanged("DüseOK")
            OnPropertyChanged("DatenOK")
            OnPropertyChanged("Rechenbar")
            Return ergeb
        End Function

        Private Sub MaschListe_MapObjectChanged(ID As Guid) Handles MaschListe.MapObjectChanged
        End Sub

        ''' <summary>
        ''' Reapplying the filter refreshes the view when a nozzle in the shared list changes, so
        ''' changed Anzeigen values take effect.
        ''' </summary>
        Private Sub DüseListe_MapObjectChanged(ID As Guid) Handles DüseListe.MapObjectChanged
            FiltereDüsen()
        End Sub

        ''' <summary>
        ''' Handles the two columns that bind directly to this view model. Both read their values
        ''' from JahresKosten, so Daten must be assigned first.
        ''' </summary>
        Default Public ReadOnly Property Item(columnName As String) As String Implements IDataErrorInfo.Item
            Get
                Dim ergeb As String = ""
                Select Case columnName
                    Case "Kosten"
                        bMaKo = WertCheck(Kosten, ergeb, 0, False, False, Nothing, 0, False)
                    Case "VariableKosten"
                        bVarKo = WertCheck(VariableKosten, ergeb, 0, True, False, Nothing, 0, False)
                End Select
                OnPropertyChanged("DatenOK")
                OnPropertyChanged("Rechenbar")
                Return ergeb
            End Get
        End Property

        ''' <summary>
        ''' No object-level error is reported; validation happens per column only.
        ''' </summary>
        Public ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
            Get
                Return Nothing
            End Get
        End Property
    End Class
    ''' <summary>
    ''' One row of the calculator table: an amount with its unit and the resulting cost per unit.
    ''' The constructor sets normal weight; only the user's reference row is made bold.
    ''' </summary>
    Public Class EinsatzItem
        Public Sub New()
            FontW = FontWeights.Normal
        End Sub
        Property Umfang As Integer
        Property FlächeEH As String
        Property Kosten As Double
        Property KostenEH As String
        Property FontW As FontWeight

    End Class
    Class DüsenFilter
        ''' <summary>
        ''' Items that are not spray nozzles are hidden; nozzles are shown according to their
        ''' Anzeigen flag.
        ''' </summary>
        Public Function Filter(item As Object) As Boolean
            Dim D = TryCast(item, Datenmodel.GrundDaten.SpritzDuesen.SpritzDuese)
            If D Is Nothing Then
                Return False
            Else
                Return D.Anzeigen

            End If
        End Function
    End Class


End Namespace
