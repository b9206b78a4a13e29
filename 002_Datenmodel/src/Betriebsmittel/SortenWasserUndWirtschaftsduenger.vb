' Defines the loaders for three kinds of operating resources: seed varieties, water sources and
' farm manures. Each loader derives from DatenMaster, gives the base its table layout in the
' constructor, and keeps its loaded elements in an ObservableDictionary keyed by Guid. The base
' calls ElementIsCreated for each row, so that override can fix up the element. When the table is
' in the legacy Access layout, ElementIsCreated also converts old unit codes, prices and manure
' IDs into the current model. KloneZuordnen links clones to varieties and must run after both
' lists are loaded.
Imports System.Collections.ObjectModel
Imports Datenmodel.Datenbank
Imports Datenmodel.GrundDaten
Imports Datenmodel.Stammdaten
Imports Datenmodel.Stuff

Namespace Betriebsmittel

#Region "Sorten"
    ''' <summary>
    ''' Loader for seed varieties; the element type is the nested Sorte class and the loaded
    ''' elements end up in SortenListe.
    ''' </summary>
    Public Class Sorten
        Inherits DatenMaster

        Public Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)

            ' Variablenname has to match the name of the dictionary property below, and MyType is
            ' the class built for each row.
            HauptKlasse = True
            Variablenname = "SortenListe"
            MyType = GetType(Sorten.Sorte)
            _datenArt = UUIDArt.Sorte
            ' Each dictionary key pairs an element property such as TKG or Keimfaehigkeit with a
            ' column in tblSorten; KulturGruppe points at the culture group's Id and is kept as a
            ' UUID.
            Tabelle = New Tabelle(Me, "Sorte", "tblSorten", New Dictionary(Of String, Spalte) From {
                                  {"Id", New Spalte("SortenID", DatenArt.UUID, UUIDArt.Sorte, Nothing, False, False)},
                                  {"geloescht", New Spalte("Ausblenden", DatenArt.BOOL)},
                                  {"Name", New Spalte("Bezeichnung", DatenArt.VARCHAR(50))},
                                  {"GrundPreis", New Spalte("Preis", DatenArt.DOUBLE_)},
                                  {"DosierEH", New Spalte("", DatenArt.INT, UUIDArt.Stammdaten, Nothing, False, False)},
                                  {"PreisEH", New Spalte("", DatenArt.INT, UUIDArt.Stammdaten, Nothing, False, False)},
                                  {"TKG", New Spalte("TKG", DatenArt.DOUBLE_)},
                                  {"Keimfaehigkeit", New Spalte("KF", DatenArt.DOUBLE_)},
                                  {"Gewichtung", New Spalte("Gewichtung", DatenArt.DOUBLE_)},
                                  {"KulturGruppe", New Spalte("Gruppe", DatenArt.UUID, UUIDArt.KulturGruppe, "Id", False, False)},
                                  {"Gruppe", New Spalte("Katalog", DatenArt.INT)}}, False, Nothing) ' datenart Integer ist falsch! wegen Fehler in Access... 
        End Sub

        ''' <summary>
        ''' Post-processes a freshly built Sorte; the legacy unit conversion only runs for old
        ''' Access data.
        ''' </summary>
        Protected Overrides Function ElementIsCreated(o2 As Object, row As DataRow) As Object

            With CType(o2, Sorte)
                ' Gruppe holds an integer catalogue key, so it is turned into a UUID before the
                ' culture group lookup; zero means no group and leaves KulturGruppe unset.
                If .Gruppe <> 0 Then .KulturGruppe = Datenmodel.Grunddaten.KulturGruppen(KeyFunktionen.GetUUIDfromValue(UUIDArt.KulturGruppe, .Gruppe, Nothing).Value)

                If Tabelle.AccessAlt Then
                    ' The legacy table stores one shared unit code, from which both the dosing
                    ' unit and the price unit are derived.
                    Dim EHit As Integer = getDBItem(row, "Einheit", Nothing)

                    Dim newEH As Integer
                    ' Translates old unit codes into current unit IDs: 0 and 5 stay as they are, 1
                    ' becomes 2, 2 becomes 24, 3 and 6 become 6, and 4 becomes 18. Any other code
                    ' leaves newEH at 0.
                    Select Case EHit
                        Case 0, 5
                            newEH = EHit
                        Case 1
                            newEH = 2
                        Case 2
                            newEH = 24
                        Case 3, 6
                            newEH = 6
                        Case 4
                            newEH = 18
                    End Select

                    .DosierEH = Datenmodel.Stammdaten.DosierEH.getEinheit(newEH)
                    .PreisEH = Datenmodel.Stammdaten.PreisEH.getEinheit(newEH)
                    ' The legacy price is scaled by the new price unit's factor. A factor of 1000
                    ' turns a stored 0.5 into 500, and a missing price stays Nothing.
                    If .GrundPreis IsNot Nothing Then .GrundPreis *= .PreisEH.Faktor

                End If

            End With

            Return o2
        End Function

        ''' <summary>
        ''' A single seed variety; MittelTyp is fixed to Saatgut, and Klone stays Nothing until
        ''' KloneZuordnen assigns at least one clone to it.
        ''' </summary>
        Public Class Sorte
            Inherits BetriebsmittelElementMaster

            Public Property TKG As Double
            Public Property Keimfaehigkeit As Double

            Public Property KulturGruppe As Datenmodel.GrundDaten.KulturGruppen.KulturGruppe
            ''' <summary>
            ''' Defaults to 1 so that a row with no weighting still counts with full weight.
            ''' </summary>
            Public Property Gewichtung As Double = 1
            Public Property Gruppe As Integer

            Public Overrides ReadOnly Property MittelTyp As MittelTypen
                Get
                    Return MittelTypen.Saatgut
                End Get
            End Property

            Public Property Klone As ObservableCollection(Of Datenmodel.Betriebsmittel.SortenKlone.SortenKlon)

            Sub New(P As DatenMaster)
                parent = P
            End Sub


        End Class

        ''' <summary>
        ''' Walks every loaded clone and adds it to the Klone collection of its Sorte, creating the
        ''' collection on first use. Clones without a Sorte are skipped, and running this twice adds
        ''' each clone twice.
        ''' </summary>
        Public Sub KloneZuordnen()
            For Each x1 In Datenmodel.Betriebsmittel.Klone.KlonListe.Values
                If x1.Sorte IsNot Nothing Then
                    If x1.Sorte.Klone Is Nothing Then
                        x1.Sorte.Klone = New ObservableCollection(Of SortenKlone.SortenKlon)
                    End If
                    x1.Sorte.Klone.Add(x1)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Holds all loaded varieties keyed by their Guid.
        ''' </summary>
        Public Property SortenListe As New ObservableDictionary(Of Guid, Sorte)


    End Class
#End Region


#Region "Wasser"

    ''' <summary>
    ''' Loader for water sources, built from tblWasser; each element is a Wasser.
    ''' </summary>
    Public Class Wasserherkunft
        Inherits DatenMaster

        Public Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)

            HauptKlasse = True
            Variablenname = "WasserListe"
            MyType = GetType(Datenmodel.Betriebsmittel.Wasser)
            _datenArt = UUIDArt.Wasser
            ' Trinkwasser has no legacy column name, so old Access rows leave it at its default of
            ' False.
            Tabelle = New Tabelle(Me, "Wasserherkunft", "tblWasser", New Dictionary(Of String, Spalte) From {
                                  {"Id", New Spalte("IDWQ", DatenArt.UUID, UUIDArt.Wasser, Nothing, False, False)},
                                  {"geloescht", New Spalte("Ausblenden", DatenArt.BOOL)},
                                  {"Name", New Spalte("Wasserquelle", DatenArt.VARCHAR(50))},
                                  {"GrundPreis", New Spalte("PreisWasser", DatenArt.DOUBLE_)},
                                  {"DosierEH", New Spalte("", DatenArt.INT, UUIDArt.Stammdaten, Nothing, False, False)},
                                  {"PreisEH", New Spalte("", DatenArt.INT, UUIDArt.Stammdaten, Nothing, False, False)},
                                  {"Trinkwasser", New Spalte("", DatenArt.BOOL)}}, False, Nothing)
        End Sub

        ''' <summary>
        ''' For legacy Access data, each water source gets unit 21 for both dosing and price.
        ''' </summary>
        Protected Overrides Function ElementIsCreated(o2 As Object, row As DataRow) As Object
            If Tabelle.AccessAlt Then
                With CType(o2, Wasser)
                    .DosierEH = Datenmodel.Stammdaten.DosierEH.GetElement(21)
                    .PreisEH = Datenmodel.Stammdaten.PreisEH.GetElement(21)

                    ' The legacy price is divided by 1000 to fit the new unit; for example, a
                    ' stored 2.5 becomes 0.0025.
                    If .GrundPreis IsNot Nothing Then .GrundPreis /= 1000
                End With
            End If

            Return o2
        End Function

        Public Property WasserListe As New ObservableDictionary(Of Guid, Wasser)

    End Class

    ''' <summary>
    ''' A water source element whose MittelTyp is always Wasser.
    ''' </summary>
    Public Class Wasser
        Inherits BetriebsmittelElementMaster

        Public Property Trinkwasser As Boolean

        Sub New(P As DatenMaster)
            parent = P
        End Sub

        Public Overrides ReadOnly Property MittelTyp As MittelTypen
            Get
                Return MittelTypen.Wasser
            End Get
        End Property

    End Class

#End Region

#Region "Dünger"

    ''' <summary>
    ''' Loader for farm manures from tblWirtschaftsdünger; it also sets up an OrganischeMaterialien
    ''' view over the same elements in Init.
    ''' </summary>
    Public Class WirschaftsduengerListe
        Inherits DatenMaster

        Public Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)

            HauptKlasse = True
            Variablenname = "WDListe"
            MyType = GetType(WirtschaftsDuenger)
            _datenArt = UUIDArt.Wirtschaftdünger
            ' The nutrient columns NGehalt through MgGehalt, TS and the N availability values map
            ' directly onto legacy columns. Type, farm, year and the biogas factors have no legacy
            ' column and are filled in ElementIsCreated.
            Tabelle = New Tabelle(Me, "", "tblWirtschaftsdünger", New Dictionary(Of String, Spalte) From {
                                  {"Id", New Spalte("OrgDüngerID", DatenArt.UUID, UUIDArt.Wirtschaftdünger, Nothing, False, False)},
                                  {"geloescht", New Spalte("Ausblenden", DatenArt.BOOL)},
                                  {"Name", New Spalte("OrgDünger", DatenArt.VARCHAR(50))},
                                  {"GrundPreis", New Spalte("Preis", DatenArt.DOUBLE_)},
                                  {"DosierEH", New Spalte("", DatenArt.INT, UUIDArt.Stammdaten, Nothing, False, False)},
                                  {"PreisEH", New Spalte("", DatenArt.INT, UUIDArt.Stammdaten, Nothing, False, False)},
                                  {"WirtschaftsduengerTyp", New Spalte("", DatenArt.INT, UUIDArt.Stammdaten, Nothing, False, False)},
                                  {"Betrieb", New Spalte("", DatenArt.UUID, UUIDArt.Betrieb, "Id", False, False)},
                                  {"Jahr", New Spalte("", DatenArt.INT)},
                                  {"NGehalt", New Spalte("NGehalt", DatenArt.DOUBLE_)},
                                  {"NH4Gehalt", New Spalte("NH4N", DatenArt.DOUBLE_)},
                                  {"PGehalt", New Spalte("PGehalt", DatenArt.DOUBLE_)},
                                  {"KGehalt", New Spalte("KGehalt", DatenArt.DOUBLE_)},
                                  {"MgGehalt", New Spalte("MgGehalt", DatenArt.DOUBLE_)},
                                  {"BiogasTSAbbau", New Spalte("", DatenArt.DOUBLE_)},
                                  {"BiogasGaerrest", New Spalte("", DatenArt.DOUBLE_)},
                                  {"TS", New Spalte("TS", DatenArt.DOUBLE_)},
                                  {"NTier", New Spalte("NTier", DatenArt.DOUBLE_)},
                                  {"NwirkAcker", New Spalte("NVerfügA", DatenArt.DOUBLE_)},
                                  {"NwirkGruenland", New Spalte("NVerfüg", DatenArt.DOUBLE_)},
                                  {"ReferenzTyp", New Spalte("BWCode", DatenArt.VARCHAR(8), UUIDArt.Stammdaten, Nothing, False, False)}}, False, Nothing)
            ' The table name was passed empty above, so it is set here to the lower-cased class
            ' name, wirtschaftsduenger.
            Tabelle.Name = NameOf(WirtschaftsDuenger).ToLower
            ' Only an exact WirschaftsduengerListe registers the table and creates it in a
            ' non-legacy database; subclasses skip this step.
            If Me.GetType = GetType(WirschaftsduengerListe) Then
                Tabelle.parent.addToMap(Tabelle)
                If Tabelle.DatenbankArt <> DatenbankArt.AccessAlt Then Tabelle.create()

            End If


        End Sub

        Protected Overrides Function ElementIsCreated(o2 As Object, row As DataRow) As Object
            With CType(o2, WirtschaftsDuenger)
                ' Every manure gets type 99 if the row gave no type; legacy rows may overwrite
                ' this further down.
                If .WirtschaftsduengerTyp Is Nothing Then .WirtschaftsduengerTyp = Datenmodel.Stammdaten.WirtschaftsduengerTyp.GetElement(99)


                If Tabelle.AccessAlt Then
                    Dim id As Integer = getDBItem(row, "OrgDüngerID", Nothing)

                    With CType(o2, WirtschaftsDuenger)

                        Dim org = getDBItem(row, "ImportID", Nothing)
                        ' A positive numeric ImportID registers the element in OrgMatImportID
                        ' under that number, so that other imports can find it by the old key.
                        If IsNumeric(org) AndAlso org > 0 Then Datenmodel.Betriebsmittel.OrgMatImportID(CInt(org)) = o2


                        Dim EHit As Object = getDBItem(row, "Einheit", Nothing)
                        If EHit IsNot Nothing Then
                            If .DosierEH Is Nothing Then
                                .DosierEH = Datenmodel.Stammdaten.DosierEH.GetElement(0)
                                .PreisEH = Datenmodel.Stammdaten.PreisEH.GetElement(0)
                            End If
                            ' The unit text only matters when the dosing unit is still the id 0
                            ' element. The text "m³" selects unit 21, and any other text selects
                            ' unit 22.
                            If .DosierEH.Id = 0 Then
                                If EHit = "m³" Then
                                    .DosierEH = Datenmodel.Stammdaten.DosierEH.getEinheit(21)
                                    .PreisEH = Datenmodel.Stammdaten.PreisEH.getEinheit(21)
                                Else
                                    .DosierEH = Datenmodel.Stammdaten.DosierEH.getEinheit(22)
                                    .PreisEH = Datenmodel.Stammdaten.PreisEH.getEinheit(22)
                                End If
                            End If

                        End If
                    End With

                    If .GrundPreis IsNot Nothing Then .GrundPreis /= 1000

                    ' x collects the manure type derived from the legacy ID and is only written to
                    ' the element at the end.
                    Dim x As Stammdaten.StammdatenMaster.StammdatenElement = Datenmodel.Stammdaten.WirtschaftsduengerTyp.GetElement(0)


                    ' Legacy IDs 1 to 100 are standard entries of type 0. IDs 100000 to 300000 are
                    ' six-digit farm-specific entries that encode the year, the farm and the type.
                    ' Every other ID gets type 99.
                    Select Case id
                        Case 1 To 100
                            x = Datenmodel.Stammdaten.WirtschaftsduengerTyp.GetElement(0)
                        Case 100000 To 300000

                            ' For ID 231234, digits three to five give "123", ID \ 10000 gives 23,
                            ' which is added to 2000 for Jahr, and the last digit gives type 4.
                            Dim strID = id.ToString.Substring(2, 3)
                            Dim giz = id \ 10000
                            .Jahr = 2000 + giz
                            Dim zusatzID As Integer = id Mod 10
                            Dim ref As Integer = strID

                            ' Farm references starting with 9, or equal to 28, 156 or 412, get
                            ' type 104 and reference type "gäfl", and their farm number is
                            ' shifted. For example, 912 becomes 12 and 28 becomes 128.
                            If strID.StartsWith("9") Or ref = 28 Or ref = 156 Or ref = 412 Then
                                x = Datenmodel.Stammdaten.WirtschaftsduengerTyp.GetElement(104) 'giz
                                .ReferenzTyp = Datenmodel.Stammdaten.ReferenzTyp.GetElement("gäfl")
                                If ref > 900 Then ref -= 900 Else ref += 100
                            Else
                                x = Datenmodel.Stammdaten.WirtschaftsduengerTyp.GetElement(zusatzID)
                            End If


                            ' The adjusted ref is converted into a farm UUID for the Betrieb
                            ' lookup.
                            .Betrieb = Datenmodel.Grunddaten.Betriebe(KeyFunktionen.GetUUIDfromValue(UUIDArt.Betrieb, ref, Nothing).Value)
                        Case Else
                            x = Datenmodel.Stammdaten.WirtschaftsduengerTyp.GetElement(99)

                    End Select

                    ' Sets the biogas dry-matter degradation and digestate factors from the legacy
                    ' ID. For farm-specific IDs the last digit decides, and final digits 0 or 5 to
                    ' 9 keep whatever values the row loaded.
                    Select Case id
                        Case 1 To 33
                            .BiogasTSAbbau = 0.6
                            .BiogasGaerrest = 0.97
                        Case 34 To 37, 44 To 50
                            .BiogasTSAbbau = 0.59
                            .BiogasGaerrest = 0.79
                        Case 38, 39, 42
                            .BiogasTSAbbau = 0.54
                            .BiogasGaerrest = 0.89
                        Case 40, 41
                            .BiogasTSAbbau = 0.71
                            .BiogasGaerrest = 0.93
                        Case 43
                            .BiogasTSAbbau = 0.62
                            .BiogasGaerrest = 0.79
                        Case 51, 52
                            .BiogasTSAbbau = 0.62
                            .BiogasGaerrest = 0.79
                        Case 53 To 55
                            .BiogasTSAbbau = 0.6
                            .BiogasGaerrest = 0.99
                        Case 56
                            .BiogasTSAbbau = 0.52
                            .BiogasGaerrest = 0.58
                        Case 100000 To 300000
                            ' Final digit 1 uses the same factors as IDs 1 to 33, digit 2 matches
                            ' IDs 38, 39 and 42, and digits 3 and 4 set both factors to 1.
                            Select Case id Mod 10
                                Case 1
                                    .BiogasTSAbbau = 0.6
                                    .BiogasGaerrest = 0.97
                                Case 2
                                    .BiogasTSAbbau = 0.54
                                    .BiogasGaerrest = 0.89
                                Case 3, 4
                                    .BiogasTSAbbau = 1
                                    .BiogasGaerrest = 1

                            End Select
                        Case Else
                            .BiogasTSAbbau = 0.6
                            .BiogasGaerrest = 0.97
                    End Select


                    ' Sets NTier for legacy IDs 1 to 55 only; every other ID keeps the value read
                    ' from the NTier column.
                    Select Case id
                        Case 1 To 37, 44 To 46, 48 To 50, 53 To 55
                            .NTier = 100
                        Case 38
                            .NTier = 91
                        Case 39
                            .NTier = 88
                        Case 40, 41
                            .NTier = 93
                        Case 42
                            .NTier = 79
                        Case 43
                            .NTier = 68
                        Case 47, 51, 52
                            .NTier = 95
                    End Select

                    ' Replaces the default type from the start of the method with the type derived
                    ' from the ID, unless the lookup returned Nothing.
                    If x IsNot Nothing Then .WirtschaftsduengerTyp = x
                End If

            End With
            Return o2
        End Function

        ''' <summary>
        ''' After the base load succeeds on legacy data, creates an OrganischeMaterialien instance
        ''' that shares this MapObject as its WDListe, initialises it and hands it this table.
        ''' </summary>
        Public Overrides Function Init() As Boolean
            If MyBase.Init() = False Then Return False
            If Tabelle.AccessAlt Then

                ' Skips this step when Me is already an OrganischeMaterialien, so the nested
                ' instance does not build another one of its own.
                If Not TypeOf Me Is OrganischeMaterialien Then
                    Dim oms As New OrganischeMaterialien(Datenmodel) With {.WDListe = MapObject}

                    oms.Init()

                    ' Tabelle is assigned only after oms.Init(), so whatever Init set up for oms's
                    ' table is replaced by this loader's table.
                    oms.Tabelle = Tabelle

                End If
            End If
            Return True

        End Function


        ''' <summary>
        ''' Holds all loaded manures keyed by their Guid.
        ''' </summary>
        Public Property WDListe As New ObservableDictionary(Of Guid, WirtschaftsDuenger)
    End Class
#End Region
End Namespace
