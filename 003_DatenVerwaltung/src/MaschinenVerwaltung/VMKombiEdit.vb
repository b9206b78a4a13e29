' Backs an edit view for one MaschinenKombi, in which the user picks machines, a usage area with
' its matching work steps, a bitmask of excluded Einsatzbereich entries and a standard time.
' Assigning Daten is the entry point: it resets the machine type filter and rebuilds the area
' checkboxes from Daten.Filter. Machine rows (VMMaschineWählen) feed OnWahlÄndern, which keeps
' GewählteMaschinen in step and, for dynamic combinations, rebuilds the name. Validation runs
' through IDataErrorInfo and ItemCheck, which set private flags that DatenOK combines. The nested
' filter classes supply the predicates for the collection views, and a ZeitUmrechner keeps
' StandardZeit in sync with its decimal value.
Imports Datenmodel
Imports Datenmodel.Grunddaten
Imports Datenmodel.Stammdaten
Imports Datenmodel.Stammdaten.StammdatenMaster
Imports Datenmodel.GrundDaten.MaschinenKombinationen
Imports Datenmodel.GrundDaten.MaschinenEinsaetze
Imports Datenmodel.GrundDaten.Arbeitsgaenge
Imports Datenmodel.GrundDaten.Maschinen
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Data

Namespace MaschinenVerwaltung
    ''' <summary>
    ''' Daten must be set before most members are used, because they read Daten without a null
    ''' check.
    ''' </summary>
    Public Class VMKombiEdit
        Inherits ViewModellMaster
        Implements IDataErrorInfo

        Private _Daten As MaschinenKombi
        ''' <summary>
        ''' Die zu bearbeitenden Daten
        ''' </summary>
        ''' <returns></returns>
        Public Property Daten As MaschinenKombi
            Get
                Return _Daten
            End Get
            Set(value As MaschinenKombi)
                _Daten = value
                ' Setting MaschinenBereich to 0 installs the machine filter and groups the choice
                ' list by machine type name.
                MaschinenBereich = 0

                MaschinenWahlView.SortDescriptions.Add(New System.ComponentModel.SortDescription("Maschine.Name", System.ComponentModel.ListSortDirection.Ascending))

                ' The area list must exist before it is cleared and filled. EinsatzBereichClear
                ' checks every box while IsInitial is set, so Daten.Filter is not overwritten.
                ' EinsatzBereichWertSetzen then unchecks each area whose bit is set in
                ' Daten.Filter.
                EBereichsListeErstellen()
                EinsatzBereichClear()
                EinsatzBereichWertSetzen(Daten.Filter)
            End Set
        End Property

        ''' <summary>
        ''' Filter for GewählteMachinenView, keyed on MaschinenEinsatz.Anzeigen.
        ''' </summary>
        Private GwMaschFilter As New MaschinenWahlFilter
        ''' <summary>
        ''' Bool ob die Daten zur Speicherung vorhanden sind
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property DatenOK As Boolean
            Get
                ' Dynamic combinations only need at least one machine, since their name is built
                ' from the machines; otherwise name, machines and area must all pass. bName is set
                ' only by ItemCheck("Name"), so for a non-dynamic combination DatenOK stays False
                ' until that has run.
                If Daten.IstDynamisch Then
                    Return bMaschinen
                Else
                    Return bName And bMaschinen And bBereich
                End If

            End Get
        End Property
        ''' <summary>
        ''' Validation results cached by Item, ItemCheck, MaschinenZahl and OnWahlÄndern; they start
        ''' False.
        ''' </summary>
        Private bName As Boolean
        Private bMaschinen As Boolean
        Private bBereich As Boolean

        ''' <summary>
        ''' Per-column error text for WPF binding validation, where an empty string means valid.
        ''' Each call also updates the matching flag and raises DatenOK, so the view can re-query
        ''' whether saving is allowed.
        ''' </summary>
        Default Public ReadOnly Property Item(columnName As String) As String Implements IDataErrorInfo.Item
            Get
                Dim Aussage As String = ""
                Select Case columnName
                    Case "Bereich"
                        If Daten.Einsatzbereich Is Nothing Then
                            Aussage = "Bereich festlegen"
                            bBereich = False
                        Else
                            bBereich = True
                        End If
                    Case "MaschinenZahl"
                        ' Reading MaschinenZahl sets bMaschinen from the view count, but the
                        ' result of WertCheck then overwrites it.
                        bMaschinen = Prüfen.WertCheck(MaschinenZahl, Aussage, 1, True, False, Nothing, 0, False)

                End Select
                OnPropertyChanged("DatenOK")
                Return Aussage
            End Get

        End Property
        ''' <summary>
        ''' Prüft ein Element des Datentyps
        ''' </summary>
        ''' <param name="columName">Elementname</param>
        ''' <returns>Prüfungsergebnis Fehlermeldung</returns>
        Public Function ItemCheck(columName As String) As String

            ' Only "Name" is checked here; any other column returns an empty message while still
            ' raising DatenOK.
            Dim Aussage As String = ""
            Select Case columName
                Case "Name"
                    bName = Prüfen.WertCheck(Daten.Name, Aussage, 3, False, False, Nothing, 0, False)
                Case "Bereich"

                Case Else

            End Select
            OnPropertyChanged("DatenOK")
            Return Aussage
        End Function
        Public Property StandardZeit As String
            Get
                ' The Double is returned as its string form through implicit conversion.
                Return (Daten.Standardzeit)
            End Get
            Set(value As String)
                ' Blank input stores 0; any other text goes through CType, which throws
                ' InvalidCastException for text that is not a number.
                If Not String.IsNullOrWhiteSpace(value) Then
                    Daten.Standardzeit = CType(value, Double)
                Else
                    Daten.Standardzeit = 0
                End If
            End Set
        End Property
        Public Property MaschinenZahl As Integer
            Get
                ' Counts only the entries the view's filter lets through, that is those with
                ' Anzeigen set, and refreshes bMaschinen as a side effect; the setter ignores its
                ' value.
                bMaschinen = (GewählteMachinenView.Count > 0)
                Return GewählteMachinenView.Count
            End Get
            Set(value As Integer)

            End Set
        End Property


        Public Property GewählteMaschinen As ObservableCollection(Of MaschinenEinsatz) = New ObservableCollection(Of MaschinenEinsatz)

        ''' <summary>
        ''' Wraps GewählteMaschinen; its filter is installed by OnWahlÄndern.
        ''' </summary>
        Public Property GewählteMachinenView As ListCollectionView = New ListCollectionView(GewählteMaschinen)

        Public Property BereichListe As List(Of StammdatenElement) = New List(Of StammdatenElement)

        ''' <summary>
        ''' Not created here; it must be assigned before Bereich is set, because the Bereich setter
        ''' installs a filter on it.
        ''' </summary>
        Public Property TätigkeitView As ListCollectionView
        Public Property Bereich As StammdatenElement
            Get
                Return Daten.Einsatzbereich
            End Get
            Set(value As StammdatenElement)
                ' value must not be Nothing, since its Id becomes the work step filter group. The
                ' group numbers that FilterTätigkeit tests are these element Ids, not the bit
                ' values of EinsatzBereichsListe.
                Daten.Einsatzbereich = value
                ArbeitsFilter.Gruppe = value.Id
                OnPropertyChanged("Bereich")
                ArbeitenFiltern()
            End Set
        End Property


        ''' <summary>
        ''' Holds the current Gruppe for TätigkeitView.
        ''' </summary>
        Private ArbeitsFilter As New FilterTätigkeit

        Friend Sub ArbeitenFiltern()
            ' Assigning Filter, even with the same delegate, makes the ListCollectionView refresh,
            ' so this re-runs FilterTätigkeit with the new Gruppe.
            TätigkeitView.Filter = AddressOf ArbeitsFilter.Filter
        End Sub

        ''' <summary>
        ''' Machine choice rows; the view is filtered by MaschinenFilter and sorted by machine name
        ''' when Daten is set.
        ''' </summary>
        Public Property MaschinenWahlListe As List(Of VMKombiEdit.VMMaschineWählen) = New List(Of VMMaschineWählen)
        Public Property MaschinenWahlView As ListCollectionView = New ListCollectionView(MaschinenWahlListe)

        Public Property MaschinenTyp As Integer


        ''' <summary>
        ''' Bereichs_ID der MaschinenTyp
        ''' </summary>
        ''' <returns></returns>
        Public Property MaschinenBereich As Integer
            Get
                Return _MaschinenBereich
            End Get
            Set(value As Integer)
                _MaschinenBereich = value
                ' Reassigning the filter refreshes the view. Example: 0 shows every visible
                ' machine grouped under its type name; 3 shows only machines whose MaschinenTyp.Id
                ' is 3, ungrouped.
                MaschinenauswahlFilter.Bereich = _MaschinenBereich
                MaschinenWahlView.Filter = AddressOf MaschinenauswahlFilter.Filter
                If value = 0 Then
                    MaschinenWahlView.GroupDescriptions.Add(New PropertyGroupDescription("Maschine.MaschinenTyp.Name"))
                Else
                    MaschinenWahlView.GroupDescriptions.Clear()
                End If
            End Set
        End Property
        Private _MaschinenBereich As Integer
        ''' <summary>
        ''' Predicate holder for MaschinenWahlView; its Bereich mirrors MaschinenBereich.
        ''' </summary>
        Private MaschinenauswahlFilter As New MaschinenFilter
        ''' <summary>
        ''' Erstellt eine Maschinenauswahl wenn eine Maschine gewählt worden ist
        ''' </summary>
        ''' <param name="MaschWahl"></param>
        Public Sub OnWahlÄndern(MaschWahl As VMMaschineWählen)

            ' Entries are matched by reference to the same Maschine object, so re-checking a
            ' machine reuses its existing MaschinenEinsatz instead of adding a duplicate.
            Dim Einsatz = GewählteMaschinen.FirstOrDefault(Function(MW) MW.Maschine Is MaschWahl.Maschine)
            If MaschWahl.Gewählt Then
                If Einsatz Is Nothing Then
                    GewählteMaschinen.Add(New MaschinenEinsatz(DModell.Grunddaten.MaschinenEinsatz) With {.Anzeigen = True, .Maschine = MaschWahl.Maschine})
                Else
                    Einsatz.Anzeigen = True
                End If
            Else
                ' Unchecking expects a matching entry. An entry already stored (Id has a value) is
                ' only marked geloescht, so the deletion can be persisted; an unsaved one is
                ' simply dropped.
                If Einsatz.Id.HasValue Then
                    Einsatz.geloescht = True
                Else
                    GewählteMaschinen.Remove(Einsatz)
                End If
            End If
            ' Dynamic combinations take their name from the remaining machines in list order. For
            ' example, machines A and B give "A + B"; with none left the name is empty and
            ' bMaschinen is False.
            If Daten.IstDynamisch Then
                Daten.Name = ""
                For Each Maschine In GewählteMaschinen
                    If Maschine.geloescht Then Continue For
                    If Daten.Name <> "" Then
                        Daten.Name += " + "
                    End If
                    Daten.Name += Maschine.Maschine.Name
                Next
                bMaschinen = GewählteMaschinen.Any(Function(M) Not M.geloescht)
                Daten.OnPropertyChanged("Name")
            End If
            ' Reassigning the filter refreshes the view, so MaschinenZahl counts the current
            ' entries.
            GewählteMachinenView.Filter = AddressOf GwMaschFilter.Filter
            OnPropertyChanged("MaschinenZahl")
            OnPropertyChanged("DatenOK")
        End Sub
        Public Property MaschinenTypen As Object
        ''' <summary>
        ''' Always Nothing; errors are reported per column through Item only.
        ''' </summary>
        Public ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
            Get
                Return Nothing
            End Get
        End Property
        ''' <summary>
        ''' Erstellt die Bereichs Liste
        ''' </summary>
        ''' <returns></returns>
        Public Property EinsatzBereichsListe As List(Of EinsatzBereichItem)
        ''' <summary>
        ''' Handles AuswahlGeändert from every area item and is skipped while IsInitial is set. val
        ''' and ID go unused because the mask is recomputed from all items. Daten.Filter is the sum
        ''' of the IDs of unchecked items, so unchecked Futterbau (2) and Obstbau (8) give 10.
        ''' </summary>
        Public Sub EinsatzbereichWechel(val As Boolean, ID As Integer)
            If Not IsInitial Then

                Dim W As Integer

                For Each EBI In EinsatzBereichsListe
                    If Not EBI.Gewählt Then
                        W += EBI.ID
                    End If
                Next
                Daten.Filter = W
            End If
        End Sub

        Public Sub EBereichsListeErstellen()

            ' Built only once per instance, so later Daten assignments reuse the same items and
            ' handlers. IDs are the powers of two from 1 to 64, one bit per area, so any set of
            ' unchecked areas sums to a distinct mask from 0 to 127.
            If EinsatzBereichsListe Is Nothing Then
                EinsatzBereichsListe = New List(Of EinsatzBereichItem)
                Dim i As Integer
                For i = 0 To 6
                    Dim EBI As EinsatzBereichItem

                    ' 2 ^ i yields a Double that is converted to Integer for ID.
                    EBI = New EinsatzBereichItem With {.ID = 2 ^ i}
                    AddHandler EBI.AuswahlGeändert, AddressOf EinsatzbereichWechel
                    EinsatzBereichsListe.Add(EBI)
                    Select Case i
                        Case 0
                            EBI.Text = "Ackerbau"
                        Case 1
                            EBI.Text = "Futterbau"
                        Case 2
                            EBI.Text = "Gemüsebau"
                        Case 3
                            EBI.Text = "Obstbau"
                        Case 4
                            EBI.Text = "Kräuter"
                        Case 5
                            EBI.Text = "Sonstige Kulturen"
                        Case 6
                            EBI.Text = "Zwischenfrüchte"
                    End Select

                Next
            End If

        End Sub
        ''' <summary>
        ''' Declared WithEvents so that ZRechner_ZeitVerändert receives ZeitVerändert.
        ''' </summary>
        Private WithEvents ZRechner As ZeitUmrechner = New ZeitUmrechner

        ''' <summary>
        ''' Der ReitRechenr
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property ZeitRechener As ZeitUmrechner
            Get
                Return ZRechner
            End Get
        End Property

        ''' <summary>
        ''' Runs when the converter's time changes. A blank decimal time ends as 0 through the
        ''' StandardZeit setter; a non-blank one is stored as a number.
        ''' </summary>
        Private Sub ZRechner_ZeitVerändert() Handles ZRechner.ZeitVerändert
            If Not String.IsNullOrWhiteSpace(ZRechner.DezimalZeit) Then Daten.Standardzeit = ZRechner.DezimalZeit
            StandardZeit = ZRechner.DezimalZeit
            OnPropertyChanged("StandardZeit")
        End Sub

        Private IsInitial As Boolean
        ''' <summary>
        ''' Setzt die Wertevon aussen
        ''' </summary>
        Public Sub EinsatzBereichClear()
            ' IsInitial suppresses EinsatzbereichWechel while every box is checked, so
            ' Daten.Filter keeps its value until EinsatzBereichWertSetzen applies it.
            IsInitial = True
            For Each Eintrag In EinsatzBereichsListe
                Eintrag.Gewählt = True
            Next
            IsInitial = False
        End Sub

        ''' <summary>
        ''' Setzt die Werte von auffen
        ''' </summary>
        ''' <param name="value"></param>
        Public Sub EinsatzBereichWertSetzen(value As Integer)
            ' Each set bit among the lowest seven unchecks its item, and because IsInitial is
            ' False again, each uncheck recomputes Daten.Filter from the list. Example: value 10
            ' unchecks IDs 2 and 8 and yields Filter 10 again. Bits above 64 are ignored here and
            ' are dropped whenever a lower bit causes a recomputation. A value with none of the
            ' seven bits set leaves Filter untouched.
            For i = 0 To 6
                Dim Vergleich As Double = 2 ^ i
                ' And between the Double and the Integer works on their integer values; a nonzero
                ' result counts as True.
                If Vergleich And value Then
                    EinsatzBereichsListe.First(Function(EB) EB.ID = Vergleich).Gewählt = False
                End If
            Next
        End Sub

        Private _ZeitConverterOpen As Boolean

        ''' <summary>
        ''' The setter raises AuswahlGeändert on every assignment, even when the value is unchanged.
        ''' </summary>
        Public Class EinsatzBereichItem
            Public Event AuswahlGeändert(val As Boolean, ID As Integer)

            Public Property ID As Integer
            Public Property Text As String
            Private _Gewählt As Boolean
            Public Property Gewählt As Boolean
                Get
                    Return _Gewählt
                End Get
                Set(value As Boolean)
                    _Gewählt = value
                    RaiseEvent AuswahlGeändert(value, ID)
                End Set
            End Property

        End Class

        ''' <summary>
        ''' One row in the machine choice list. Setting Gewählt raises Verändert with the row
        ''' itself, a signature matching OnWahlÄndern.
        ''' </summary>
        Public Class VMMaschineWählen

            Public Event Verändert(Maschine As VMMaschineWählen)
            Private _Gewählt As Boolean
            Public Property Gewählt As Boolean
                Get
                    Return _Gewählt
                End Get
                Set(value As Boolean)
                    _Gewählt = value
                    RaiseEvent Verändert(Me)
                End Set
            End Property

            Public Property Anzeigen As Boolean
            Public Property Maschine As Maschine

        End Class

        Public Class FilterTätigkeit
            Public Property Gruppe As Integer
            Public Property OGS As Boolean
            ''' <summary>
            ''' Keeps visible Arbeitsgang items whose Bereich code belongs to Gruppe; group 1 also
            ''' accepts "BO" and "BH" when OGS is set. Items of another type, hidden items and
            ''' Gruppe values outside 1 to 7 are rejected.
            ''' </summary>
            Public Function Filter(item As Object) As Boolean
                Dim Aussage As Boolean = False
                Dim satz As Arbeitsgang

                satz = TryCast(item, Arbeitsgang)
                If satz IsNot Nothing Then
                    If satz.Anzeigen Then


                        Select Case Gruppe
                            Case 1 'Ackerbau
                                If satz.Bereich = "B" Then
                                    Return True
                                End If
                                If satz.Bereich = "gm" Then
                                    Return True
                                End If
                                If OGS AndAlso ((satz.Bereich = "BO") Or (satz.Bereich = "BH")) Then
                                    Return True
                                End If
                            Case 2 'Futterbau
                                If satz.Bereich = "sa" Then
                                    Return True
                                End If
                            Case 3 'Obstbau
                                If satz.Bereich = "S" Then
                                    Return True
                                End If
                            Case 4
                                If satz.Bereich = "M" Then
                                    Return True
                                End If
                            Case 5
                                If satz.Bereich = "W" Then
                                    Return True
                                End If
                            Case 6
                                If satz.Bereich = "V" Then
                                    Return True
                                End If
                            Case 7
                                If satz.Bereich = "GE" Then
                                    Return True
                                End If
                                If satz.Bereich = "AE" Then
                                    Return True
                                End If
                                If satz.Bereich = "FE" Then
                                    Return True
                                End If
                        End Select

                    End If

                End If
                Return Aussage
            End Function
        End Class

        Public Class MaschinenFilter
            Public Property Bereich As Integer
            ''' <summary>
            ''' Accepts a visible row when Bereich is 0 or matches the machine's type Id.
            ''' </summary>
            Public Function Filter(item As Object) As Boolean
                'Diese Maschine wird nicht erstellt, da sie nur als Flag dient
                Dim VGT As VMMaschineWählen = TryCast(item, VMMaschineWählen)
                If VGT.Maschine.Id.ToString.EndsWith("00000000001") Then Return False
                If VGT IsNot Nothing Then
                    Return VGT.Anzeigen And ((Bereich = 0) OrElse (VGT.Maschine.MaschinenTyp.Id = Bereich))
                Else
                    Return False
                End If

            End Function
        End Class

        Public Class MaschinenWahlFilter
            ''' <summary>
            ''' Passes only MaschinenEinsatz entries with Anzeigen set, which is what MaschinenZahl
            ''' counts.
            ''' </summary>
            Public Function Filter(item As Object) As Boolean
                Dim VGT As MaschinenEinsatz = TryCast(item, MaschinenEinsatz)
                If VGT IsNot Nothing Then
                    Return VGT.Anzeigen
                Else
                    Return False
                End If

            End Function
        End Class

        Public Property ZeitKonverterOpen As Boolean
            Get
                Return _ZeitConverterOpen
            End Get
            Set(value As Boolean)
                _ZeitConverterOpen = value
                ' Each open or close seeds the converter with the current StandardZeit text.
                ZeitRechener.DezimalZeit = StandardZeit
            End Set
        End Property
    End Class
End Namespace
