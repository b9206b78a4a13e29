' Loads plant protection products from the table tblPsMittelliste into PsMittel objects, which are
' kept in a dictionary keyed by Guid. Each product carries approval dates, bitmasks for hazard
' classes and action areas, a copper content and its indications. The loader's constructor maps
' properties to columns, and ElementIsCreated finishes each newly built object from its row. Init
' and UpdateElement then turn ReferenzMittelId into the ReferenzMittel object, so the referenced
' product must already be in PSListe. PsMittel.Speichern gathers its own queries and those of its
' indications and runs them on a background task.
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports Datenmodel.Stammdaten
Imports Datenmodel.Stammdaten.GefahrenKlassen
Imports System.Runtime.CompilerServices
Imports Datenmodel.Stammdaten.PSWirkbereiche
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.PSWirkstoffGehalte
Imports Datenmodel.GrundDaten.Kontakte
Imports Datenmodel.Stuff.KeyFunktionen

Namespace Betriebsmittel
Public Class Pflanzenschutzmittel
    Inherits DatenMaster
    ''' <summary>
    ''' Reference lookups in this class index this dictionary directly by ReferenzMittelId, so a
    ''' product's reference Id must be present as a key.
    ''' </summary>
    Public Property PSListe As New ObservableDictionary(Of Guid, PsMittel)


    ''' <summary>
    ''' Returns Nothing for objects without an Id. If a product with the same Id is already loaded,
    ''' the new object takes over that product's Indikationen and WirkstoffListe collection
    ''' instances, so children loaded earlier are not lost on reload. An empty ReferenzMittelId
    ''' defaults to the product's own Id, which marks it as not a parallel import.
    ''' </summary>
    Protected Overrides Function ElementIsCreated(o2 As Object, row As DataRow) As Object
        Dim Mittel As PsMittel = o2
        If Not Mittel.Id.HasValue Then Return Nothing
        If PSListe.ContainsKey(Mittel.Id.Value) Then
            Dim altmittel As PsMittel = PSListe(Mittel.Id.Value)
            Mittel.Indikationen = altmittel.Indikationen
            Mittel.WirkstoffListe = altmittel.WirkstoffListe
        End If

        ' In the AccessAlt layout, units and price scaling come from the Mengeneinheit column
        ' rather than from the mapped unit columns.
        If Tabelle.AccessAlt Then ElementCreatedAccess(o2, row)

        If Mittel.ReferenzMittelId = Guid.Empty Then Mittel.ReferenzMittelId = Mittel.Id
        ' Init resolves the reference again after all rows are loaded.
        If Mittel.ReferenzMittel Is Nothing Then Mittel.ReferenzMittel = PSListe(Mittel.ReferenzMittelId)
        Return Mittel

    End Function


    ''' <summary>
    ''' One Mengeneinheit code drives both the dosing unit and the price unit, and code 5 is
    ''' remapped to 6 before the lookup. The stored price is then scaled by the price unit's factor.
    ''' For example, a price of 10 with a factor of 1000 becomes 10000.
    ''' </summary>
    Private Sub ElementCreatedAccess(o2 As Object, row As DataRow)
        Dim Mittel As PsMittel = o2
        Dim dbeh As Integer = getDBItem(row, "Mengeneinheit", Nothing)
        If dbeh = 5 Then dbeh = 6
        Mittel.DosierEH = Datenmodel.Stammdaten.DosierEH.getEinheit(dbeh)
        Mittel.PreisEH = Datenmodel.Stammdaten.PreisEH.getEinheit(dbeh)
        If Mittel.GrundPreis IsNot Nothing Then Mittel.GrundPreis *= Mittel.PreisEH.Faktor
    End Sub

    ''' <summary>
    ''' The references are resolved only after the base load succeeds, because by then every product
    ''' is in PSListe. A product whose ReferenzMittelId equals its Id points to itself.
    ''' </summary>
    Public Overrides Function Init() As Boolean
        If Not MyBase.Init Then Return False
        For Each PSM In PSListe.Values
            If Not PSM.Id = PSM.ReferenzMittelId Then
                PSM.ReferenzMittel = PSListe(PSM.ReferenzMittelId)
            Else : PSM.ReferenzMittel = PSM
            End If
        Next
        Return True
    End Function


    ''' <summary>
    ''' Re-resolves the reference only for parallel imports, before the base update runs.
    ''' Self-referencing products keep their current reference.
    ''' </summary>
    Friend Overrides Sub UpdateElement(o As Object)
        Dim PSM As PsMittel = o
        If Not PSM.Id = PSM.ReferenzMittelId Then PSM.ReferenzMittel = PSListe(PSM.ReferenzMittelId)
        MyBase.UpdateElement(o)
    End Sub
    Sub New(Datenmodel As Daten)
        MyBase.New(Datenmodel)
        HauptKlasse = True
        Variablenname = "PSListe"
        MyType = GetType(PsMittel)
        _datenArt = UUIDArt.Pflanzenschutzmittel
        ' Both Id and PSNummer read the column PsNr, the first as a UUID of the product kind and
        ' the second as text of up to 20 characters.
        Tabelle = New Datenbank.Tabelle(Me, "PSMittel", "tblPsMittelliste",
                      New Dictionary(Of String, Spalte) From
                      {{"Id", New Spalte("PsNr", Datenbank.DatenArt.UUID, UUIDArt.Pflanzenschutzmittel, Nothing, False, False)},
                      {"PSNummer", New Spalte("PsNr", Datenbank.DatenArt.VARCHAR(20))},
                       {"geloescht", New Spalte("Ausblenden", Datenbank.DatenArt.BOOL)},
                           {"Name", New Spalte("PsMittelName", Datenbank.DatenArt.VARCHAR(50))},
                           {"GrundPreis", New Spalte("Preis", Datenbank.DatenArt.DOUBLE_)},
                          {"DosierEH", New Spalte("", Datenbank.DatenArt.INT, UUIDArt.Stammdaten, Nothing, False, False)},
                          {"PreisEH", New Spalte("", Datenbank.DatenArt.INT, UUIDArt.Stammdaten, Nothing, False, False)},
                           {"PSMEndeStatus", New Spalte("", Datenbank.DatenArt.INT, UUIDArt.Stammdaten, Nothing, False, False)},
                          {"CuGehalt", New Spalte("CuGehalt", Datenbank.DatenArt.DOUBLE_)},
                          {"ReferenzMittelId", New Spalte("Referenzmittel", Datenbank.DatenArt.UUID, UUIDArt.Pflanzenschutzmittel, Nothing, False, False)},
                          {"Hersteller", New Spalte("", Datenbank.DatenArt.UUID, UUIDArt.Kontakt, "Id", False, False)},
                          {"EinsatzZeit", New Spalte("EinsatzZeit", Datenbank.DatenArt.INT)},
                          {"Datenstand", New Spalte("Datenstand", Datenbank.DatenArt.DATETIME)},
                                                    {"Aufbrauchfrist", New Spalte("", Datenbank.DatenArt.DATETIME)},
                          {"Zulassungsende", New Spalte("Zulassungsende", Datenbank.DatenArt.DATETIME)},
                          {"Gefahrenklasse", New Spalte("Gefahrenklasse", Datenbank.DatenArt.INT)},
                          {"WirkbereichsWert", New Spalte("Wirkungsgruppe", Datenbank.DatenArt.INT)},
                           {"AusPSMListe", New Spalte("AusPSMListe", Datenbank.DatenArt.BOOL)},
                                                     {"AppAngelegt", New Spalte("", Datenbank.DatenArt.BOOL)},
                           {"Beizmittel", New Spalte("Beizmittel", Datenbank.DatenArt.BOOL)},
                                                    {"Vorratsschutz", New Spalte("", Datenbank.DatenArt.BOOL)},
                                                    {"Granulat", New Spalte("", Datenbank.DatenArt.BOOL)},
                           {"Anwendungsverbot", New Spalte("Anwendungsverbot", Datenbank.DatenArt.BOOL)}
                           }, False, Nothing)

    End Sub


End Class

''' <summary>
''' One plant protection product. Several of its getters are derived values that depend on
''' parent.Datenmodel, so parent must be set before they are read.
''' </summary>
Public Class PsMittel
    Inherits BetriebsmittelElementMaster

    ''' <summary>
    ''' Bits von WirkbereichsWert, gleich den Ids in Stammdaten.PSWirkbereiche
    ''' </summary>
    <Flags>
    Public Enum Wirkbereichswerte
        Herbizid = 1
        Fungizid = 2
        Insektizid = 4
    End Enum


    Sub New(P As DatenMaster)

        parent = P

    End Sub

    ''' <summary>
    ''' The base is called with ausfuehren False, so its queries are collected but not run. When
    ''' ausfuehren is True, the combined list is sent to Datenmodel.Query on a task that is not
    ''' awaited. The list returns at once, so callers cannot rely on the queries having finished.
    ''' </summary>
    Public Overrides Function Speichern(Optional ausfuehren As Boolean = True, Optional childs As Boolean = True, Optional speichernVorgaenger As List(Of Object) = Nothing) As List(Of Datenbank.Query)
        Dim sl = MyBase.Speichern(False, childs, speichernVorgaenger)


        If childs Then
            For Each item As PsIndikation In Indikationen
                sl.AddRange(item.Speichern(False, childs, speichernVorgaenger))
            Next
        End If

        If ausfuehren Then
            Task.Run(Function() parent.Datenmodel.Query(sl, False))
            Return sl
        Else
            Return sl
        End If

    End Function


    Public Property PSNummer As String
    Private _Zulassungsende As Date?
    ''' <summary>
    ''' Also raises a change for ZulassungsFarbewert, because the colour is derived from this date.
    ''' </summary>
    Public Property Zulassungsende As Date?
        Set(value As Date?)
            _Zulassungsende = value
            OnPropertyChanged("Zulassungsende")
            OnPropertyChanged("ZulassungsFarbewert")
        End Set
        Get
            Return _Zulassungsende
        End Get
    End Property
    Private _Datenstand As Date?
    ''' <summary>
    ''' For products from the PSM list that have no end status, on a client whose settings are
    ''' loaded, the getter returns the global PSDatenStand instead of the stored value.
    ''' </summary>
    Public Property Datenstand As Date?
        Set(value As Date?)
            _Datenstand = value
        End Set
        Get

            If AusPSMListe AndAlso PSMEndeStatus Is Nothing AndAlso Not parent.Datenmodel.IstServer AndAlso parent.Datenmodel.AktuelleSettings IsNot Nothing Then Return parent.Datenmodel.AktuelleSettings.PSDatenStand
            Return _Datenstand

        End Get
    End Property

    Public Property Beizmittel As Boolean
    Public Property Granulat As Boolean
    Public Property WirkstoffListe As New ObservableCollection(Of PSWirkstoffGehalt)

    Private _Aufbrauchfrist As Date?
    ''' <summary>
    ''' An explicitly set deadline takes precedence. Otherwise, once the approval has ended, the
    ''' deadline is derived as the approval end plus 548 days. For example, an approval that ended
    ''' 10 days ago gives a deadline 538 days from now. Setting Nothing returns the property to the
    ''' derived value.
    ''' </summary>
    Public Property Aufbrauchfrist As Date?
        Set(value As Date?)

            _Aufbrauchfrist = value
        End Set
        Get
            If _Aufbrauchfrist IsNot Nothing Then Return _Aufbrauchfrist
            If Zulassungsende IsNot Nothing AndAlso Zulassungsende < Now Then Return DateAdd(DateInterval.Day, 548, Zulassungsende.Value)
            Return Nothing

        End Get


    End Property
    ''' <summary>
    ''' With an explicit deadline, the colour is Green while the approval still runs, Red once the
    ''' deadline has passed, and Gold otherwise. Without an explicit deadline, the days since the
    ''' approval ended decide: 600 days gives Red, 100 days gives Gold, and 0 or fewer gives Green.
    ''' With neither date set, the result is Nothing.
    ''' </summary>
    Public ReadOnly Property ZulassungsFarbewert As String
        Get
            If _Aufbrauchfrist IsNot Nothing Then
                If Zulassungsende IsNot Nothing AndAlso Zulassungsende > Now Then Return "Green"
                If _Aufbrauchfrist < Now Then Return "Red" Else Return "Gold"

            End If

            If Zulassungsende IsNot Nothing Then
                Dim tage As Long = DateDiff(DateInterval.Day, Zulassungsende.Value, Now.Date)

                If tage > 548 Then Return "Red" Else If tage > 0 Then Return "Gold" Else Return "Green"
            End If

            Return Nothing




        End Get
    End Property
    ''' <summary>
    ''' A bitmask over bits 0 to 19, where each set bit adds the hazard class mapped to that bit.
    ''' The getter sums the classes' Ids, so a value such as 5 reads back as 5 only if the mapped
    ''' Ids equal their bit values.
    ''' </summary>
    Public Property Gefahrenklasse As Integer
        Set(value As Integer)
            GefahrenSymbole.Clear()
            For x = 0 To 19
                If (2 ^ x) And value Then GefahrenSymbole.Add(Datenmodel.Stammdaten.GefahrenKlassen.MapObject(2 ^ x))
            Next
        End Set
        Get
            Dim w As Integer
            For Each gk In GefahrenSymbole
                w += gk.Id
            Next
            Return w
        End Get
    End Property
    Public ReadOnly Property GefahrenSymbole As New List(Of GefahrenKlasse)
    Public Property AppAngelegt As Boolean
#Region "Stammdaten"


    ''' <summary>
    ''' The content is computed from the active substances that appear in KupferWirkstoffe, adding
    ''' the rounded product of Menge and the copper factor for each. For example, Menge 500 with
    ''' factor 0.5 adds 250. A computed total above 0 wins, and otherwise the stored value is
    ''' returned. The setter only changes that fallback value.
    ''' </summary>
    Public Property CuGehalt As Double
        Get
            Dim _CuGehalt As Double = 0
            For Each Wirkstoffge In WirkstoffListe
                If Wirkstoffge.Wirkstoff IsNot Nothing AndAlso parent.Datenmodel.KupferGehalte.KupferWirkstoffe.Keys.Contains(Wirkstoffge.Wirkstoff.Id) Then
                    _CuGehalt += Math.Round(Wirkstoffge.Menge * parent.Datenmodel.KupferGehalte.KupferWirkstoffe(Wirkstoffge.Wirkstoff.Id))
                End If
            Next
            If _CuGehalt > 0 Then Return _CuGehalt
            Return __CuGehalt
        End Get
        Set(value As Double)
            __CuGehalt = value
        End Set
    End Property
    Private __CuGehalt As Double
    Public Property ReferenzMittelId As Guid
    Public Property ReferenzMittel As PsMittel
    Public Property Hersteller As Kontakt
    ''' <summary>
    ''' Works like Gefahrenklasse, but over bits 0 to 16 and mapped to action areas. For example, 3
    ''' yields Herbizid and Fungizid.
    ''' </summary>
    Public Property WirkbereichsWert As Integer
        Set(value As Integer)
            Wirkbereiche.Clear()
            For x = 0 To 16
                If (2 ^ x) And value Then Wirkbereiche.Add(Datenmodel.Stammdaten.PSWirkbereiche.MapObject(2 ^ x))
            Next
        End Set
        Get
            Dim w As Integer
            For Each wb In Wirkbereiche
                w += wb.Id
            Next
            Return w
        End Get
    End Property
    Public ReadOnly Property Wirkbereiche As New List(Of PSwirkbereich)

    Public Property AusPSMListe As Boolean

#End Region

    Public Property Anwendungsverbot As Boolean
    Public Property Vorratsschutz As Boolean
    Public Property EinsatzZeit As Integer

    Public Property PSMEndeStatus As StammdatenMaster.StammdatenElement


    ''' <summary>
    ''' False for products without their own reference, because ElementIsCreated sets an empty
    ''' ReferenzMittelId to the product's own Id.
    ''' </summary>
    Public ReadOnly Property IstParallelImport As Boolean
        Get
            Return Not ReferenzMittelId = Id
        End Get
    End Property
    Private WithEvents _IndiLi As New ObservableCollection(Of PsIndikation)

    Private Sub _IndiLi_CollectionChanged(sender As Object, e As NotifyCollectionChangedEventArgs) Handles _IndiLi.CollectionChanged

    End Sub

    ''' <summary>
    ''' The setter swaps the whole collection, which lets ElementIsCreated share a reloaded
    ''' product's list. Assigning the WithEvents field rebinds the CollectionChanged handler to the
    ''' new collection.
    ''' </summary>
    Public Property Indikationen As ObservableCollection(Of PsIndikation)
        Get
            Return _IndiLi
        End Get
        Set(value As ObservableCollection(Of PsIndikation))
            _IndiLi = value
        End Set
    End Property


    Public Property Auflagen As New ObservableCollection(Of PSAuflagenZuordnungen.PSAuflagenZuordnung)
    Public Overrides ReadOnly Property MittelTyp As MittelTypen
        Get
            Return MittelTypen.Pflanzenschutzmittel
        End Get
    End Property

End Class
End Namespace
