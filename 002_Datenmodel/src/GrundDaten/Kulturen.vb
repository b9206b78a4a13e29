' Builds the culture master list from the database and, when the old table layout is read
' (Tabelle.AccessAlt), fills in values that layout lacks. The constructor maps each Kultur
' property to a source column. For each loaded row, the base class calls ElementIsCreated, which
' derives the group, units, flags and biogas factors from the old integer ID. Init then adds fixed
' entries after the base load. The nested Kultur class resolves its parent culture through the
' owning list and caches WPF colour objects built from FarbValue or from the group's category.
Imports System.Windows.Media
Imports Datenmodel.Datenbank
Imports Datenmodel.Stammdaten.BolpapKulturen

Namespace GrundDaten
    Public Class Kulturen
        Inherits DatenMaster

        ''' <summary>
        ''' Keyed by each culture's Guid Id; Init adds its extra entries here directly with that
        ''' key.
        ''' </summary>
        Public Property KulturListe As New ObservableDictionary(Of Guid, Kultur)

        ''' <summary>
        ''' Registers this list as a main class and describes the table: each key is a Kultur
        ''' property name, and the first Spalte argument is the source column.
        ''' </summary>
        Public Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)
            HauptKlasse = True
            Variablenname = "KulturListe"
            MyType = GetType(Kultur)
            _datenArt = Stuff.KeyFunktionen.UUIDArt.Kultur
            ' "Id" and "AltId" both read the same "KulturID" column, once as a Guid of the Kultur
            ' kind and once as the plain integer that ElementIsCreated switches on.
            Tabelle = New Tabelle(Me, "Kultur", "tblKulturen", New Dictionary(Of String, Spalte) From
            {
                {"Id", New Spalte("KulturID", DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Kultur)},
                {"AltId", New Spalte("KulturID", DatenArt.INT)},
                {"Name", New Spalte("Kultur", DatenArt.VARCHAR(255))},
                {"DosierEH", New Spalte("", DatenArt.INT, Stuff.KeyFunktionen.UUIDArt.Stammdaten)},
                {"PreisEH", New Spalte("", DatenArt.INT, Stuff.KeyFunktionen.UUIDArt.Stammdaten)},
                {"ValnoniaKultur", New Spalte("", DatenArt.INT, Stuff.KeyFunktionen.UUIDArt.Stammdaten)},
                {"Bezug", New Spalte("", DatenArt.VARCHAR(5))},
                {"FarbValue", New Spalte("", DatenArt.VARCHAR(10))},
                {"Ausblenden", New Spalte("Ausblenden", DatenArt.BOOL)},
                {"IstContainer", New Spalte("", DatenArt.BOOL)},
                {"IstZF", New Spalte("", DatenArt.BOOL)},
                {"IstStillLegung", New Spalte("", DatenArt.BOOL)},
                {"WinterKultur", New Spalte("", DatenArt.BOOL)},
                {"HatErnterest", New Spalte("", DatenArt.BOOL)},
                {"Standard", New Spalte("", DatenArt.BOOL)},
                {"Futterbau", New Spalte("Futterbau", DatenArt.BOOL)},
                {"MehrereBedarfswerte", New Spalte("", DatenArt.BOOL)},
                {"Dauerkultur", New Spalte("Dauerkultur", DatenArt.BOOL)},
                {"KohlGemuese", New Spalte("IstKohlgemüse", DatenArt.BOOL)},
                {"Weide", New Spalte("Weide", DatenArt.BOOL)},
                {"BWCode", New Spalte("BWCode", DatenArt.VARCHAR(8))},
                {"BWCodeNSV", New Spalte("BWCodeNB", DatenArt.VARCHAR(8))},
                {"Kulturgruppe", New Spalte("Kulturgruppe", DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.KulturGruppe, "Id")},
                {"ParentKulturID", New Spalte("", DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Kultur)},
                {"AntragsCode", New Spalte("NC2015", DatenArt.INT)},
                {"BiogasTSAbbau", New Spalte("", DatenArt.DOUBLE_)},
                {"BiogasGaerrest", New Spalte("", DatenArt.DOUBLE_)},
                {"Ertrag", New Spalte("DErtrag", DatenArt.DOUBLE_)},
                {"NEntzug", New Spalte("NEntzug", DatenArt.DOUBLE_)},
                {"PEntzug", New Spalte("PEntzug", DatenArt.DOUBLE_)},
                {"KEntzug", New Spalte("KEntzug", DatenArt.DOUBLE_)},
                {"MgEntzug", New Spalte("MgEntzug", DatenArt.DOUBLE_)},
                {"Reihenabstand", New Spalte("", DatenArt.DOUBLE_)},
                {"Pflanzabstand", New Spalte("", DatenArt.DOUBLE_)},
                {"Leerflaeche", New Spalte("", DatenArt.DOUBLE_)},
                {"Gewicht", New Spalte("", DatenArt.INT)}
            })
        End Sub

        ''' <summary>
        ''' HatKO and HatSO live on the list, not on the row, so they carry over from one row to the
        ''' next. Rows 401 to 403 and 410 to 418 are only shown again if the visible container row
        ''' 72 or 74 was handled before them.
        ''' </summary>
        Private HatKO As Boolean
        Private HatSO As Boolean
        Protected Overrides Function ElementIsCreated(o2 As Object, row As DataRow) As Object
            Dim b As Kultur = o2
            If Tabelle.AccessAlt Then
                Try
                    Dim AltId As Integer = getDBItem(row, "KulturID")
                    Dim altGruppe As Integer = getDBItem(row, "Kulturgruppe")
                    ' A visible row 72 becomes a hidden container and sets HatKO; row 74 does the
                    ' same with HatSO, just below.
                    If AltId = 72 Then
                        b.IstContainer = True
                        If b.Anzeigen Then
                            HatKO = True
                            b.geloescht = True
                        End If
                    End If
                    If AltId = 74 Then
                        b.IstContainer = True
                        If b.Anzeigen Then
                            HatSO = True
                            b.geloescht = True

                        End If
                    End If

                    ' The BWCode "sobst" is cleared rather than kept on the culture.
                    If getDBItem(row, "BWCode") = "sobst" Then b.BWCode = Nothing
                    ' Row 289 always gets group 20. Other rows keep a group already loaded from
                    ' the Kulturgruppe column. If that column gave none, the group is looked up
                    ' from the old integer group; when that also fails, group 243 is used.
                    If AltId = 289 Then
                        b.Kulturgruppe = Datenmodel.Grunddaten.KulturGruppen(Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.KulturGruppe, 20))
                    Else
                        If b.Kulturgruppe Is Nothing Then
                            b.Kulturgruppe = Datenmodel.Grunddaten.KulturGruppen(Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.KulturGruppe, altGruppe))
                            If b.Kulturgruppe Is Nothing Then
                                b.Kulturgruppe = Datenmodel.Grunddaten.KulturGruppen(Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.KulturGruppe, 243))
                            End If
                        Else
                            ' This writes the "Bereich" category onto the shared KulturGruppe
                            ' object, so every culture in that group sees the change.
                            b.Kulturgruppe.KulturKategorie = Datenmodel.Stammdaten.KulturKategorie.GetElement(getDBItem(row, "Bereich"))
                        End If
                    End If
                    ' Category key "O" selects unit 2 for dosing and price; every other key
                    ' selects unit 24.
                    If b.Kulturgruppe.KulturKategorie.Key = "O" Then
                        b.DosierEH = Datenmodel.Stammdaten.DosierEH.getEinheit(2)
                        b.PreisEH = Datenmodel.Stammdaten.PreisEH.getEinheit(2)
                    Else
                        b.DosierEH = Datenmodel.Stammdaten.DosierEH.getEinheit(24)
                        b.PreisEH = Datenmodel.Stammdaten.PreisEH.getEinheit(24)
                    End If

                    Dim FMTS As Object = getDBItem(row, "FMTS")
                    ' Only the exact value "TM" gives "TM"; a missing or any other FMTS value
                    ' gives "FM".
                    If FMTS IsNot Nothing AndAlso FMTS = "TM" Then
                        b.Bezug = "TM"
                    Else
                        b.Bezug = "FM"
                    End If
                    ' Rows below 450 count as standard entries, and row 399 is also a container.
                    If AltId < 450 Then b.Standard = True
                    If AltId = 399 Then b.IstContainer = True
                    Dim FG As Object = getDBItem(row, "FG")
                    ' "St" marks set-aside, "Bz" or "Fz" marks a catch crop; any other FG value
                    ' leaves both flags False.
                    If FG = "St" Then
                        b.IstStillLegung = True
                    ElseIf FG = "Bz" OrElse FG = "Fz" Then
                        b.IstZF = True
                    End If

                    ' This switches on b.AltId, filled from the mapped column, not on the local
                    ' AltId read above. Select Case takes the first matching case, so order
                    ' matters. For example 135 gets 0.15/0.4 before the wider 78 To 206 case is
                    ' checked. Values that match no case keep the property defaults of 1 and 1.
                    Select Case b.AltId
                        Case 1 To 22, 27 To 29, 220 To 233, 250 To 261, 270
                            b.BiogasTSAbbau = 0.1
                            b.BiogasGaerrest = 0.22
                        Case 30, 31, 262, 263, 265, 320, 321
                            b.BiogasTSAbbau = 0.13
                            b.BiogasGaerrest = 0.21
                        Case 24, 271 To 273
                            b.BiogasTSAbbau = 0.1
                            b.BiogasGaerrest = 0.37
                        Case 25
                            b.BiogasTSAbbau = 0.21
                            b.BiogasGaerrest = 0.53
                        Case 26, 54
                            b.BiogasTSAbbau = 0.24
                            b.BiogasGaerrest = 0.75
                        Case 32, 264
                            b.BiogasTSAbbau = 0.28
                            b.BiogasGaerrest = 0.76
                        Case 33, 34, 36 To 39
                            b.BiogasTSAbbau = 0.09
                            b.BiogasGaerrest = 0.89
                        Case 35, 76, 77, 234, 274
                            b.BiogasTSAbbau = 0.04
                            b.BiogasGaerrest = 0.79
                        Case 40 To 52, 55 To 63, 242, 243, 281 To 289, 357 To 360
                            b.BiogasTSAbbau = 0.27
                            b.BiogasGaerrest = 0.74
                        Case 53, 277 To 280
                            b.BiogasTSAbbau = 0.36
                            b.BiogasGaerrest = 0.81
                        Case 64 To 66, 275, 276
                            b.BiogasTSAbbau = 0.38
                            b.BiogasGaerrest = 0.75
                        ' This range takes 401 to 418 before the later cases. Visibility for those
                        ' rows is therefore set here from HatKO and HatSO.
                        Case 67 To 69, 72 To 74, 332 To 337, 401 To 418
                            b.BiogasTSAbbau = 0.3
                            b.BiogasGaerrest = 0.8
                            If HatKO AndAlso b.AltId >= 401 AndAlso b.AltId <= 403 Then b.Anzeigen = True
                            If HatSO AndAlso b.AltId >= 410 AndAlso b.AltId <= 418 Then b.Anzeigen = True
                        Case 70
                            b.BiogasTSAbbau = 0.38
                            b.BiogasGaerrest = 0.9
                        Case 75, 293
                            b.BiogasTSAbbau = 1
                            b.BiogasGaerrest = 1
                        Case 135, 172
                            b.BiogasTSAbbau = 0.15
                            b.BiogasGaerrest = 0.4
                        Case 149, 187
                            b.BiogasTSAbbau = 0.25
                            b.BiogasGaerrest = 0.7
                        Case 78 To 206, 294 To 316, 352 To 355
                            b.BiogasTSAbbau = 0.3
                            b.BiogasGaerrest = 0.8
                        Case 401 To 403
                            If HatKO Then b.Anzeigen = True
                        Case 410 To 419
                            If HatSO Then b.Anzeigen = True
                    End Select
                Catch ex As Exception

                End Try
            End If
            Return b
        End Function


        ''' <summary>
        ''' The base load must succeed first; a False from it is passed on and no extra entries are
        ''' added.
        ''' </summary>
        Public Overrides Function Init() As Boolean
            If Not MyBase.Init Then Return False

            ' With the old layout, fixed entries are appended after loading. Each gets a Guid
            ' built from its integer AltId, replacing the one from CreateNewId, so the Id is the
            ' same on every load. All are marked geloescht.
            If Tabelle.AccessAlt Then
                Dim Kult As New Kultur(Me)
                Kult.Name = "Erdbeere (nach der Ernte)"
                Kult.Kulturgruppe = Datenmodel.Grunddaten.KulturGruppen(Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.KulturGruppe, 67))
                Kult.AltId = 362
                Kult.CreateNewId()
                Kult.Id = Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.Kultur, 362)
                Kult.DosierEH = Datenmodel.Stammdaten.DosierEH.getEinheit(2)
                Kult.PreisEH = Datenmodel.Stammdaten.PreisEH.getEinheit(2)
                Kult.Standard = True
                Kult.geloescht = True
                Kult.BWCode = "erde"
                Kult.Bezug = "FM"
                KulturListe.Add(Kult.Id.Value, Kult)
                Dim Obst As New Kultur(Me)
                Obst.Name = "Obstkulturen"
                Obst.Kulturgruppe = Datenmodel.Grunddaten.KulturGruppen(Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.KulturGruppe, 398))
                Obst.AltId = 398
                Obst.CreateNewId()
                Obst.Id = Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.Kultur, 398)
                Obst.DosierEH = Datenmodel.Stammdaten.DosierEH.getEinheit(2)
                Obst.PreisEH = Datenmodel.Stammdaten.PreisEH.getEinheit(2)
                Obst.Standard = True
                Obst.geloescht = True
                Obst.Dauerkultur = True
                Obst.IstContainer = True
                Obst.Bezug = "FM"
                KulturListe.Add(Obst.Id.Value, Obst)

                ' Silphie is added only if no loaded culture already has BWCode "dusi", so a
                ' database that has it is not duplicated.
                Dim ds As Boolean
                For Each k In KulturListe.Values
                    If k.BWCode = "dusi" Then ds = True
                Next

                If Not ds Then
                    Dim Silphie As New Kultur(Me)
                    Silphie.Name = "Durchwachsene Silphie"
                    ' The group is the first KulturGruppe whose PSCode is "SIPPE". If none
                    ' matches, Silphie keeps a Nothing Kulturgruppe and GetBereichFarbe falls back
                    ' to White.
                    For Each k In Datenmodel.Grunddaten.KulturGruppen.KulturGruppenListe.Values
                        If k.PSCode = "SIPPE" Then
                            Silphie.Kulturgruppe = k
                            Exit For
                        End If
                    Next
                    Silphie.AltId = 363
                    Silphie.CreateNewId()
                    Silphie.Id = Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.Kultur, 363)
                    Silphie.DosierEH = Datenmodel.Stammdaten.DosierEH.getEinheit(2)
                    Silphie.PreisEH = Datenmodel.Stammdaten.PreisEH.getEinheit(2)
                    Silphie.Standard = True
                    Silphie.geloescht = True
                    Silphie.BWCode = "dusi"
                    Silphie.Bezug = "FM"
                    KulturListe.Add(Silphie.Id.Value, Silphie)
                End If

            End If

            Return True
        End Function

        ''' <summary>
        ''' One culture row. Besides the mapped data it carries the derived display objects (Farbe,
        ''' brushes, text contrast) that the WPF views bind to.
        ''' </summary>
        Public Class Kultur
            Inherits Betriebsmittel.BetriebsmittelElementMaster

            ''' <summary>
            ''' The owning list is kept so ParentKultur can resolve IDs through it.
            ''' </summary>
            Sub New(P As DatenMaster)
                parent = P
            End Sub

            Public Property Bezug As String
            Public Property Kulturgruppe As KulturGruppen.KulturGruppe

            Public Property ParentKulturID As Guid?
            ''' <summary>
            ''' Only ParentKulturID is stored. The getter looks it up in parent on each access, and
            ''' the setter stores the Id of the culture given, or Nothing.
            ''' </summary>
            Public Property ParentKultur As Kulturen.Kultur
                Get
                    Return If(ParentKulturID.HasValue, parent.MapObject(ParentKulturID), Nothing)
                End Get
                Set(value As Kulturen.Kultur)
                    If value IsNot Nothing Then
                        ParentKulturID = value.Id
                    Else
                        ParentKulturID = Nothing
                    End If
                End Set
            End Property

            Public Property ValnoniaKultur As ValnoniaKultur
            Public Property Futterbau As Boolean
            Public Property Dauerkultur As Boolean

            Public Property KohlGemuese As Boolean
            Public Property WinterKultur As Boolean
            Public Property HatErnterest As Boolean
            Public Property MehrereBedarfswerte As Boolean
            Public Property BWCode As String
            Public Property BWCodeNSV As String
            Public Property Ertrag As Double
            Public Property AntragsCode As Integer
            Public Property AltId As Integer
            Public Property NEntzug As Double
            Public Property PEntzug As Double
            Public Property KEntzug As Double
            Public Property MgEntzug As Double
            ''' <summary>
            ''' These defaults of 1 stay in place for any culture that ElementIsCreated does not
            ''' assign biogas factors to.
            ''' </summary>
            Public Property BiogasTSAbbau As Double = 1
            Public Property BiogasGaerrest As Double = 1
            Public Property Standard As Boolean
            Public Property IstContainer As Boolean
            Public Property IstStillLegung As Boolean
            Public Property IstZF As Boolean

            Public Property Reihenabstand As Double?
            Public Property Pflanzabstand As Double?
            Public Property Leerflaeche As Double?
            Public Property Gewicht As Integer?

            ''' <summary>
            ''' Uses BWCodeNSV when it has text; an empty or blank value falls back to BWCode.
            ''' </summary>
            Public ReadOnly Property BWcodeBilanz As String
                Get
                    If String.IsNullOrWhiteSpace(BWCodeNSV) Then
                        Return BWCode
                    End If
                    Return BWCodeNSV
                End Get

            End Property

            ''' <summary>
            ''' Stored only as the inverse of Anzeigen, so the "Ausblenden" column and Anzeigen stay
            ''' in step.
            ''' </summary>
            Public Property Ausblenden As Boolean
                Get
                    Return Not Anzeigen
                End Get
                Set(value As Boolean)
                    Anzeigen = Not value
                End Set
            End Property

            Public Property Weide As Boolean
            Private _FarbValue As String
            ''' <summary>
            ''' The setter skips all WPF colour work on the server, so _FarbValue stays exactly as
            ''' loaded there.
            ''' </summary>
            Public Property FarbValue As String
                Get
                    Return _FarbValue
                End Get
                Set(value As String)
                    _FarbValue = value
                    If Not Datenmodel.IstServer Then setFarbValue()
                End Set
            End Property

            ''' <summary>
            ''' Turns a colour name into its ARGB text through ColorConverter, for example "Red"
            ''' becomes "#FFFF0000". It then resets the cached brightness and rebuilds the colour.
            ''' </summary>
            Public Sub setFarbValue()
                If Not String.IsNullOrWhiteSpace(_FarbValue) Then
                    Dim tmp = ColorConverter.ConvertFromString(_FarbValue)
                    If tmp IsNot Nothing Then _FarbValue = tmp.ToString
                End If
                Helligkeit = 0
                FarbValueChange()
            End Sub
            Private Helligkeit As Double
            Private _Farbe
            ''' <summary>
            ''' Rebuilds the cached colour from FarbValue, or from the category colour when
            ''' FarbValue is blank. It then notifies every dependent binding, because each of them
            ''' reads Farbe or Helligkeit.
            ''' </summary>
            Private Sub FarbValueChange()
                _Farbe = ColorConverter.ConvertFromString(If(String.IsNullOrWhiteSpace(_FarbValue), GetBereichFarbe(), _FarbValue))
                OnPropertyChanged("Hintergrund")
                OnPropertyChanged("KulturBrush")
                OnPropertyChanged("Farbe")
                OnPropertyChanged("KontrastSchrift")
            End Sub

            ''' <summary>
            ''' Helligkeit 0 means "not computed yet". Brightness is 0.299R + 0.587G + 0.114B. For
            ''' "#FF808080" that is 128 × 1.0 = 128, which is not above 128, so white text is
            ''' returned. A blank FarbValue counts as white (255), which gives black text even
            ''' though Farbe then shows the category colour.
            ''' </summary>
            Public ReadOnly Property KontrastSchrift
                Get
                    If Helligkeit = 0 Then
                        Dim Farbcode As Color = ColorConverter.ConvertFromString(If(String.IsNullOrWhiteSpace(_FarbValue), "#FFFFFFFF", _FarbValue))
                        Helligkeit = Farbcode.R * 0.299 + Farbcode.G * 0.587 + Farbcode.B * 0.114
                    End If
                    If Helligkeit > 128 Then Return Brushes.Black Else Return Brushes.White
                End Get
            End Property
            ''' <summary>
            ''' The getter builds the colour on first use. The setter stores value.ToString as the
            ''' new FarbValue without going through setFarbValue, then rebuilds the colour and the
            ''' notifications.
            ''' </summary>
            Public Property Farbe
                Get
                    If _Farbe Is Nothing Then
                        _Farbe = ColorConverter.ConvertFromString(If(String.IsNullOrWhiteSpace(_FarbValue), GetBereichFarbe(), _FarbValue))
                    End If
                    Return _Farbe
                End Get
                Set(value)
                    _FarbValue = value.ToString
                    Helligkeit = 0
                    FarbValueChange()
                End Set
            End Property

            ''' <summary>
            ''' The check is case-sensitive, so a name containing only lowercase "stroh" does not
            ''' match.
            ''' </summary>
            Public ReadOnly Property Strohernte As Boolean
                Get
                    Return Name.Contains("Stroh")
                End Get
            End Property
            ''' <summary>
            ''' A horizontal gradient (angle 0) from the culture colour to transparent. Like
            ''' KulturBrush, it creates a new brush on every read.
            ''' </summary>
            Public ReadOnly Property Hintergrund
                Get
                    Return New System.Windows.Media.LinearGradientBrush(Farbe, System.Windows.Media.Colors.Transparent, 0)
                End Get
            End Property
            Public ReadOnly Property KulturBrush
                Get
                    Return New System.Windows.Media.SolidColorBrush(Farbe)
                End Get
            End Property

            ''' <summary>
            ''' A missing group or category, or an unlisted key, gives "White", because the
            ''' null-conditional chain yields Nothing and no case matches.
            ''' </summary>
            Private Function GetBereichFarbe() As String
                Dim Ergebnis As String = "White"
                Select Case Kulturgruppe?.KulturKategorie?.Key
                    Case "A" 'Acker
                        Ergebnis = "Goldenrod"
                    Case "O" 'Obst
                        Ergebnis = "LightSalmon"
                    Case "G" 'Gruenland
                        Ergebnis = "LightSeaGreen"
                    Case "F" 'Futterbau
                        Ergebnis = "LightGreen"
                    Case "S" 'Stilllegung
                        Ergebnis = "LightSteelBlue"
                    Case "H" 'Hopfengarten
                        Ergebnis = "LightPink"
                End Select
                Return Ergebnis
            End Function
        End Class
    End Class

End Namespace
