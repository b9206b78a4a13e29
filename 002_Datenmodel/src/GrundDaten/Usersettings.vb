' Keeps per-user program preferences as rows of the "UserSettings" table and exposes each row as a
' UserSetting object in SettingsListe. The outer class declares the table's columns. When a row is
' loaded, it also moves four legacy flags from old data versions into program-wide settings. A
' UserSetting mixes two kinds of properties. Plain auto-properties hold the row's own column
' values. Other properties read and write records in Datenmodel.Grunddaten.Settings, keyed by a
' UUID derived from a SharedSettings number. Writes to those records collect in SettingMAP and
' only reach storage when Speichern runs on the row.
Imports System.Data.OleDb
Imports ClassLibraryBonCommon.Attributes
Imports Datenmodel.Datenbank
Imports ClassLibraryBonCommon
Imports ClassLibraryBonCommon.Interfaces
Imports Datenmodel.Stuff.KeyFunktionen

Namespace GrundDaten
    ''' <summary>
    ''' Table-level container for user settings. It configures the base DatenMaster with the target
    ''' collection, element type, UUID kind and column layout, and hooks row loading for a
    ''' data-version migration.
    ''' </summary>
    Public Class UserSettings
        Inherits DatenMaster
        ''' <summary>
        ''' Holds the loaded UserSetting rows keyed by their Guid. The constructor passes this
        ''' property's name as a string, so renaming it means changing that string too.
        ''' </summary>
        Property SettingsListe As New ObservableDictionary(Of Guid, UserSetting)


        Public Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)

            ' The string must equal the name of the SettingsListe property above. Nothing checks
            ' the two against each other at compile time.
            Variablenname = "SettingsListe"
            MyType = GetType(UserSetting)
            _datenArt = UUIDArt.UserSetting
            ' Every key except "Id" has a UserSetting property of the same name. BioGas,
            ' ZeigeFertikation, KronenhoeheAlsFahktor and KostenErfassen appear as columns here,
            ' but their properties read and write shared Settings records instead of a backing
            ' field. Properties that are not listed here, such as ShowInnerPolygon, get no column
            ' in this table.
            Tabelle = New Tabelle(Me, "UserSettings", "", New Dictionary(Of String, Spalte) From {
                {"Id", New Spalte("", DatenArt.UUID, UUIDArt.Kultur)},
                {"Name", New Spalte("", DatenArt.VARCHAR(50))},
                {"Zuordnungen", New Spalte("", DatenArt.VARCHAR(255))},
                {"ISOXMLVersion", New Spalte("", DatenArt.VARCHAR(5))},
                {"Startbetrieb", New Spalte("", DatenArt.UUID, UUIDArt.Betrieb, "Id")},
                {"OptionStartJahr", New Spalte("", DatenArt.INT, UUIDArt.Stammdaten)},
                {"DuengeModell", New Spalte("", DatenArt.INT, UUIDArt.Stammdaten)},
                {"LastTerminal", New Spalte("", DatenArt.UUID, UUIDArt.Terminal)},
                {"Durchwurzelungstiefe", New Spalte("", DatenArt.INT)},
                {"AnzeigeWert", New Spalte("", DatenArt.INT)},
                {"StartJahr", New Spalte("", DatenArt.INT)},
                {"DruckWert", New Spalte("", DatenArt.INT)},
                {"AnzeigeModus", New Spalte("", DatenArt.INT)},
                {"BuchungsModus", New Spalte("", DatenArt.INT)},
                {"IgnorierteUpdates", New Spalte("", DatenArt.INT)},
                {"AnzeigeGruppieren", New Spalte("", DatenArt.BOOL)},
                {"Excelpruefen", New Spalte("", DatenArt.BOOL)},
                {"OGSStoffStrom", New Spalte("", DatenArt.BOOL)},
                {"KommentarOpen", New Spalte("", DatenArt.BOOL)},
                {"DuengungOpen", New Spalte("", DatenArt.BOOL)},
                {"NurKulturenBWCode", New Spalte("", DatenArt.BOOL)},
                {"PortalBWPrdouktiv", New Spalte("", DatenArt.BOOL)},
                {"Stoffstrombilanz", New Spalte("", DatenArt.BOOL)},
                {"BioGas", New Spalte("", DatenArt.BOOL)},
                {"WasserFuehrung", New Spalte("", DatenArt.BOOL)},
                {"IgnoreExcelCheck", New Spalte("", DatenArt.BOOL)},
                {"AgrirouterQA", New Spalte("", DatenArt.BOOL)},
                {"KulturMehrfachwahl", New Spalte("", DatenArt.BOOL)},
                {"KronenhoeheAlsFahktor", New Spalte("", DatenArt.BOOL)},
                {"ZeigeSchnellEinstieg", New Spalte("", DatenArt.BOOL)},
                {"ZeigeFertikation", New Spalte("", DatenArt.BOOL)},
                {"PSerweitert", New Spalte("", DatenArt.BOOL)},
                {"AuftragAnTerminal", New Spalte("", DatenArt.BOOL)},
                {"KostenErfassen", New Spalte("", DatenArt.BOOL)},
                {"NettoFlaeche", New Spalte("", DatenArt.BOOL)},
                {"XSchlaege", New Spalte("", DatenArt.BOOL)},
                {"TimelineKompakt", New Spalte("", DatenArt.BOOL)},
                {"LightVersion", New Spalte("", DatenArt.BOOL)},
                {"SchlaegeOhneKultur", New Spalte("", DatenArt.BOOL)},
                {"SchlagBemerkung", New Spalte("", DatenArt.BOOL)},
                {"SortierungAufAb", New Spalte("", DatenArt.BOOL)},
                {"NurAktiveSchlaege", New Spalte("", DatenArt.BOOL)},
                {"ShowLetztmals", New Spalte("", DatenArt.BOOL)},
                {"SortierModus", New Spalte("", DatenArt.INT)},
                {"FarbModell", New Spalte("", DatenArt.INT)},
                {"ZinsErfassen", New Spalte("", DatenArt.BOOL)},
                {"AlleBetriebe", New Spalte("", DatenArt.BOOL)},
                {"ZeigePlanung", New Spalte("", DatenArt.BOOL)},
                {"ZeigeGebucht", New Spalte("", DatenArt.BOOL)},
                {"ZeigeAuftrag", New Spalte("", DatenArt.BOOL)},
                {"ZeigeVorlaufig", New Spalte("", DatenArt.BOOL)},
                {"ZeigeAutoDok", New Spalte("", DatenArt.BOOL)},
                {"SchlagKompakt", New Spalte("", DatenArt.BOOL)},
                {"AuftragDirektDrucken", New Spalte("", DatenArt.BOOL)},
                {"ZinsSatz", New Spalte("", DatenArt.DOUBLE_)},
                {"ZinsGruenland", New Spalte("", DatenArt.DOUBLE_)},
                {"ZinsWinterKultur", New Spalte("", DatenArt.DOUBLE_)},
                {"ZinsSommerKultur", New Spalte("", DatenArt.DOUBLE_)},
                {"HumusGruenland", New Spalte("", DatenArt.DOUBLE_)},
                {"HumusAckerland", New Spalte("", DatenArt.DOUBLE_)},
                {"UseProxy", New Spalte("", DatenArt.BOOL)},
                {"ProxyPort", New Spalte("", DatenArt.INT)},
                {"TimeLineZoom", New Spalte("", DatenArt.DOUBLE_)},
                {"LogWinLeft", New Spalte("", DatenArt.DOUBLE_)},
                {"LogWinTop", New Spalte("", DatenArt.DOUBLE_)},
                {"LogWinHeight", New Spalte("", DatenArt.DOUBLE_)},
                {"LogWinWidth", New Spalte("", DatenArt.DOUBLE_)},
                {"FontSize", New Spalte("", DatenArt.DOUBLE_)},
                {"MapProvider", New Spalte("", DatenArt.UUID, UUIDArt.Betrieb)},
                {"ProxyUser", New Spalte("", DatenArt.VARCHAR(255))},
                {"ProxyAdresse", New Spalte("", DatenArt.VARCHAR(255))},
                {"ProxyPWD", New Spalte("", DatenArt.VARCHAR(255))},
                {"ProxyDomain", New Spalte("", DatenArt.VARCHAR(255))}
                            }, False)
        End Sub

        ''' <summary>
        ''' Runs for each created row before the base handling. For data versions 1 to 29 it copies
        ''' legacy per-row stock flags into the shared settings and saves them, then hands the same
        ''' object on to the base implementation.
        ''' </summary>
        Protected Overrides Function ElementIsCreated(o2 As Object, row As DataRow) As Object
            Dim einstellung = DirectCast(o2, UserSetting)

            ' The range is exclusive at both ends. Version 0 is skipped, as is 30 or higher. For
            ' example, DatenVersion 29 migrates and DatenVersion 30 does not.
            If Datenmodel.DatenVersion > 0 AndAlso Datenmodel.DatenVersion < 30 Then
                ' These four column names are absent from the current Tabelle definition, so they
                ' are read straight from the row. DirectCast to Boolean? requires getDBItem to
                ' return either a boxed Boolean or Nothing for DatenArt.BOOL.
                Dim mdLagerEinzelbetrieb = DirectCast(getDBItem(row, "MDLagerEinzelbetrieb", DatenArt.BOOL), Boolean?)
                Dim pSLagerEinzelbetrieb = DirectCast(getDBItem(row, "PSLagerEinzelbetrieb", DatenArt.BOOL), Boolean?)
                Dim zFLagerEinzelbetrieb = DirectCast(getDBItem(row, "ZFLagerEinzelbetrieb", DatenArt.BOOL), Boolean?)
                Dim saatgutlagerEinzelbetrieb = DirectCast(getDBItem(row, "SaatgutlagerEinzelbetrieb", DatenArt.BOOL), Boolean?)

                ' Only a stored True is carried over. Nothing or False leaves the shared setting
                ' as it is, so a True set earlier is not reset by a later row holding False.
                If mdLagerEinzelbetrieb.HasValue AndAlso mdLagerEinzelbetrieb.Value Then
                    einstellung.MDLagerEinzelbetrieb = True
                End If
                If pSLagerEinzelbetrieb.HasValue AndAlso pSLagerEinzelbetrieb.Value Then
                    einstellung.PSLagerEinzelbetrieb = True
                End If
                If zFLagerEinzelbetrieb.HasValue AndAlso zFLagerEinzelbetrieb.Value Then
                    einstellung.ZFLagerEinzelbetrieb = True
                End If
                If saatgutlagerEinzelbetrieb.HasValue AndAlso saatgutlagerEinzelbetrieb.Value Then
                    einstellung.SaatgutlagerEinzelbetrieb = True
                End If
                ' This saves even when no flag was True. Only settings whose Wert differs from
                ' lastWert are written (see Speichern), and then the row itself is saved through
                ' the base class.
                einstellung.Speichern()
            End If

            ' The migrated object is passed on, so the base sees the same instance whose
            ' SettingMAP was just flushed.
            Return MyBase.ElementIsCreated(einstellung, row)
        End Function


        ''' <summary>
        ''' One user's settings row. Its shared-setting properties are backed by Settings records
        ''' that every row reaches through the same UUIDs, so two rows writing the same property
        ''' target the same record.
        ''' </summary>
        Public Class UserSetting
            Inherits DatenElemetMaster

            ''' <summary>
            ''' Only the parent is assigned here. In VB the property initializers below run before
            ''' this body, so their Datenmodel lookups happen before Parent is set.
            ''' </summary>
            Sub New(P As DatenMaster)
                Parent = P
            End Sub

            ''' <summary>
            ''' Each number is turned into a Setting UUID through
            ''' Stuff.GetUUIDfromValue(UUIDArt.Setting, n). A number therefore identifies a stored
            ''' record and must stay stable. Changing a value points the property at a different
            ''' record, and two members with the same value would share one record.
            ''' </summary>
            Enum SharedSettings
                DatenVersion = 1
                ProgVersion = 999
                KronenHoeheFaktor = 1001
                Ferigation = 1002
                BioGas = 1003
                VorernteDoku = 1004
                ECPflicht = 1005
                Flurstuecke = 1006
                AbFuhrStattEnzug = 1007
                AppStanortDauerhaft = 1008
                WelvaViaUpdate = 1009
                ZeitErfassen = 1010
                PreiseErfassen = 1011
                StartMonatDuengejahr = 1012
                IsoXmlUnbekannteMaschineFehler = 1013
                Weidehaltung = 1014
                ArtenreichesGruenland = 1015
                PSEinzel = 1016
                MDEinzel = 1017
                ZFEinzel = 1018
                SaatgutEinzel = 1019
                NeuerSatzBE = 1020
                SymedexMeldeZeitpunkt = 1021
                AutoDokMindesthits = 1022
                HinweissGelesen = 1023
                ValnoniaBetriebName = 1024
                Helferlohn = 1025
                Datenbanksperre = 1026
                Restart = 1027
                PSDatenstand = 1028
                GemuseSatzErstellen = 1030
                PsIndiationeneUpdated = 1031
                AgriRouterToken = 1032
                AgriRouterRefreshToken = 1033
                AgriRouterExpires = 1034
                BabyLeaf = 1035
                AutoDokZeitModell = 1201
                CeresUser = 110021
                CeresPWD = 110022
                FarmBlickUer = 110025
                AgrirouterQA = 131214
                AgriRouter = 131215

            End Enum
            ''' <summary>
            ''' Flushes shared settings first, then the row. Only entries in SettingMAP are
            ''' considered, which means settings written through WriteSetting on this instance.
            ''' Values that were only read are never saved from here.
            ''' </summary>
            Public Overrides Function Speichern(Optional ausfuehren As Boolean = True, Optional childs As Boolean = True, Optional speichernVorgaenger As List(Of Object) = Nothing) As List(Of Query)
                For Each Setting In SettingMAP.Values
                    ' This is a plain string comparison. Writing the same text again, for example
                    ' "True" over "True", triggers no save for that setting.
                    If Setting.Wert <> Setting.lastWert Then
                        Setting.Speichern()
                    End If
                Next
                Return MyBase.Speichern(ausfuehren, childs, speichernVorgaenger)
            End Function

            ''' <summary>
            ''' Per-row cache of shared Setting objects that were written through WriteSetting.
            ''' ReadGlobalSetting looks here first, so a value written but not yet saved is what
            ''' later reads return. ReadGlobalSetting never adds entries.
            ''' </summary>
            Dim SettingMAP As New Dictionary(Of SharedSettings, Settings.Setting)
            ''' <summary>
            ''' Resolves a shared setting and converts it by DataTyp. It checks the local SettingMAP
            ''' first, then the global Settings collection by the derived UUID. Only BOOL and INT
            ''' are converted here. Every other type returns the raw Wert, and the calling
            ''' property's return type performs the implicit conversion.
            ''' </summary>
            Public Function ReadGlobalSetting(wert As SharedSettings, DataTyp As DatenArt) As Object
                Dim setting As Settings.Setting = Nothing
                If SettingMAP.ContainsKey(wert) Then
                    setting = SettingMAP(wert)
                Else
                    ' If the global Settings collection is not loaded yet, setting stays Nothing
                    ' and the defaults below apply instead of throwing.
                    If Datenmodel.Grunddaten.Settings IsNot Nothing Then
                        ' Lookups go through the collection's indexer by UUID. WriteSetting relies
                        ' on the same indexer and on it yielding Nothing for an unknown Id.
                        setting = Datenmodel.Grunddaten.Settings(Stuff.GetUUIDfromValue(UUIDArt.Setting, CInt(wert)))
                    End If
                End If
                If setting IsNot Nothing Then
                    ' DatenArt members are compared by reference with Is, so DataTyp must be the
                    ' same shared instance, not an equal copy. CBool parses the stored text, such
                    ' as "True" or "False", as written by value.ToString in the setters.
                    If DataTyp Is DatenArt.BOOL Then
                        Return CBool(setting.Wert)
                    ElseIf DataTyp Is DatenArt.INT Then
                        ' Blank or whitespace text counts as 0. For example, Wert "" gives 0, and
                        ' Wert "12" gives 12 through CInt.
                        If String.IsNullOrWhiteSpace(setting.Wert) Then
                            Return 0
                        Else
                            Return CInt(setting.Wert)
                        End If
                    End If
                    ' This covers DOUBLE_, DATETIME and LONGTEXT. The string is returned
                    ' unchanged, and the receiving property converts it. For example, HelferLohn
                    ' turns "12,5" into a Double according to the current culture.
                    Return setting.Wert
                Else
                    ' Defaults for a missing record. BOOL gives False except for ZeitErfassen and
                    ' PreiseErfassen, which give True. INT gives 0, and every other type gives
                    ' Nothing.
                    If DataTyp Is DatenArt.BOOL Then
                        Select Case wert
                            Case SharedSettings.ZeitErfassen
                                Return True
                            Case SharedSettings.PreiseErfassen
                                Return True
                        End Select
                        Return False
                    ElseIf DataTyp Is DatenArt.INT Then
                        Return 0
                    End If
                    ' Nothing converts to the default of the receiving property type: 0 for a
                    ' Double, Date.MinValue for a Date, and Nothing for a String.
                    Return Nothing
                End If
            End Function

            ''' <summary>
            ''' Finds or creates the Setting for an enum number, registers it in SettingMAP and sets
            ''' its Wert. Nothing is persisted here. Saving happens only in Speichern, when Wert
            ''' differs from lastWert.
            ''' </summary>
            Private Function WriteSetting(wert As SharedSettings, value As String) As Settings.Setting
                Dim setting As Settings.Setting
                If SettingMAP.ContainsKey(wert) Then
                    setting = SettingMAP(wert)
                Else
                    ' The enum value converts implicitly to Integer. ReadGlobalSetting uses the
                    ' same value for its UUID, so both methods address the same record.
                    Dim settingNummer As Integer = wert
                    ' Unlike ReadGlobalSetting, this does not check whether
                    ' Datenmodel.Grunddaten.Settings is Nothing before indexing into it.
                    setting = Datenmodel.Grunddaten.Settings(Stuff.GetUUIDfromValue(UUIDArt.Setting, settingNummer))
                    If setting Is Nothing Then
                        setting = New Settings.Setting(Datenmodel.Grunddaten.Settings)
                        ' CreateNewId runs first and its Id is then overwritten. The final Id is
                        ' the deterministic UUID for the enum number, so a later ReadGlobalSetting
                        ' finds this record.
                        setting.CreateNewId()
                        setting.Id = Stuff.GetUUIDfromValue(UUIDArt.Setting, settingNummer)
                    End If
                    ' Registering the setting in the map is what makes Speichern consider it and
                    ' lets reads on this row see the pending value.
                    SettingMAP(wert) = setting
                End If
                setting.Wert = value
                Return setting
            End Function


            ''' <summary>
            ''' Plain auto-properties from here on belong to this row only and correspond to the
            ''' table columns of the same name, except ShowInnerPolygon, which has no column.
            ''' </summary>
            Property ShowInnerPolygon As Boolean
            Property LogWinLeft As Double = 1400
            Property LogWinTop As Double = 200
            Property LogWinWidth As Double = 200
            Property LogWinHeight As Double = 400
            Property TimeLineZoom As Double = 1
            Property Name As String
            Property Zuordnungen As String
            Property OGSStoffStrom As Boolean
            Property NurKulturenBWCode As Boolean
            Property PortalBWPrdouktiv As Boolean = True
            ''' <summary>
            ''' Default for a new row. Any value loaded from the row's own ISOXMLVersion column
            ''' replaces it.
            ''' </summary>
            Property ISOXMLVersion As String = "4.2"
            Property Stoffstrombilanz As Boolean
            Property NurAktiveSchlaege As Boolean
            Property TimelineKompakt As Boolean
            Property AuftragDirektDrucken As Boolean
            Property AlleBetriebe As Boolean
            Property ZeigeGebucht As Boolean = True
            Property ZeigeAuftrag As Boolean
            Property ZeigePlanung As Boolean
            Property ZeigeVorlaufig As Boolean
            Property ZeigeAutoDok As Boolean
            Property SchlagKompakt As Boolean

            Dim farbe As Integer
            Property FarbModell As Integer

            ''' <summary>
            ''' The value is stored as text from value.ToString. Reading returns that raw string,
            ''' which is converted to Double by the current culture. A missing record yields 0.
            ''' </summary>
            Property HelferLohn As Double
                Get
                    Return ReadGlobalSetting(SharedSettings.Helferlohn, DatenArt.DOUBLE_)
                End Get
                Set(value As Double)
                    WriteSetting(SharedSettings.Helferlohn, value.ToString)
                End Set
            End Property

            ''' <summary>
            ''' The Integer is passed to the String parameter through implicit conversion. Reading a
            ''' blank or missing value gives 0.
            ''' </summary>
            Property Datenbanksperre As Integer
                Get
                    Return ReadGlobalSetting(SharedSettings.Datenbanksperre, DatenArt.INT)
                End Get
                Set(value As Integer)
                    WriteSetting(SharedSettings.Datenbanksperre, value)
                End Set
            End Property

            ''' <summary>
            ''' A stored 0, a blank value or a missing record all read as 3, so 0 cannot be kept.
            ''' For example, writing 0 stores "0", and the next read returns 3.
            ''' </summary>
            Property AutoDokMindesthits As Integer
                Get
                    Dim mindesthits As Integer = ReadGlobalSetting(SharedSettings.AutoDokMindesthits, DatenArt.INT)
                    If mindesthits = 0 Then mindesthits = 3

                    Return mindesthits
                End Get
                Set(value As Integer)
                    WriteSetting(SharedSettings.AutoDokMindesthits, value.ToString)
                End Set
            End Property
            ''' <summary>
            ''' Stored with Date.ToString and read back through implicit string-to-Date conversion,
            ''' both in the current culture. A missing record reads as Date.MinValue.
            ''' </summary>
            Property PSDatenStand As Date
                Get
                    Return ReadGlobalSetting(SharedSettings.PSDatenstand, DatenArt.DATETIME)
                End Get
                Set(value As Date)
                    WriteSetting(SharedSettings.PSDatenstand, value.ToString())
                End Set
            End Property
            ''' <summary>
            ''' Backed by the shared record PsIndiationeneUpdated and stored as "True" or "False".
            ''' </summary>
            Property PsIndiUpdated As Boolean
                Get
                    Return ReadGlobalSetting(SharedSettings.PsIndiationeneUpdated, DatenArt.BOOL)
                End Get
                Set(value As Boolean)
                    WriteSetting(SharedSettings.PsIndiationeneUpdated, value.ToString)
                End Set
            End Property
            Property BabyLeaf As Boolean
                Get
                    Return ReadGlobalSetting(SharedSettings.BabyLeaf, DatenArt.BOOL)
                End Get
                Set(value As Boolean)
                    WriteSetting(SharedSettings.BabyLeaf, value.ToString)
                End Set
            End Property

            ''' <summary>
            ''' Same text round-trip as PSDatenStand. A missing record yields Date.MinValue.
            ''' </summary>
            Property SymedexMeldezeitpunkt As Date
                Get
                    Return ReadGlobalSetting(SharedSettings.SymedexMeldeZeitpunkt, DatenArt.DATETIME)
                End Get
                Set(value As Date)
                    WriteSetting(SharedSettings.SymedexMeldeZeitpunkt, value.ToString)
                End Set
            End Property
            Property HinweissGelesen As Boolean
                Get
                    Return ReadGlobalSetting(SharedSettings.HinweissGelesen, DatenArt.BOOL)
                End Get
                Set(value As Boolean)
                    WriteSetting(SharedSettings.HinweissGelesen, value.ToString)

                End Set
            End Property

            ''' <summary>
            ''' This property and the three that follow are the targets of the ElementIsCreated
            ''' migration. Setting them to True there adds them to SettingMAP so that the following
            ''' Speichern writes them.
            ''' </summary>
            Property MDLagerEinzelbetrieb As Boolean
                Get
                    Return ReadGlobalSetting(SharedSettings.MDEinzel, DatenArt.BOOL)
                End Get
                Set(value As Boolean)
                    WriteSetting(SharedSettings.MDEinzel, value.ToString)
                End Set
            End Property
            Property PSLagerEinzelbetrieb As Boolean
                Get
                    Return ReadGlobalSetting(SharedSettings.PSEinzel, DatenArt.BOOL)
                End Get
                Set(value As Boolean)
                    WriteSetting(SharedSettings.PSEinzel, value.ToString)
                End Set
            End Property
            Property ZFLagerEinzelbetrieb As Boolean
                Get
                    Return ReadGlobalSetting(SharedSettings.ZFEinzel, DatenArt.BOOL)
                End Get
                Set(value As Boolean)
                    WriteSetting(SharedSettings.ZFEinzel, value.ToString)
                End Set
            End Property
            Property SaatgutlagerEinzelbetrieb As Boolean
                Get
                    Return ReadGlobalSetting(SharedSettings.SaatgutEinzel, DatenArt.BOOL)
                End Get
                Set(value As Boolean)
                    WriteSetting(SharedSettings.SaatgutEinzel, value.ToString)
                End Set
            End Property
            ''' <summary>
            ''' Backed by the shared record NeuerSatzBE, so the value is common to all rows, not
            ''' kept per user.
            ''' </summary>
            Property NeuerSatzAlsBE As Boolean
                Get
                    Return ReadGlobalSetting(SharedSettings.NeuerSatzBE, DatenArt.BOOL)
                End Get
                Set(value As Boolean)
                    WriteSetting(SharedSettings.NeuerSatzBE, value.ToString)
                End Set
            End Property

            Property BioGas As Boolean
                Get
                    Return ReadGlobalSetting(SharedSettings.BioGas, DatenArt.BOOL)
                End Get
                Set(value As Boolean)
                    WriteSetting(SharedSettings.BioGas, value.ToString)
                End Set
            End Property
            Property GemueseSatzErstellenVoreinstellung As Boolean
                Get
                    Return ReadGlobalSetting(SharedSettings.GemuseSatzErstellen, DatenArt.BOOL)
                End Get
                Set(value As Boolean)
                    WriteSetting(SharedSettings.GemuseSatzErstellen, value.ToString)
                End Set
            End Property

            ''' <summary>
            ''' A missing or blank value reads as 0. No range check is made on the stored month
            ''' number.
            ''' </summary>
            Property StartmonatDuengejahr As Integer
                Get
                    Return ReadGlobalSetting(SharedSettings.StartMonatDuengejahr, DatenArt.INT)
                End Get
                Set(value As Integer)
                    WriteSetting(SharedSettings.StartMonatDuengejahr, value.ToString)
                End Set
            End Property

            ''' <summary>
            ''' Reads and writes the shared record numbered IsoXmlUnbekannteMaschineFehler. A
            ''' missing record gives False.
            ''' </summary>
            Public Property IsoXmlUnbekannteMaschineIgnorieren As Boolean
                Get
                    Return ReadGlobalSetting(SharedSettings.IsoXmlUnbekannteMaschineFehler, DatenArt.BOOL)

                End Get
                Set(value As Boolean)
                    WriteSetting(SharedSettings.IsoXmlUnbekannteMaschineFehler, value.ToString)
                End Set
            End Property

            ''' <summary>
            ''' Unlike the enum member of the same name, this is a plain row value and is not routed
            ''' through shared settings.
            ''' </summary>
            Public Property AgrirouterQA As Boolean
            Public Property KulturMehrfachwahl As Boolean
            ''' <summary>
            ''' Backed by the shared record KronenHoeheFaktor, even though the table also lists a
            ''' column with this property's name.
            ''' </summary>
            Public Property KronenhoeheAlsFahktor As Boolean
                Get
                    Return ReadGlobalSetting(SharedSettings.KronenHoeheFaktor, DatenArt.BOOL)

                End Get
                Set(value As Boolean)
                    WriteSetting(SharedSettings.KronenHoeheFaktor, value.ToString)

                End Set
            End Property

            ''' <summary>
            ''' Stored as text with Date.ToString. A missing record reads as Date.MinValue.
            ''' </summary>
            Property LetztesWelvaviaUpdate As Date
                Get
                    Return ReadGlobalSetting(SharedSettings.WelvaViaUpdate, DatenArt.DATETIME)
                End Get
                Set(value As Date)
                    WriteSetting(SharedSettings.WelvaViaUpdate, value.ToString())
                End Set
            End Property
            ''' <summary>
            ''' A stored 0, a blank value or a missing record all read as 1. For example, a blank
            ''' Wert gives CInt-free 0 and then 1. Writing 0 cannot be told apart from not set.
            ''' </summary>
            Public Property AutoDokZeitModell As Integer
                Get
                    Dim Auto As Integer = ReadGlobalSetting(SharedSettings.AutoDokZeitModell, DatenArt.INT)
                    If Auto = 0 Then Auto = 1
                    Return Auto
                End Get
                Set(value As Integer)
                    WriteSetting(SharedSettings.AutoDokZeitModell, value.ToString)
                End Set
            End Property
            ''' <summary>
            ''' Defaults for a new row. Loaded column values replace them.
            ''' </summary>
            Property PSerweitert As Boolean = True
            Property Durchwurzelungstiefe As Integer = 90
            ''' <summary>
            ''' Refers to a Betrieb object. Its column is declared as a UUID of UUIDArt.Betrieb.
            ''' </summary>
            Property Startbetrieb As Betriebe.Betrieb
            ''' <summary>
            ''' Nullable, so a row without a terminal keeps Nothing rather than an empty Guid.
            ''' </summary>
            Property LastTerminal As Guid?
            Property ZeigeSchnellEinstieg As Boolean = True
            ''' <summary>
            ''' Backed by the shared record Ferigation, although a column of this property's name is
            ''' also declared in the table.
            ''' </summary>
            Property ZeigeFertikation As Boolean
                Get
                    Return ReadGlobalSetting(SharedSettings.Ferigation, DatenArt.BOOL)
                End Get
                Set(value As Boolean)
                    WriteSetting(SharedSettings.Ferigation, value.ToString)

                End Set
            End Property
            Property VorernteDokumentation As Boolean
                Get
                    Return ReadGlobalSetting(SharedSettings.VorernteDoku, DatenArt.BOOL)
                End Get
                Set(value As Boolean)
                    WriteSetting(SharedSettings.VorernteDoku, value.ToString)
                End Set
            End Property
            ''' <summary>
            ''' Text is stored as given and returned unchanged. A missing record returns Nothing.
            ''' This and the following token, date and user properties go through the shared
            ''' Settings records, so all rows see the same value.
            ''' </summary>
            Property AgriRouterToken As String
                Get
                    Return ReadGlobalSetting(SharedSettings.AgriRouterToken, DatenArt.LONGTEXT)
                End Get
                Set(value As String)
                    WriteSetting(SharedSettings.AgriRouterToken, value)
                End Set
            End Property
            Property AgriRouterRefreshToken As String
                Get
                    Return ReadGlobalSetting(SharedSettings.AgriRouterRefreshToken, DatenArt.LONGTEXT)
                End Get
                Set(value As String)
                    WriteSetting(SharedSettings.AgriRouterRefreshToken, value)
                End Set
            End Property
            ''' <summary>
            ''' The Date is passed to the String parameter by implicit conversion, unlike the other
            ''' date setters, which call ToString. A missing record reads as Date.MinValue.
            ''' </summary>
            Property AgriRouterExpires As Date
                Get
                    Return ReadGlobalSetting(SharedSettings.AgriRouterExpires, DatenArt.DATETIME)
                End Get
                Set(value As Date)
                    WriteSetting(SharedSettings.AgriRouterExpires, value)
                End Set
            End Property

            ''' <summary>
            ''' The getter reads the shared record FarmBlickUer. A missing record returns Nothing.
            ''' </summary>
            Property FarmBlickUser As String
                Get
                    Return ReadGlobalSetting(SharedSettings.FarmBlickUer, DatenArt.LONGTEXT)
                End Get
                Set(value As String)
                    WriteSetting(SharedSettings.FarmBlickUer, value)
                End Set
            End Property


            ''' <summary>
            ''' The credential properties are kept as plain strings in shared Settings records, in
            ''' the same way as every other LONGTEXT setting.
            ''' </summary>
            Property CeresUser As String
                Get
                    Return ReadGlobalSetting(SharedSettings.CeresUser, DatenArt.LONGTEXT)
                End Get
                Set(value As String)
                    WriteSetting(SharedSettings.CeresUser, value)
                End Set
            End Property

            Property ValnoniaBetriebName As String
                Get
                    Return ReadGlobalSetting(SharedSettings.ValnoniaBetriebName, DatenArt.LONGTEXT)
                End Get
                Set(value As String)
                    WriteSetting(SharedSettings.ValnoniaBetriebName, value)
                End Set
            End Property

            Property CeresPWD As String
                Get
                    Return ReadGlobalSetting(SharedSettings.CeresPWD, DatenArt.LONGTEXT)
                End Get
                Set(value As String)
                    WriteSetting(SharedSettings.CeresPWD, value)
                End Set
            End Property
            Property AuftragAnTerminal As Boolean
            ''' <summary>
            ''' These are the defaults for a new row, 65561 and -99. Loaded column values replace
            ''' them.
            ''' </summary>
            Property AnzeigeWert As Integer = 65561
            Property AnzeigeModus As Integer = -99
            Property AnzeigeGruppieren As Boolean = True
            ''' <summary>
            ''' A missing record reads as True, one of the two BOOL exceptions in ReadGlobalSetting.
            ''' </summary>
            Property ZeitErfassen As Boolean
                Get
                    Return ReadGlobalSetting(SharedSettings.ZeitErfassen, DatenArt.BOOL)
                End Get
                Set(value As Boolean)
                    WriteSetting(SharedSettings.ZeitErfassen, value.ToString)
                End Set
            End Property
            ''' <summary>
            ''' Uses the shared record PreiseErfassen, whose missing-record default is True. This
            ''' differs from the property name and from the column declared for it.
            ''' </summary>
            Property KostenErfassen As Boolean
                Get
                    Return ReadGlobalSetting(SharedSettings.PreiseErfassen, DatenArt.BOOL)
                End Get
                Set(value As Boolean)
                    WriteSetting(SharedSettings.PreiseErfassen, value.ToString)
                End Set
            End Property
            ''' <summary>
            ''' A missing record reads as False. The value is shared by all rows.
            ''' </summary>
            Property FlurStueckeVerwenden As Boolean
                Get
                    Return ReadGlobalSetting(SharedSettings.Flurstuecke, DatenArt.BOOL)
                End Get
                Set(value As Boolean)
                    WriteSetting(SharedSettings.Flurstuecke, value.ToString)
                End Set
            End Property

            Property ECPflicht As Boolean
                Get
                    Return ReadGlobalSetting(SharedSettings.ECPflicht, DatenArt.BOOL)
                End Get
                Set(value As Boolean)
                    WriteSetting(SharedSettings.ECPflicht, value.ToString)
                End Set
            End Property
            ''' <summary>
            ''' These initializers run for every new UserSetting and index Datenmodel.Stammdaten
            ''' with GetElement(2) and GetElement(-1). The master data must therefore be loaded
            ''' before any UserSetting is constructed.
            ''' </summary>
            Property OptionStartJahr As Stammdaten.StammdatenMaster.StammdatenElement = Datenmodel.Stammdaten.OptionStartJahr.GetElement(2)
            ''' <summary>
            ''' CType needs the element returned for -1 to be a DuengeModell or Nothing. Otherwise
            ''' construction fails.
            ''' </summary>
            Property DuengeModell As Stammdaten.DuengeModelle.DuengeModell = CType(Datenmodel.Stammdaten.DuengeModell.GetElement(-1), Stammdaten.DuengeModelle.DuengeModell)
            Property NettoFlaeche As Boolean
            ''' <summary>
            ''' This property and ArtenreichesGruenland below are stored as shared records and
            ''' default to False when missing.
            ''' </summary>
            Property WeideHaltung As Boolean
                Get
                    Return ReadGlobalSetting(SharedSettings.Weidehaltung, DatenArt.BOOL)
                End Get
                Set(value As Boolean)
                    WriteSetting(SharedSettings.Weidehaltung, value.ToString)
                End Set
            End Property
            Property ArtenreichesGruenland As Boolean
                Get
                    Return ReadGlobalSetting(SharedSettings.ArtenreichesGruenland, DatenArt.BOOL)
                End Get
                Set(value As Boolean)
                    WriteSetting(SharedSettings.ArtenreichesGruenland, value.ToString)
                End Set
            End Property
            ''' <summary>
            ''' Plain row values again, mapped to the columns of the same name. ProxyPort starts at
            ''' 80 and XSchlaege and SchlaegeOhneKultur at True for a new row.
            ''' </summary>
            Property SortierModus As Integer
            Property SortierungAufAb As Boolean
            Property XSchlaege As Boolean = True
            Property UseProxy As Boolean
            Property ProxyPort As Integer = 80
            Property ProxyAdresse As String
            Property ProxyUser As String
            Property ProxyDomain As String
            Property ProxyPWD As String
            Property SchlaegeOhneKultur As Boolean = True
            Property SchlagBemerkung As Boolean
            Property DruckWert As Integer
            Property BuchungsModus As Integer
            Property IgnoreExcelCheck As Boolean
            Property ShowLetztmals As Boolean
            ''' <summary>
            ''' Backed by the shared record AbFuhrStattEnzug, which has no column in this table.
            ''' </summary>
            Property AbfuhrAnstattEnzug As Boolean
                Get
                    Return ReadGlobalSetting(SharedSettings.AbFuhrStattEnzug, DatenArt.BOOL)
                End Get
                Set(value As Boolean)
                    WriteSetting(SharedSettings.AbFuhrStattEnzug, value.ToString)
                End Set
            End Property
            ''' <summary>
            ''' Stored in the shared record AppStanortDauerhaft and stored as "True" or "False".
            ''' </summary>
            Property AppStandortDauerhaft As Boolean
                Get
                    Return ReadGlobalSetting(SharedSettings.AppStanortDauerhaft, DatenArt.BOOL)
                End Get
                Set(value As Boolean)
                    WriteSetting(SharedSettings.AppStanortDauerhaft, value.ToString)
                End Set
            End Property
            ''' <summary>
            ''' Defaults for a new row. Loaded column values replace them.
            ''' </summary>
            Property Excelpruefen As Boolean = True
            Property IgnorierteUpdates As Integer
            Property KommentarOpen As Boolean
            Property LightVersion As Boolean
            Property DuengungOpen As Boolean
            Property ZinsErfassen As Boolean
            ''' <summary>
            ''' Numeric defaults for a new row. They are replaced by the DOUBLE_ column values when
            ''' the row is loaded.
            ''' </summary>
            Property HumusGruenland As Double = 7
            Property HumusAckerland As Double = 3
            Property ZinsWinterKultur As Double = 7
            Property ZinsSommerKultur As Double = 5
            Property ZinsGruenland As Double = 6
            Property FontSize As Double = 10
            Property ZinsSatz As Double = 3.2
            Property WasserFuehrung As Boolean
            Public Property StartJahr As Integer
            ''' <summary>
            ''' A fixed Guid is the default for a new row. The MapProvider column is declared as a
            ''' UUID of UUIDArt.Betrieb.
            ''' </summary>
            Property MapProvider As Guid = Guid.Parse("9cb89d76-67e9-47cf-8137-b9ee9fc46388")


        End Class

    End Class


End Namespace
