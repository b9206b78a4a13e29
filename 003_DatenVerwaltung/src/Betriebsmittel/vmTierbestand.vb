' Presents a farm's animal stock and its own farm manure quantities for one year, and derives the
' manure records from the animals. Two ListCollectionView instances over shared data collections
' are narrowed by filter objects that hold the year and farm. They are filtered again whenever
' their source list raises MapObjectChanged. The animal dialog and the soft delete save straight
' to the data model, while OnWDRechnen passes the filtered animals to WDBerechnen and writes each
' result into a matching or new start-quantity and manure record. The year's Jahreswert supplies
' the external water value that this calculation uses.
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.JahresWerte
Imports Datenmodel.GrundDaten.Betriebe
Imports Datenmodel
Imports Datenmodel.SharedTypes
Imports Datenmodel.Betriebsmittel
Imports System.ComponentModel
Imports System.Windows.Data
Imports DatenVerwaltung.Betriebsmittel.WDRechner
Namespace Betriebsmittel
Public Class vmTierbestand
    Inherits ViewModellMaster

    ''' <summary>
    ''' Jahreswert of the current farm and year; it backs FremdWasser and is found or created in the
    ''' constructor.
    ''' </summary>
    Private AktuellerJahresWert As Jahreswert

    ''' <summary>
    ''' Both views wrap the shared model collections, so they show live data once the constructor
    ''' has assigned their filter delegates.
    ''' </summary>
    Public Property TiereView As New ListCollectionView(DModell.Grunddaten.Tierbestand.Tierbestandsliste.DataCollection)
    Public Property WDView As New ListCollectionView(DModell.Betriebsmittel.JahresStartMengen.StartMengen.DataCollection)

    Public Sub New(Jahr As Integer, Betrieb As Betrieb)

        ' The filter objects must exist before FiltereTiere and FiltereWD run, because the
        ' delegates are bound to these instances.
        TierFilter = New TiereFilter With {.Betrieb = Betrieb, .Jahr = Jahr}
        EigenWDFilter = New EigeneWDFilter With {.Betrieb = Betrieb, .Jahr = Jahr}
        AktuellesJahr = Jahr
        AktuellerBetrieb = Betrieb
        FiltereTiere()
        FiltereWD()
        ' Matches the farm by reference identity and stops at the first entry for the year.
        For Each VF As Jahreswert In DModell.Grunddaten.JahresWerte.JahresWertListe.Values
            If CBool(VF.Betrieb Is AktuellerBetrieb) AndAlso VF.Jahr = AktuellesJahr Then
                AktuellerJahresWert = VF
                Exit For
            End If
        Next
        ' When no entry exists, a new Jahreswert is only set up here; it is saved the first time
        ' FremdWasser is assigned.
        If AktuellerJahresWert Is Nothing Then
            AktuellerJahresWert = New Jahreswert(DModell.Grunddaten.JahresWerte)
            AktuellerJahresWert.Jahr = AktuellesJahr
            AktuellerJahresWert.Betrieb = AktuellerBetrieb
        End If

    End Sub

    ''' <summary>
    ''' WithEvents lets the handlers below filter the views again each time an element of these
    ''' lists changes.
    ''' </summary>
    Private WithEvents _TierListe As Tierbestandsdaten = DModell.Grunddaten.Tierbestand
    Private WithEvents _JahresMengenListe As BetriebsmittelJahresStartMengen = DModell.Betriebsmittel.JahresStartMengen

    Private Sub _JahresMengenListe_MapObjectChanged(Id As Guid) Handles _JahresMengenListe.MapObjectChanged
        FiltereWD()
    End Sub
    Private Sub _TierListe_MapObjectChanged(ID As Guid) Handles _TierListe.MapObjectChanged
        FiltereTiere()
    End Sub
    Private Sub FiltereTiere()
        ' Assigning Filter again makes the ListCollectionView refresh, which picks up items that
        ' were added or changed since the last pass.
        TiereView.Filter = AddressOf TierFilter.Filter
    End Sub
    Private Sub FiltereWD()
        WDView.Filter = AddressOf EigenWDFilter.Filter
    End Sub
    ''' <summary>
    ''' Reads WasserGuelle truncated to Integer; each assignment saves the Jahreswert at once.
    ''' </summary>
    Public Property FremdWasser As Integer
        Get
            Return CInt(AktuellerJahresWert.WasserGuelle)
        End Get
        Set(value As Integer)
            AktuellerJahresWert.WasserGuelle = value
            AktuellerJahresWert.Speichern(True)
        End Set
    End Property

#Region "Tierbestand"


    ''' <summary>
    ''' True when the filtered view holds at least one visible animal entry for this farm and year.
    ''' </summary>
    ReadOnly Property TiereEingetragen As Boolean
        Get
            Return TiereView.Count > 0
        End Get
    End Property

    Private TierFilter As TiereFilter

    ''' <summary>
    ''' Accepts only Tierbestand items of the given year that are marked Anzeigen and whose Betrieb
    ''' is the same object as the filter's.
    ''' </summary>
    Private Class TiereFilter
        Public Jahr As Integer
        Public Betrieb As Betrieb
        Public Function Filter(item As Object) As Boolean
            Dim it As Tierbestandsdaten.Tierbestand = TryCast(item, Tierbestandsdaten.Tierbestand)
            Return it IsNot Nothing AndAlso it.Jahr = Jahr AndAlso it.Anzeigen AndAlso CBool(it.Betrieb Is Betrieb)
        End Function
    End Class


#End Region

#Region "Eigene WD's"

    Private EigenWDFilter As EigeneWDFilter


    ''' <summary>
    ''' True when the own-manure view shows at least one entry.
    ''' </summary>
    ReadOnly Property HatAnfallListe As Boolean
        Get
            Return WDView.Count > 0
        End Get
    End Property

    ''' <summary>
    ''' Accepts start quantities whose Mittel is a WirtschaftsDuenger with a type Id of at most 100.
    ''' AlleWerteErmitteln also admits hidden and zero-quantity records, which OnWDRechnen needs so
    ''' it can reuse them.
    ''' </summary>
    Private Class EigeneWDFilter
        Public Jahr As Integer
        Public Betrieb As Betrieb
        Public AlleWerteErmitteln As Boolean
        Public Function Filter(item As Object) As Boolean
            Dim it As BetriebsmittelJahresStartMengen.BetriebsmittelJahresStartMenge = TryCast(item, BetriebsmittelJahresStartMengen.BetriebsmittelJahresStartMenge)
            Dim wd As WirtschaftsDuenger = TryCast(it?.Mittel, WirtschaftsDuenger)
            If wd Is Nothing Then Return False
            If wd.WirtschaftsduengerTyp.Id > 100 Then Return False
            If AlleWerteErmitteln Then
                Return it IsNot Nothing AndAlso it.Jahr = Jahr AndAlso CBool(it.Betrieb Is Betrieb)
            Else
                ' In normal display mode a record must be visible and have a quantity above zero.
                Return it IsNot Nothing AndAlso it.Jahr = Jahr AndAlso it.Anzeigen AndAlso CBool(it.Betrieb Is Betrieb) AndAlso it.Menge > 0
            End If

        End Function
    End Class

#End Region

    Public Property AktuellesJahr As Integer
    Public Property AktuellerBetrieb As Betrieb
    Public Property AktuellesTier As Tierbestandsdaten.Tierbestand

    ''' <summary>
    ''' With Neu set, a fresh entry is prefilled with the current farm and year; otherwise the entry
    ''' for Id is looked up, and the method returns silently if none exists.
    ''' </summary>
    Public Sub OnTierEdit(Id As Guid?, Neu As Boolean)
        Dim TE As New vmTierEdit
        If Neu Then
            TE.Daten = New Tierbestandsdaten.Tierbestand(DModell.Grunddaten.Tierbestand)
            TE.Daten.Betrieb = AktuellerBetrieb
            TE.Daten.Jahr = AktuellesJahr
        Else
            AktuellesTier = DirectCast(DModell.Grunddaten.Tierbestand.GetElement(Id), Tierbestandsdaten.Tierbestand)
            If AktuellesTier Is Nothing Then Return
            ' The dialog edits the object returned by Clone, and that object is saved only when
            ' ShowDialog returns True.
            TE.Daten = CType(AktuellesTier.Clone, Tierbestandsdaten.Tierbestand)
            TE.Tierart = TE.Daten.Tierart
        End If
        TE.Daten.ViewModell = TE
        Dim vtie As New fwpTierEdit
        vtie.DataContext = TE
        If vtie.ShowDialog Then
            TE.Daten.Speichern(True)
            OnPropertyChanged("TiereEingetragen")
        End If
    End Sub

    ''' <summary>
    ''' Soft delete: after the confirmation from Prüfen.Rückfrage, the entry is flagged geloescht
    ''' and saved, not removed from the list.
    ''' </summary>
    Public Sub OnTierDelete(Id As Guid)
        AktuellesTier = DirectCast(DModell.Grunddaten.Tierbestand.GetElement(Id), Tierbestandsdaten.Tierbestand)
        If AktuellesTier Is Nothing Then Return
        If Not Prüfen.Rückfrage(AktuellesTier, "") Then Return

        AktuellesTier.geloescht = True
        AktuellesTier.Speichern(True)

    End Sub

    Public Sub OnWDRechnen()
        ' Errors are reported with a message; records saved before the failure stay saved.
        Try

            Dim Rechner As New WDBerechnen
            Rechner.FremdWasser = FremdWasser
            ' Each visible animal needs a Tierart with a BwCode; one bad entry aborts the run
            ' before anything is calculated or saved.
            For Each T As Tierbestandsdaten.Tierbestand In TiereView
                If T.Tierart IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(T.Tierart.BwCode) Then
                    Rechner.BestandsListe.Add(T)
                Else
                    MsgBox("Tierdaten sind nicht korrekt", MsgBoxStyle.Information, "ProFlura")
                    Return
                End If
            Next

            Rechner.Rechnen()
            ' A separate filter in AlleWerteErmitteln mode collects every existing own-manure
            ' record of the year, hidden ones included, into a working list.
            Dim filter As New EigeneWDFilter With {.AlleWerteErmitteln = True, .Betrieb = AktuellerBetrieb, .Jahr = AktuellesJahr}
            Dim WDlist As New ListCollectionView(DModell.Betriebsmittel.JahresStartMengen.StartMengen.DataCollection)

            WDlist.Filter = AddressOf filter.Filter
            Dim AlleMengen As New List(Of BetriebsmittelJahresStartMengen.BetriebsmittelJahresStartMenge)
            For Each M As BetriebsmittelJahresStartMengen.BetriebsmittelJahresStartMenge In WDlist
                AlleMengen.Add(M)
            Next

            For Each WD As WDünger In Rechner.WDListe
                Dim Menge As BetriebsmittelJahresStartMengen.BetriebsmittelJahresStartMenge = Nothing
                Dim Jauche As Boolean = False
                Dim Bez As String
                Dim WDArt As Integer
                Dim neWD As WirtschaftsDuenger
                If WD.Typ = WDünger.DungTyp.Festmist Then
                    ' The DirectCast holds because the filter admitted only records whose Mittel
                    ' is a WirtschaftsDuenger. Solid manure uses type 2 and pasture droppings use
                    ' type 4.
                    Menge = AlleMengen.FirstOrDefault(Function(w) DirectCast(w.Mittel, WirtschaftsDuenger).WirtschaftsduengerTyp.Id = 2)
                    WDArt = 2
                    Bez = "Eigener Mist (" & AktuellesJahr & ")"
                ElseIf WD.Typ = WDünger.DungTyp.Weideanfall Then
                    Menge = AlleMengen.FirstOrDefault(Function(w) DirectCast(w.Mittel, WirtschaftsDuenger).WirtschaftsduengerTyp.Id = 4)
                    WDArt = 4
                    WD.TS = -100
                    Bez = "Dunganfall Weide (" & AktuellesJahr & ")"
                Else
                    ' The record is looked up by the type Id determined below.
                    If WD.EnthältGülle And WD.EnthältJauche = False Then
                        Bez = "Eigene Gülle (" & AktuellesJahr & ")"
                        WDArt = 1
                    ElseIf WD.EnthältJauche And WD.EnthältGülle = False Then
                        Bez = "Eigene Jauche (" & AktuellesJahr & ")"
                        Jauche = True
                        WDArt = 5
                    Else
                        Bez = "Eigene Gülle/Jauche (" & AktuellesJahr & ")"
                        WDArt = 6
                    End If
                    Menge = AlleMengen.FirstOrDefault(Function(w) DirectCast(w.Mittel, WirtschaftsDuenger).WirtschaftsduengerTyp.Id = WDArt)
                End If

                ' When no record exists, a new manure record and start quantity are created. Types
                ' 1, 5 and 6 get unit 21, and types 2 and 4 get unit 22.
                If Menge Is Nothing Then
                    'WD wird neu angelegt
                    neWD = New WirtschaftsDuenger(DModell.Betriebsmittel.Wirtschftsduenger)
                    neWD.WirtschaftsduengerTyp = DModell.Stammdaten.WirtschaftsduengerTyp.GetElement(WDArt)
                    neWD.CreateNewId()
                    neWD.Name = Bez
                    If WDArt = 1 Or WDArt = 5 Or WDArt = 6 Then
                        neWD.PreisEH = DModell.Stammdaten.PreisEH.getEinheit(21)
                        neWD.DosierEH = DModell.Stammdaten.DosierEH.getEinheit(21)
                    Else
                        neWD.PreisEH = DModell.Stammdaten.PreisEH.getEinheit(22)
                        neWD.DosierEH = DModell.Stammdaten.DosierEH.getEinheit(22)
                    End If
                    Menge = New BetriebsmittelJahresStartMengen.BetriebsmittelJahresStartMenge(DModell.Betriebsmittel.JahresStartMengen)
                    Menge.Betrieb = AktuellerBetrieb
                    Menge.Jahr = AktuellesJahr
                    Menge.Mittel = neWD
                Else
                    ' Removing the matched record from the working list marks it as in use.
                    ' Whatever is left after the loop was not produced in this run.
                    AlleMengen.Remove(Menge)
                    neWD = DModell.Betriebsmittel.Wirtschftsduenger.GetElement(Menge.Mittel.Id)
                End If
                Menge.Anzeigen = True
                Menge.Menge = WD.Menge
                Menge.Speichern(True)
                ' Loss and N-effect values are per unit of quantity without external water. For
                ' example, LagerVerlust 300 with Menge 1100 and FremdWasser 100 gives 300 / 1000 =
                ' 0.3.
                Dim LagerVerlust = Math.Round(WD.LagerVerlust / (WD.Menge - WD.FremdWasser), 1)
                Dim AusVerlust = Math.Round(WD.AusVerlust / (WD.Menge - WD.FremdWasser), 1)
                Dim NwirkAcker = Math.Round(WD.NwirkAcker / (WD.Menge - WD.FremdWasser), 0)
                Dim NwirkGrün = Math.Round(WD.NwirkGrün / (WD.Menge - WD.FremdWasser), 0)
                ' For liquid manure only, a NaN ratio (for example 0 / 0) is replaced by fixed
                ' fallback values.
                If Jauche Then
                    If Double.IsNaN(LagerVerlust) Then LagerVerlust = 30
                    If Double.IsNaN(AusVerlust) Then AusVerlust = 10
                    If Double.IsNaN(NwirkAcker) Then NwirkAcker = 90
                    If Double.IsNaN(NwirkGrün) Then NwirkGrün = 90
                End If
                Dim Mg = Math.Round(WD.Mg / WD.Menge, 2)
                Dim K = Math.Round(WD.K / WD.Menge, 2)
                Dim P = Math.Round(WD.P / WD.Menge, 2)
                If Mg + K + P = 0 Then WD.Menge = 0
                ' For example, Naus 500, Menge 100 and LagerVerlust 30 give 500 / 100 × 30 / 100 =
                ' 1.5.
                Dim NGehalt = Math.Round(WD.Naus / WD.Menge * LagerVerlust / 100, 2)
                Dim NTier As Double
                Try
                    ' Share of N not of plant origin, in percent. For example, Naus 10 and
                    ' NPflanzlich 3 give (1 - 0.3) × 100 = 70.
                    NTier = Math.Round(1 - WD.NPflanzlich / WD.Naus, 2) * 100
                Catch ex As Exception

                End Try
                ' Without any excreted N the animal share is set to 0.
                If WD.Naus = 0 Then NTier = 0

                Select Case WDArt
                    Case 5
                        neWD.BiogasTSAbbau = 0.6
                        neWD.BiogasGaerrest = 0.99
                    Case 2
                        neWD.BiogasTSAbbau = 0.54
                        neWD.BiogasGaerrest = 0.89
                    ' Types 1, 4 and 6 fall into this branch.
                    Case Else
                        neWD.BiogasTSAbbau = 0.6
                        neWD.BiogasGaerrest = 0.97
                End Select

                neWD.Betrieb = AktuellerBetrieb
                ' The name is set again for reused records too, so it carries the current year
                ' label.
                neWD.Name = Bez
                neWD.Anzeigen = True
                neWD.NGehalt = NGehalt
                neWD.PGehalt = P
                neWD.KGehalt = K
                neWD.MgGehalt = Mg
                neWD.NTier = NTier
                neWD.NwirkAcker = NwirkAcker
                neWD.NwirkGruenland = NwirkGrün
                ' Pasture droppings keep their existing TS, since their WD.TS was set to -100
                ' above.
                If Not WD.Typ = WDünger.DungTyp.Weideanfall Then neWD.TS = Math.Round(WD.TS / WD.Menge, 2)
                neWD.Jahr = AktuellesJahr
                neWD.Speichern(True)
            Next
            ' Records of this farm and year that this run did not reuse are hidden. Their manure
            ' record is hidden as well when its name contains the year, as the generated names do.
            For Each aMenge In AlleMengen
                If aMenge.Anzeigen = True AndAlso aMenge.Jahr = AktuellesJahr AndAlso CBool(aMenge.Betrieb Is AktuellerBetrieb) Then
                    If aMenge.Mittel.Name.Contains(AktuellesJahr.ToString) Then
                        aMenge.Mittel.Anzeigen = False
                        aMenge.Mittel.Speichern(True)
                    End If
                    aMenge.Anzeigen = False
                    aMenge.Speichern(True)
                End If
            Next
            ' Only this flag is raised; WDView itself is filtered again through the
            ' MapObjectChanged handler.
            OnPropertyChanged("HatAnfallListe")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "ProFlura")
        End Try
    End Sub


End Class
End Namespace
