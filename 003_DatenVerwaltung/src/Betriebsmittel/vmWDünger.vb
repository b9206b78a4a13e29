' View models for editing and listing WirtschaftsDuenger and Zwischenfrucht records in WPF.
' vmWDünger and VMZwischenfrucht each wrap one record in Daten and pass property reads and writes
' straight through to it. They validate fields either through the IDataErrorInfo indexer or
' through ItemCheck, and each check writes a Boolean flag that DatenOK ANDs together.
' WirtschaftsdüngerVW shows the model's manure list in a sorted ListCollectionView, filtered by a
' WDüngerFilter whose FilterModus and WDTyp it keeps in step. It edits new or cloned records in a
' modal dialog and saves only when the dialog returns True.
Imports Datenmodel
Imports Datenmodel.BerechnungsFunktionen
Imports Datenmodel.MapObjectFunktions
Imports Datenmodel.Stammdaten
Imports Datenmodel.Stammdaten.Einheiten
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.Stuff.KeyFunktionen
Imports ProFluraPrint.BoxNotificationControls
Imports PortalClient

Imports System.ComponentModel
Imports System.Windows.Data

Namespace Betriebsmittel
    ''' <summary>
    ''' Edit view model for one WirtschaftsDuenger; every pass-through property dereferences Daten,
    ''' so Daten must be set before any binding reads.
    ''' </summary>
    Public Class vmWDünger
        Inherits ViewModellMaster
        Implements IDataErrorInfo

        ''' <summary>
        ''' The view wraps a list copied by ToList, so reference types added to the MapObject later
        ''' do not appear; the filter keeps only the WirtschaftsDünger group.
        ''' </summary>
        Public Sub New()
            ReferenzTypView = New ListCollectionView(DModell.Stammdaten.ReferenzTyp.MapObject.Values.ToList)
            Dim ReferenzFilter As New ReferenzFilter
            ReferenzTypView.Filter = AddressOf ReferenzFilter.Filter
        End Sub

        Private Class ReferenzFilter
            Public Function Filter(item As Object) As Boolean
                ' TryCast gives Nothing for items of any other type, and the filter then rejects
                ' them.
                Dim Refe As ReferenzTypen.ReferenzTyp = TryCast(item, ReferenzTypen.ReferenzTyp)
                Return Refe IsNot Nothing AndAlso Refe.Gruppe = ReferenzTypen.ReferenzGruppe.WirtschaftsDünger

            End Function

        End Class

        Public Property ReferenzTypView As ListCollectionView

        Public Property Daten As Datenmodel.Betriebsmittel.WirtschaftsDuenger

        Public ReadOnly Property DosierEHListe As List(Of Einheit)
            Get
                ' Offers dosing units of the WDuenger area only; PreisEHListe does the same for
                ' price units.
                Return DModell.Stammdaten.DosierEH.EinheitenListe(Einheiten.EinheitBereich.WDuenger, False)
            End Get
        End Property

        Public ReadOnly Property PreisEHListe As List(Of Einheit)
            Get
                Return DModell.Stammdaten.PreisEH.EinheitenListe(Einheiten.EinheitBereich.WDuenger, False)
            End Get
        End Property

        ''' <summary>
        ''' Raising Preis as well lets a price shown with its unit refresh when the unit changes.
        ''' </summary>
        Public Property PreisEH As Einheit
            Get
                Return Daten.PreisEH
            End Get
            Set(value As Einheit)
                Daten.PreisEH = value
                OnPropertyChanged("PreisEH")
                OnPropertyChanged("Preis")
            End Set
        End Property
        ''' <summary>
        ''' The setter writes to Daten without raising PropertyChanged.
        ''' </summary>
        Public Property Preis As Double?
            Get
                Return Daten.Preis
            End Get
            Set(value As Double?)
                Daten.Preis = value
            End Set
        End Property

        Public Property DosierEH As Einheit
            Get
                Return Daten.DosierEH
            End Get
            Set(value As Einheit)
                Daten.DosierEH = value
                OnPropertyChanged("DosierEH")
            End Set
        End Property
        ''' <summary>
        ''' All flags start False and change only when their field is checked, so DatenOK stays
        ''' False until every checked field has been validated at least once.
        ''' </summary>
        Private bName, bN, bP, bK, bMg, bNH4, bKat, bNak, bNTier, bNgr, bPreis, bTs, bDosierEH, bPreisEH As Boolean

        ''' <summary>
        ''' Validates a Daten field by name and returns what the check left in Meldung; the flag for
        ''' that field is updated as a side effect.
        ''' </summary>
        Public Function ItemCheck(columName As String) As String
            Dim Meldung As String = ""
            Select Case columName
                Case "Name"
                    ' Name is checked with 3 as the third argument, while the nutrient fields pass
                    ' -1 and True; how those arguments are read is up to Prüfen.WertCheck.
                    bName = Prüfen.WertCheck(Daten.Name, Meldung, 3, False, False, Nothing, 0, False)
                Case "Preis"
                Case "NGehalt"
                    bN = Prüfen.WertCheck(Daten.NGehalt, Meldung, -1, True, False, Nothing, 0, False)
                Case "PGehalt"
                    bP = Prüfen.WertCheck(Daten.PGehalt, Meldung, -1, True, False, Nothing, 0, False)
                Case "KGehalt"
                    bK = Prüfen.WertCheck(Daten.KGehalt, Meldung, -1, True, False, Nothing, 0, False)
                Case "MgGehalt"
                    bMg = Prüfen.WertCheck(Daten.MgGehalt, Meldung, -1, True, False, Nothing, 0, False)
                Case "NH4Gehalt"
                    bNH4 = Prüfen.WertCheck(Daten.NH4Gehalt, Meldung, -1, True, False, Nothing, 0, False)
                Case "NTier"
                    bNTier = Prüfen.WertCheck(Daten.NTier, Meldung, -1, True, False, Nothing, 0, False)
                Case "TS"
                    bTs = Prüfen.WertCheck(Daten.TS, Meldung, -1, True, False, Nothing, 0, False)
            End Select
            ' Raised after every check so anything bound to DatenOK re-reads the combined result.
            OnPropertyChanged("DatenOK")
            Return Meldung
        End Function

        ''' <summary>
        ''' WirkAcker and WirkGrün map onto NwirkAcker and NwirkGruenland; they are validated
        ''' through the indexer, not through ItemCheck.
        ''' </summary>
        Public Property WirkAcker As Double
            Get
                Return Daten.NwirkAcker
            End Get
            Set(value As Double)
                Daten.NwirkAcker = value
            End Set
        End Property

        Public Property WirkGrün As Double
            Get
                Return Daten.NwirkGruenland
            End Get
            Set(value As Double)
                Daten.NwirkGruenland = value
            End Set
        End Property

        Public Property IsNotAllowd As Boolean = False
        ''' <summary>
        ''' WPF calls this indexer with the bound property name; it covers the efficiencies, the
        ''' reference type and the two units, and each case sets its flag.
        ''' </summary>
        Default Public ReadOnly Property Item(columnName As String) As String Implements IDataErrorInfo.Item
            Get
                Dim Meldung As String = ""
                Select Case columnName
                    Case "WirkAcker"
                        bNak = Prüfen.WertCheck(WirkAcker, Meldung, -1, False, False, Nothing, 0, False)
                        ' The efficiency may not fall below the reference type's value. With
                        ' WirkAcker 40 and WirksamkeitAcker 50, bNak becomes False and the message
                        ' is replaced; at 50 or more the WertCheck result stands. The check runs
                        ' only when a reference is chosen.
                        If ReferenzDünger IsNot Nothing And bNak Then
                            If WirkAcker < ReferenzDünger.WirksamkeitAcker Then
                                bNak = False
                                Meldung = "Wirksamkeit prüfen"
                            End If
                        End If
                    Case "WirkGrün"
                        bNgr = Prüfen.WertCheck(WirkGrün, Meldung, -1, False, False, Nothing, 0, False)
                        If ReferenzDünger IsNot Nothing And bNgr Then
                            If WirkGrün < ReferenzDünger.WirksamkeitGruen Then
                                bNgr = False
                                Meldung = "Wirksamkeit prüfen"
                            End If
                        End If
                    Case "ReferenzDünger"
                        ' A reference type is required; without one bKat is False and the user is
                        ' asked to choose an entry.
                        If ReferenzDünger IsNot Nothing Then
                            bKat = True
                        Else
                            bKat = False
                            Meldung = "Eintrag wählen"
                        End If

                    Case "DosierEH"
                        ' Each unit is checked against the other. When DosierEH turns valid while
                        ' PreisEH is still flagged, raising PreisEH makes WPF ask the indexer for
                        ' PreisEH again, so the pair clears together; the PreisEH case mirrors
                        ' this.
                        bDosierEH = Prüfen.WertCheck(DosierEH, Meldung, 0, False, False, PreisEH, 0, False)
                        If bDosierEH AndAlso Not bPreisEH Then
                            OnPropertyChanged("PreisEH")
                        End If
                    Case "PreisEH"
                        bPreisEH = Prüfen.WertCheck(PreisEH, Meldung, 0, False, False, DosierEH, 0, False)
                        If bPreisEH AndAlso Not bDosierEH Then
                            OnPropertyChanged("DosierEH")
                        End If
                    Case "Preis"

                End Select


                OnPropertyChanged("DatenOK")
                Return Meldung
            End Get
        End Property

        ''' <summary>
        ''' All 13 flags must be True. For example, if only bTs is False, DatenOK is False.
        ''' </summary>
        ReadOnly Property DatenOK As Boolean
            Get
                Return bName And bN And bP And bK And bMg And bNH4 And bKat And bNak And bNgr And bNTier And bTs And bDosierEH And bPreisEH
            End Get
        End Property

        ''' <summary>
        ''' Changing the reference raises WirkGrün and WirkAcker, so their errors are checked again
        ''' against the new minimum values.
        ''' </summary>
        Public Property ReferenzDünger As ReferenzTypen.ReferenzTyp
            Get
                Return Daten.ReferenzTyp
            End Get
            Set(value As ReferenzTypen.ReferenzTyp)
                Daten.ReferenzTyp = value
                OnPropertyChanged("WirkGrün")
                OnPropertyChanged("WirkAcker")
                OnPropertyChanged("ReferenzDünger")
            End Set
        End Property

        Public ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
            Get
                Throw New NotImplementedException()
            End Get
        End Property
    End Class

    ''' <summary>
    ''' List view model for manures. It filters and sorts WDuegerView, tracks the selected record
    ''' and opens the edit and animal stock dialogs.
    ''' </summary>
    Public Class WirtschaftsdüngerVW
        Inherits VMBetriebsmittelMaster

        ''' <summary>
        ''' The order matters here: the view must exist before FilterModus is assigned, because that
        ''' setter calls FilterAnwenden, which sets WDuegerView.Filter.
        ''' </summary>
        Sub New()

            IstWD = True

            If DModell.ProgrammConfig.Mutibetrieb Then
                ' With the multi-farm configuration, EinzelLager is switched on.
                EinzelLager = True
            End If
            WDuegerView = New ListCollectionView(DModell.Betriebsmittel.Wirtschftsduenger.WDListe.DataCollection)
            ' MittelListe receives the list's values, while the view wraps the DataCollection.
            MittelListe.AddRange(DModell.Betriebsmittel.Wirtschftsduenger.WDListe.Values)

            FilterModus = FilterModi.Aktiv

            WDuegerView.SortDescriptions.Add(New SortDescription("Name", ListSortDirection.Ascending))
            Verwaltungtext = "Wirtschaftsdüngerverwaltung"
            AusbringwerteLaden()
            ' Selects the first item of the filtered, name-sorted view; any exception leaves
            ' AktuellerWD unset.
            Try
                If WDuegerView.Count Then
                    AktuellerWD = WDuegerView(0)
                End If
            Catch ex As Exception

            End Try

        End Sub
        Private _FilterModus As FilterModi
        ''' <summary>
        ''' The setter copies the mode into the shared WDüFilter and reapplies it.
        ''' </summary>
        Public Overrides Property FilterModus As FilterModi
            Get
                Return _FilterModus
            End Get
            Set(value As FilterModi)
                _FilterModus = value
                WDüFilter.FilterModus = value
                FilterAnwenden()
            End Set
        End Property
        ''' <summary>
        ''' Bound WithEvents to the model's manure list, so the filter is reapplied whenever the
        ''' list raises MapObjectChanged.
        ''' </summary>
        Private WithEvents _WDList As WirschaftsduengerListe = DModell.Betriebsmittel.Wirtschftsduenger
        Private Sub _WDList_PropertyChanged(id As Guid) Handles _WDList.MapObjectChanged
            FilterAnwenden()
        End Sub
        Private WDüFilter As New WDüngerFilter
        ''' <summary>
        ''' Assigning Filter on a ListCollectionView refreshes it, so this re-runs the filter over
        ''' every item even though the delegate does not change.
        ''' </summary>
        Private Sub FilterAnwenden()

            WDuegerView.Filter = AddressOf WDüFilter.Filter
        End Sub
        Public Class WDüngerFilter
            Public FilterModus As FilterModi
            Public WDTyp As WDTypen = WDTypen.Alle
            ''' <summary>
            ''' Decides visibility in three steps: excluded type ids, then the display mode, then
            ''' the WDTyp narrowing.
            ''' </summary>
            Public Function Filter(item As Object) As Boolean
                Dim WD As Datenmodel.Betriebsmittel.WirtschaftsDuenger = TryCast(item, Datenmodel.Betriebsmittel.WirtschaftsDuenger)

                ' When WD or its type is Nothing, the null-conditional comparison yields Nothing,
                ' which If treats as False. Such items therefore pass these guards, while ids
                ' above 100, 4, the analysis constant and -999 are always hidden.
                If WD?.WirtschaftsduengerTyp?.Id > 100 Then Return False
                If WD?.WirtschaftsduengerTyp?.Id = 4 Then Return False

                If WD?.WirtschaftsduengerTyp?.Id = WirtschaftsDuengerAnalyse Then Return False
                If WD?.WirtschaftsduengerTyp?.Id = -999 Then Return False

                Dim Anzeig As Boolean
                ' Aktiv shows records with Anzeigen set, Ausgeblendet shows those with geloescht
                ' set, and any other mode shows everything.
                If FilterModus = FilterModi.Aktiv Then
                    Anzeig = WD.Anzeigen
                ElseIf FilterModus = FilterModi.Ausgeblendet Then
                    Anzeig = WD.geloescht
                Else
                    Anzeig = True
                End If
                If Anzeig Then

                    ' Narrowing applies only to items already shown and having a type. With WDTyp
                    ' Errechnet, id 5 is shown but ids 0 and 99 are hidden; items without a type
                    ' keep the mode result.
                    If WDTyp <> WDTypen.Alle AndAlso WD.WirtschaftsduengerTyp IsNot Nothing Then
                        Select Case WDTyp
                            Case WDTypen.Analyse
                                Anzeig = WD.WirtschaftsduengerTyp.Id = 99
                            Case WDTypen.Standard
                                Anzeig = WD.WirtschaftsduengerTyp.Id = 0
                            Case WDTypen.Errechnet
                                Anzeig = WD.WirtschaftsduengerTyp.Id <> 0 AndAlso WD.WirtschaftsduengerTyp.Id <> 99
                        End Select
                    End If

                End If
                Return Anzeig


            End Function

        End Class

        Public Property WDuegerView As ListCollectionView
        ''' <summary>Type id of manures entered from an analysis.</summary>
        Private Const WirtschaftsDuengerAnalyse As Integer = -998

        Private _AktuellerWD As Datenmodel.Betriebsmittel.WirtschaftsDuenger
        ''' <summary>
        ''' The setter also sets AktuellesMittel and computes ZeigeAnfall, which is True only for
        ''' type ids 1 to 9. For example, id 3 gives True, while 0 or 99 gives False.
        ''' </summary>
        Public Property AktuellerWD As Datenmodel.Betriebsmittel.WirtschaftsDuenger
            Get
                Return _AktuellerWD
            End Get
            Set(value As Datenmodel.Betriebsmittel.WirtschaftsDuenger)
                _AktuellerWD = value
                AktuellesMittel = value
                ZeigeAnfall = If((value?.WirtschaftsduengerTyp IsNot Nothing AndAlso value.WirtschaftsduengerTyp.Id > 0 AndAlso value.WirtschaftsduengerTyp.Id < 10 AndAlso Not value.WirtschaftsduengerTyp.Id = WirtschaftsDuengerAnalyse), True, False)
                OnPropertyChanged("ZeigeAnfall")
            End Set
        End Property


        Public Overrides Sub MittelBestand(Menge As Double, BM As Datenmodel.Betriebsmittel.BetriebsmittelElementMaster)

        End Sub

        Public Overrides Sub BestandswerteClear()

        End Sub
        ''' <summary>
        ''' A new record gets type 99 and unit elements 0 and ignores Id. An existing one is looked
        ''' up by Id, which also moves the selection, and is edited as a Clone, so cancelling leaves
        ''' the stored record unchanged.
        ''' </summary>
        Public Overrides Sub OnItemEdit(Id As Guid?, Neu As Boolean)
            Dim ViewModell As New vmMaterialEdit(False)
            If Neu Then
                Dim Wd As New Datenmodel.Betriebsmittel.WirtschaftsDuenger(DModell.Betriebsmittel.Wirtschftsduenger)

                Wd.WirtschaftsduengerTyp = DModell.Stammdaten.WirtschaftsduengerTyp.GetElement(99)
                Wd.DosierEH = DModell.Stammdaten.DosierEH.GetElement(0)
                Wd.PreisEH = DModell.Stammdaten.PreisEH.GetElement(0)
                ViewModell.Daten = Wd
            Else
                AktuellerWD = DModell.Betriebsmittel.Wirtschftsduenger(Id)
                ' An Id that is not in the list ends the edit without opening a dialog.
                If AktuellerWD Is Nothing Then Exit Sub

                ViewModell.Daten = AktuellerWD.Clone
            End If
            ' Links the edited record back to the dialog's view model before the dialog is shown.
            ViewModell.Daten.ViewModell = ViewModell
            Dim fwp As New fwpMaterialEdit
            fwp.DataContext = ViewModell
            ' Speichern(True) runs only when the dialog result is True.
            If CType(fwp.ShowDialog, Boolean) Then
                ViewModell.Daten.Speichern(True)
            End If
        End Sub
        ''' <summary>
        ''' Deletes the selected record only after Prüfen.Rückfrage confirms; if nothing is
        ''' selected, nothing happens.
        ''' </summary>
        Public Sub OnMittelDelete()
            If AktuellerWD Is Nothing OrElse Not Prüfen.Rückfrage(AktuellerWD, "") Then Exit Sub
            AktuellerWD.Delete()
        End Sub

        ''' <summary>
        ''' Like FilterModus, the setter passes the type to WDüFilter and reapplies the filter.
        ''' </summary>
        Public Property WDTyp As WDTypen
            Get
                Return _WdTyp
            End Get
            Set(value As WDTypen)
                _WdTyp = value
                WDüFilter.WDTyp = _WdTyp

                FilterAnwenden()
            End Set
        End Property
        Private _WdTyp As WDTypen = WDTypen.Alle
        ''' <summary>
        ''' Jahr 0, the default, means AktuellesJahr; the dialog always works on
        ''' DModell.AktuellerBetrieb.
        ''' </summary>
        Public Sub OnTierBestand(Optional Jahr As Integer = 0)
            Dim ViewModell As New vmTierbestand(If(Jahr = 0, AktuellesJahr, Jahr), DModell.AktuellerBetrieb)
            Dim fwp As New fwpTierbestand
            fwp.DataContext = ViewModell
            fwp.ShowDialog()
        End Sub

        ''' <summary>
        ''' The only effect here is hiding the extended new-entry area.
        ''' </summary>
        Public Overrides Sub OnBestandFortschreiben()
            ZeigeErweitertesNeu = False
        End Sub

    End Class

    ''' <summary>
    ''' Row view model pairing a Zwischenfrucht with a stock value. Only Bestand raises
    ''' PropertyChanged; LetztesJahr does not.
    ''' </summary>
    Public Class VMZfListElement
        Inherits ViewModellMaster

        Public Property Daten As Zwischenfrucht

        Public Property Bestand As Double?
            Get
                Return _Bestand
            End Get
            Set(value As Double?)
                _Bestand = value
                OnPropertyChanged("Bestand")
            End Set
        End Property
        Private _Bestand As Double?

        Public Property LetztesJahr As Integer?
    End Class

    ''' <summary>
    ''' Edit view model for a Zwischenfrucht that mirrors vmWDünger. It uses units of the Saatgut
    ''' area, ItemCheck for Name and Leguminosenanteil, and the indexer for the two units.
    ''' </summary>
    Public Class VMZwischenfrucht
        Inherits ViewModellMaster
        Implements ComponentModel.IDataErrorInfo

        Public Property Daten As Zwischenfrucht

        Public ReadOnly Property DosierEHListe As List(Of Einheit)
            Get
                Return DModell.Stammdaten.DosierEH.EinheitenListe(Einheiten.EinheitBereich.Saatgut, False)
            End Get
        End Property

        Public ReadOnly Property PreisEHListe As List(Of Einheit)
            Get
                Return DModell.Stammdaten.PreisEH.EinheitenListe(Einheiten.EinheitBereich.Saatgut, False)
            End Get
        End Property

        Public Property PreisEH As Einheit
            Get
                Return Daten.PreisEH
            End Get
            Set(value As Einheit)
                Daten.PreisEH = value
                OnPropertyChanged("PreisEH")
                OnPropertyChanged("Preis")
            End Set
        End Property
        Public Property Preis As Double?
            Get
                Return Daten.Preis
            End Get
            Set(value As Double?)
                Daten.Preis = value
            End Set
        End Property

        Public Property DosierEH As Einheit
            Get
                Return Daten.DosierEH
            End Get
            Set(value As Einheit)
                Daten.DosierEH = value
                OnPropertyChanged("DosierEH")
            End Set
        End Property
        ''' <summary>
        ''' All four flags start False and DatenOK needs all of them, so each field has to be
        ''' checked once before the data counts as complete.
        ''' </summary>
        Private bName, bDosierEH, bPreisEH, bLegu As Boolean

        Public Function ItemCheck(columName As String) As String
            Dim Meldung As String = ""
            Select Case columName
                Case "Name"
                    bName = Prüfen.WertCheck(Daten.Name, Meldung, 3, False, False, Nothing, 0, False)
                Case "Preis"

                ' The legume share is required only for records that are not standard; for
                ' standard records bLegu is True without looking at the value.
                Case "Leguminosenanteil"
                    If IstStandard Then
                        bLegu = True
                    Else
                        If Daten.Leguminosenanteil.HasValue Then
                            bLegu = True
                        Else
                            bLegu = False
                            Meldung = "Wert eingeben"
                        End If
                    End If
            End Select
            OnPropertyChanged("DatenOK")
            Return Meldung
        End Function

        ''' <summary>
        ''' Looks up the value for Daten.Id with GetValueFromUUID and treats the record as standard
        ''' when that value is numeric and below 1000. For example, 250 gives True and 1200 gives
        ''' False. With no Id or no value, the result is False.
        ''' </summary>
        Public ReadOnly Property IstStandard As Boolean
            Get
                Dim Wert As Object = Nothing

                If Daten.Id.HasValue Then Wert = GetValueFromUUID(Daten.Id.Value)

                Return Wert IsNot Nothing AndAlso
                    IsNumeric(Wert) AndAlso
                    Wert < 1000
            End Get
        End Property

        ReadOnly Property DatenOK As Boolean
            Get
                Return bName And bLegu And bDosierEH And bPreisEH
            End Get
        End Property

        ''' <summary>
        ''' Only the two units are validated here. bName and bLegu change only through ItemCheck, so
        ''' DatenOK depends on ItemCheck being called for those fields too.
        ''' </summary>
        Public Default ReadOnly Property Item(columnName As String) As String Implements IDataErrorInfo.Item
            Get
                Dim Meldung As String = ""
                Select Case columnName
                    Case "DosierEH"
                        bDosierEH = Prüfen.WertCheck(DosierEH, Meldung, 0, False, False, PreisEH, 0, False)
                        If bDosierEH AndAlso Not bPreisEH Then
                            OnPropertyChanged("PreisEH")
                        End If
                    Case "PreisEH"
                        bPreisEH = Prüfen.WertCheck(PreisEH, Meldung, 0, False, False, DosierEH, 0, False)
                        If bPreisEH AndAlso Not bDosierEH Then
                            OnPropertyChanged("DosierEH")
                        End If
                    Case "Preis"

                End Select


                OnPropertyChanged("DatenOK")
                Return Meldung
            End Get
        End Property

        Public ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
            Get
                Throw New NotImplementedException()
            End Get
        End Property
    End Class


End Namespace
