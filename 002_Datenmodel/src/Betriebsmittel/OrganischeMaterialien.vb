' Imports organic materials from an old Access table into the farm-manure list model, reusing the
' inherited list and steering each row through an override. The constructor points the inherited
' table at the Access table and translates its column names. ElementIsCreated then receives the
' object built from a row together with that row, and returns either the adjusted object or
' Nothing to drop it. Rows are routed by old material ID and group: some are dropped, some are
' redirected to existing manures or earlier imports through maps on the Betriebsmittel model, and
' the rest get a derived ID, reference type, manure type and biogas factors.
Imports Datenmodel.Datenbank
Imports Datenmodel.Stuff

Namespace Betriebsmittel
Public Class OrganischeMaterialien
    Inherits WirschaftsduengerListe

    Sub New(ByVal Datenmodel As Daten)
        MyBase.New(Datenmodel)


        ' The inherited table definition is reused but pointed at the old Access table, so the
        ' column loop below translates each column to that table's naming.
        Me.Tabelle.AccessName = "tblOrgMat"
        Me.Tabelle.DatenbankArt = DatenbankArt.AccessAlt

        ' Id, Name and the four nutrient columns are renamed. TS, NTier, NH4Geahlt and BWCode keep
        ' the Access name they already have, through the empty Case. Every other column gets an
        ' empty Access name.
        For Each kvp In Me.Tabelle.spalten
            Select Case kvp.Key
                Case "Id"
                    kvp.Value.AccessName = "MatID"
                Case "Name"
                    kvp.Value.AccessName = "Bezeichnung"
                Case "TS", "NTier", "NH4Geahlt", "BWCode"
                Case "NGehalt"
                    kvp.Value.AccessName = "N"
                Case "PGehalt"
                    kvp.Value.AccessName = "P"
                Case "KGehalt"
                    kvp.Value.AccessName = "K"
                Case "MgGehalt"
                    kvp.Value.AccessName = "Mg"
                Case Else
                    kvp.Value.AccessName = ""
            End Select
        Next


    End Sub

    ''' <summary>
    ''' Decides for each imported row whether the object o built from it is kept (returned, possibly
    ''' changed) or dropped (Nothing), and records cross-references in the Betriebsmittel maps along
    ''' the way. MatID, Gruppe, Bereich and BWCode are read straight from the row rather than from
    ''' o.
    ''' </summary>
    Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object
        Dim AltesID = getDBItem(row, "MatID")
        Dim gruppe As Integer = getDBItem(row, "Gruppe")
        Dim bereich As Integer = getDBItem(row, "Bereich")
        ' IDs below 10 are always treated as group 1 whatever the row says, so IDs 7, 8 and 9 take
        ' the group 1 branch further down.
        If AltesID < 10 Then gruppe = 1
        Dim BWCode As String = getDBItem(row, "BWCode")
        ' IDs below 5 and ID 6 are dropped before o is touched; ID 5 and everything from 7 upward
        ' continue.
        If AltesID = 6 Then
            'Mais macht Ärger
            Return Nothing

        ElseIf AltesID < 5 Then

            'kein Menuer
            Return Nothing

        Else

            ' From here o is handled as a WirtschaftsDuenger, so changes made through DWD are
            ' changes to the object returned at the end.
            Dim DWD As WirtschaftsDuenger = o

            Dim EHnu As String = getDBItem(row, "EH").Trim
            DWD.Name = DWD.Name.Trim
            ' Unit code t in column EH selects unit 22 for both dosing and price; any other value
            ' selects 21. The same code later picks gäfe or gäfl for area 17.
            If EHnu = "t" Then
                DWD.DosierEH = Datenmodel.Stammdaten.DosierEH.getEinheit(22)
                DWD.PreisEH = Datenmodel.Stammdaten.PreisEH.getEinheit(22)
            Else
                DWD.DosierEH = Datenmodel.Stammdaten.DosierEH.getEinheit(21)
                DWD.PreisEH = Datenmodel.Stammdaten.PreisEH.getEinheit(21)
            End If

            Dim isEigen As Boolean

            ' IDs above 150 take their own branch, which neither enters OrgMatAltGesamtListe nor
            ' reaches the per-ID biogas table at the end.
            If AltesID > 150 Then

                'neue ID erstellen und die Alte verweisen

                If String.IsNullOrWhiteSpace(BWCode) Then
                    ' An empty BWCode marks the row as own material and gets a default code, dusi
                    ' for group 4 and gma2 otherwise, so the BWCode uses later in this branch
                    ' always see a value.
                    isEigen = True
                    If gruppe = 4 Then
                        BWCode = "dusi"
                    Else
                        BWCode = "gma2"
                    End If
                End If

                ' If OrgMatImportID already holds this old ID, OrgMatImportMaterial points the old
                ' ID at that existing entry and the row is dropped. Otherwise the new object
                ' itself is stored there under the old ID.
                If Datenmodel.Betriebsmittel.OrgMatImportID.ContainsKey(CInt(AltesID)) Then
                    Datenmodel.Betriebsmittel.OrgMatImportMaterial.Item(CInt(AltesID)) = Datenmodel.Betriebsmittel.OrgMatImportID.Item(CInt(AltesID))
                    Return Nothing
                Else
                    Datenmodel.Betriebsmittel.OrgMatImportMaterial.Item(CInt(AltesID)) = o
                    If gruppe = 4 Then

                        DWD.Id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.NaWaRo, AltesID)
                        DWD.ReferenzTyp = Datenmodel.Stammdaten.ReferenzTyp.GetElement(BWCode)
                        DWD.WirtschaftsduengerTyp = Datenmodel.Stammdaten.WirtschaftsduengerTyp.GetElement(-999)
                        DWD.Anzeigen = False

                        ' Biogas factors follow dry matter. TS below 50 gives 0.3 and 0.8, TS from
                        ' 50 up to and including 80 gives 0.25 and 0.7, and above 80 gives 0.15
                        ' and 0.4. For example, TS 80 still falls in the middle band, while 80.5
                        ' falls in the last.
                        If DWD.TS < 50 Then
                            DWD.BiogasTSAbbau = 0.3
                            DWD.BiogasGaerrest = 0.8
                        ElseIf DWD.TS <= 80 Then
                            DWD.BiogasTSAbbau = 0.25
                            DWD.BiogasGaerrest = 0.7
                        Else
                            DWD.BiogasTSAbbau = 0.15
                            DWD.BiogasGaerrest = 0.4
                        End If

                        ' Only rows whose BWCode was empty get the EIGEN prefix, placed in front
                        ' of the already trimmed name.
                        If isEigen Then
                            DWD.Name = "EIGEN " & DWD.Name
                        End If
                    Else

                        ' Materials outside group 4 start with factors 0.6 and 0.97. Area 17 then
                        ' overrides them with 1 and 1 and sets a gäfe or gäfl reference depending
                        ' on the unit read earlier.
                        DWD.BiogasTSAbbau = 0.6
                        DWD.BiogasGaerrest = 0.97

                        DWD.Id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.NaWaRo, AltesID)
                        If Not String.IsNullOrWhiteSpace(BWCode) Then
                            DWD.ReferenzTyp = Datenmodel.Stammdaten.ReferenzTyp.GetElement(BWCode)
                        End If

                        DWD.WirtschaftsduengerTyp = Datenmodel.Stammdaten.WirtschaftsduengerTyp.GetElement(99)
                        If bereich = 17 Then
                            DWD.BiogasTSAbbau = 1
                            DWD.BiogasGaerrest = 1
                            If EHnu = "t" Then
                                DWD.ReferenzTyp = Datenmodel.Stammdaten.ReferenzTyp.GetElement("gäfe")
                            Else
                                DWD.ReferenzTyp = Datenmodel.Stammdaten.ReferenzTyp.GetElement("gäfl")
                            End If
                        End If
                    End If
                End If

            Else

                ' For old IDs from 5 to 150, groups above 1 without a BWCode get one from this
                ' fixed table; for example, ID 45 becomes sugr. Any other ID in that situation is
                ' dropped.
                If gruppe > 1 Then
                    If String.IsNullOrWhiteSpace(BWCode) Then
                        'BWCode Anlegen
                        Select Case AltesID
                            Case 45
                                BWCode = "sugr"
                            Case 47
                                BWCode = "zuhi"
                            Case 49
                                BWCode = "gpsw"
                            Case 51
                                BWCode = "gpst"
                            Case 53
                                BWCode = "gpsh"
                            Case 54, 55
                                BWCode = "gpst"
                            Case 58
                                BWCode = "gpss"
                            Case 60
                                BWCode = "gpsm"
                            Case 76
                                BWCode = "fagra"
                            Case 78
                                BWCode = "fkg55"
                            Case 83
                                BWCode = "gpst"
                            Case Else
                                Return Nothing
                        End Select
                    End If
                End If

                ' Group 1 includes every ID below 10 because of the override above. ID 5 is also
                ' renamed and given the gäfl reference.
                If gruppe = 1 Then
                    If AltesID = 5 Then
                        DWD.Name = "Biogas-Gärrest (nach Analyse)"
                        DWD.ReferenzTyp = Datenmodel.Stammdaten.ReferenzTyp.GetElement("gäfl")
                    End If
                    DWD.Id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.NaWaRo, AltesID)
                    DWD.WirtschaftsduengerTyp = Datenmodel.Stammdaten.WirtschaftsduengerTyp.GetElement(-998)

                ElseIf gruppe = 2 Then
                    ' Group 2 rows look for an existing farm manure whose reference type ID equals
                    ' the BWCode. The first match wins, and entries without a reference type are
                    ' skipped.
                    Dim WD = Datenmodel.Betriebsmittel.Wirtschftsduenger.WDListe.Values.FirstOrDefault(Function(W) W.ReferenzTyp IsNot Nothing AndAlso W.ReferenzTyp.Id = BWCode)

                    DWD.WirtschaftsduengerTyp = Datenmodel.Stammdaten.WirtschaftsduengerTyp.GetElement(0)
                    ' Without a match, the row becomes a new hidden material whose nitrogen
                    ' effects for arable land and grassland are read from the row.
                    If WD Is Nothing Then

                        DWD.Id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.NaWaRo, AltesID)
                        DWD.ReferenzTyp = Datenmodel.Stammdaten.ReferenzTyp.GetElement(BWCode)

                        DWD.NwirkAcker = getDBItem(row, "WirkAcker")
                        DWD.NwirkGruenland = getDBItem(row, "WirkGrün")
                        DWD.Anzeigen = False
                        o = DWD

                    Else
                        ' With a match, old IDs above 99 overwrite the existing manure's name and
                        ' contents from the row. In every match case the old ID is mapped to that
                        ' manure and the row is dropped, so o is discarded.
                        If AltesID > 99 Then
                            WD.Name = getDBItem(row, "Bezeichnung")
                            WD.NGehalt = getDBItem(row, "N")
                            WD.PGehalt = getDBItem(row, "P")
                            WD.KGehalt = getDBItem(row, "K")
                            WD.TS = getDBItem(row, "TS")
                            WD.NTier = getDBItem(row, "NTier")
                        End If

                        Datenmodel.Betriebsmittel.OrgMatVerweiseWDAltAccessMap.Add(AltesID, WD)
                        Return Nothing
                    End If
                ElseIf gruppe = 4 Then
                    ' Group 4 gets the same ID derivation, manure type and hidden state as the
                    ' group 4 materials above ID 150, but its biogas factors come only from the
                    ' table below.
                    DWD.Id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.NaWaRo, AltesID)
                    DWD.ReferenzTyp = Datenmodel.Stammdaten.ReferenzTyp.GetElement(BWCode)
                    DWD.WirtschaftsduengerTyp = Datenmodel.Stammdaten.WirtschaftsduengerTyp.GetElement(-999)
                    DWD.Anzeigen = False
                End If


                ' Every row that reaches this point is recorded under its old ID. That includes
                ' groups other than 1, 2 and 4, which received no new ID or manure type.
                Datenmodel.Betriebsmittel.OrgMatAltGesamtListe.Add(AltesID, DWD)

                ' Biogas degradation and digestate factors are fixed per old ID. IDs not listed,
                ' such as 10 to 40, 85 to 109 or 150, keep whatever values o already had.
                Select Case AltesID
                    Case 5
                        DWD.BiogasTSAbbau = 1
                        DWD.BiogasGaerrest = 1
                    Case 7
                        DWD.BiogasTSAbbau = 0.6
                        DWD.BiogasGaerrest = 0.97
                    Case 8
                        DWD.BiogasTSAbbau = 0.6
                        DWD.BiogasGaerrest = 0.99
                    Case 9
                        DWD.BiogasTSAbbau = 0.8
                        DWD.BiogasGaerrest = 0.95
                    Case 41, 42
                        DWD.BiogasTSAbbau = 0.24
                        DWD.BiogasGaerrest = 0.75
                    Case 43
                        DWD.BiogasTSAbbau = 0.1
                        DWD.BiogasGaerrest = 0.37
                    Case 44, 46
                        DWD.BiogasTSAbbau = 0.34
                        DWD.BiogasGaerrest = 0.84
                    Case 45, 47

                        DWD.BiogasTSAbbau = 0.34
                        DWD.BiogasGaerrest = 0.86

                    Case 48, 50, 52, 54, 56

                        DWD.BiogasTSAbbau = 0.36
                        DWD.BiogasGaerrest = 0.78
                    Case 49, 51, 53, 55, 57

                        DWD.BiogasTSAbbau = 0.36
                        DWD.BiogasGaerrest = 0.74

                    Case 58
                        DWD.BiogasTSAbbau = 0.28
                        DWD.BiogasGaerrest = 0.84
                    Case 59
                        DWD.BiogasTSAbbau = 0.28
                        DWD.BiogasGaerrest = 0.81
                    Case 60
                        DWD.BiogasTSAbbau = 0.28
                        DWD.BiogasGaerrest = 0.8
                    Case 61
                        DWD.BiogasTSAbbau = 0.28
                        DWD.BiogasGaerrest = 0.1
                    Case 62 To 66
                        DWD.BiogasTSAbbau = 0.22
                        DWD.BiogasGaerrest = 0.1
                    Case 67
                        DWD.BiogasTSAbbau = 0.52
                        DWD.BiogasGaerrest = 0.58
                    Case 68
                        DWD.BiogasTSAbbau = 0.1
                        DWD.BiogasGaerrest = 0.8
                    Case 69, 71
                        DWD.BiogasTSAbbau = 0.09
                        DWD.BiogasGaerrest = 0.89
                    Case 70
                        DWD.BiogasTSAbbau = 0.35
                        DWD.BiogasGaerrest = 0.89
                    Case 72
                        DWD.BiogasTSAbbau = 0.44
                        DWD.BiogasGaerrest = 0.91
                    Case 73
                        DWD.BiogasTSAbbau = 0.05
                        DWD.BiogasGaerrest = 0.77
                    Case 74
                        DWD.BiogasTSAbbau = 0.3
                        DWD.BiogasGaerrest = 0.87
                    Case 75
                        DWD.BiogasTSAbbau = 0.27
                        DWD.BiogasGaerrest = 0.78
                    Case 76, 77
                        DWD.BiogasTSAbbau = 0.27
                        DWD.BiogasGaerrest = 0.76
                    Case 78, 81
                        DWD.BiogasTSAbbau = 0.27
                        DWD.BiogasGaerrest = 0.74

                    Case 79, 80
                        DWD.BiogasTSAbbau = 0.27
                        DWD.BiogasGaerrest = 0.85

                    Case 82
                        DWD.BiogasTSAbbau = 0.27
                        DWD.BiogasGaerrest = 0.73
                    Case 83
                        DWD.BiogasTSAbbau = 0.27
                        DWD.BiogasGaerrest = 0.85
                    Case 84
                        DWD.BiogasTSAbbau = 0.25
                        DWD.BiogasGaerrest = 0.75
                    Case 110
                        DWD.BiogasTSAbbau = 0.21
                        DWD.BiogasGaerrest = 0.53
                    Case 111 To 114, 116, 118
                        DWD.BiogasTSAbbau = 0.54
                        DWD.BiogasGaerrest = 0.89
                    Case 115, 117
                        DWD.BiogasTSAbbau = 0.71
                        DWD.BiogasGaerrest = 0.93
                    Case 119 To 132, 134 To 137
                        DWD.BiogasTSAbbau = 0.6
                        DWD.BiogasGaerrest = 0.97
                    Case 133, 138, 141, 147, 148
                        DWD.BiogasTSAbbau = 0.52
                        DWD.BiogasGaerrest = 0.58
                    Case 139, 140
                        DWD.BiogasTSAbbau = 0.6
                        DWD.BiogasGaerrest = 0.99
                    Case 142, 149
                        DWD.BiogasTSAbbau = 0.59
                        DWD.BiogasGaerrest = 0.79
                    Case 143 To 146
                        DWD.BiogasTSAbbau = 0.62
                        DWD.BiogasGaerrest = 0.79
                End Select

            End If

        End If

        'bei allen Zeiileren 
        Return o

    End Function

End Class
End Namespace
