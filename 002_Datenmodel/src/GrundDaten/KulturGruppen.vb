' Holds the crop groups of the data model as KulturGruppe elements keyed by Guid, with a Tabelle
' that maps their properties to the tblKulturGruppe columns. When rows come from the old Access
' source, ElementIsCreated derives category, work group, humus effect, Standard and IstContainer
' from the numeric row ID, and on that path Init also adds two fixed groups. On the other path, a
' group without a work group becomes its own work group. PSHierarchie walks the PS crop model
' upward from a group's PSCode through Stammdaten and caches the chain it finds.
Imports Datenmodel.Datenbank
Imports Datenmodel.Stammdaten
Imports Datenmodel.Stuff.KeyFunktionen

Namespace GrundDaten

    Public Class KulturGruppen
        Inherits DatenMaster

        ''' <summary>
        ''' Holds all loaded groups keyed by their Id; the constructor also names this property as a
        ''' string in Variablenname.
        ''' </summary>
        Public Property KulturGruppenListe As New ObservableDictionary(Of Guid, KulturGruppe)

        Public Class KulturGruppe
            Inherits DatenElemetMaster

            Public Sub New(P As DatenMaster)
                parent = P
            End Sub

            Public Property Name As String
            Public Property ECGruppe As Integer
            ''' <summary>
            ''' Holds Humuswirkungen values as a plain Integer; the Access import writes -1 or 1,
            ''' and other rows keep the default.
            ''' </summary>
            Public Property Humuswirkung As Integer
            ''' <summary>
            ''' Werte von Humuswirkung; 0 ist neutral
            ''' </summary>
            Public Enum Humuswirkungen
                Negativ = -1
                Positiv = 1
            End Enum
            Public Property Lagern As Boolean
            Public Property HatKatalog As Boolean
            Public Property PSCode As String
            Public Property SortenCode As String
            Public Property KistenFuellung As Double
            Public Property KulturKategorie As KulturKategorien.KulturKategorie
            Public Property Standard As Boolean
            Public Property IstContainer As Boolean
            ''' <summary>
            ''' Despite the name, this holds a KulturGruppe reference, not an ID; outside the Access
            ''' import, a group without one refers to itself.
            ''' </summary>
            Public Property ArbeitsGruppenID As KulturGruppe
            Private _PSHierarchie As Dictionary(Of String, PSKulturen.PSKultur)
            ''' <summary>
            ''' Maps each PS code, from PSCode up through the model chain, to its PSKultur element;
            ''' returns Nothing when PSCode is blank or building the chain fails.
            ''' </summary>
            Public ReadOnly Property PSHierarchie As Dictionary(Of String, PSKulturen.PSKultur)
                Get
                    If Not String.IsNullOrWhiteSpace(PSCode) Then
                        Try
                            ' Built once and cached; later reads return the cached chain as long
                            ' as PSCode is not blank.
                            If _PSHierarchie Is Nothing Then
                                _PSHierarchie = New Dictionary(Of String, PSKulturen.PSKultur)
                                Dim PSKultur = Me.Datenmodel.Stammdaten.PSKultur
                                Dim PSKulturgruppen = Me.Datenmodel.Stammdaten.PSKulturModell
                                _PSHierarchie.Add(PSCode, PSKultur.GetElement(PSCode))
                                Dim CurPSPath = PSCode
                                Do
                                    ' Each model element's Name is the code of the next level up,
                                    ' and a missing element or a blank Name ends the walk. For
                                    ' example, PSCode "X" whose model Name is "Y", and "Y" whose
                                    ' Name is blank, gives the keys X and Y.
                                    CurPSPath = PSKulturgruppen.GetElement(CurPSPath)?.Name
                                    If Not String.IsNullOrWhiteSpace(CurPSPath) Then
                                        ' Indexer assignment instead of Add, so a code met a
                                        ' second time overwrites its entry rather than throwing.
                                        _PSHierarchie(CurPSPath) = PSKultur.GetElement(CurPSPath)
                                    End If
                                Loop Until String.IsNullOrWhiteSpace(CurPSPath)
                            End If
                        Catch ex As Exception
                            ' Clearing the cache lets the next read try to build the chain again.
                            _PSHierarchie = Nothing
                            Return Nothing
                        End Try
                        Return _PSHierarchie
                    End If
                    Return Nothing
                End Get
            End Property
            Public Property VolumenGewicht As Double

        End Class

        Public Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)
            HauptKlasse = True
            Variablenname = "KulturGruppenListe"
            MyType = GetType(KulturGruppe)
            _datenArt = UUIDArt.KulturGruppe

            ' Keys are KulturGruppe property names; each Spalte gives the column name and data
            ' type, and UUID columns also name their UUIDArt.
            Tabelle = New Tabelle(Me, "KulturGruppe", "tblKulturGruppe", New Dictionary(Of String, Spalte) From
            {
                {"Id", New Spalte("KGruppenID", DatenArt.UUID, UUIDArt.KulturGruppe)},
                {"ArbeitsGruppenID", New Spalte("", DatenArt.UUID, UUIDArt.KulturGruppe, "Id")},
                {"KulturKategorie", New Spalte("", DatenArt.INT, UUIDArt.Stammdaten)},
                {"Name", New Spalte("KulturG", DatenArt.VARCHAR(255))},
                {"Standard", New Spalte("", DatenArt.BOOL)},
                {"IstContainer", New Spalte("", DatenArt.BOOL)},
                {"ECGruppe", New Spalte("ECGRuppe", DatenArt.INT)},
                {"Humuswirkung", New Spalte("", DatenArt.INT)},
                {"PSCode", New Spalte("PSCode", DatenArt.VARCHAR(10))},
                {"SortenCode", New Spalte("SortenCode", DatenArt.VARCHAR(5))},
                {"Lagern", New Spalte("Lagern", DatenArt.BOOL)},
                {"VolumenGewicht", New Spalte("", DatenArt.DOUBLE_)},
                {"HatKatalog", New Spalte("HatKatalog", DatenArt.BOOL)}
        })

        End Sub

        ''' <summary>
        ''' Runs for each loaded row with the new element o, which is late-bound; on the Access path
        ''' a row without a KGruppenID returns Nothing.
        ''' </summary>
        Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object
            If Tabelle.AccessAlt Then
                Dim tmpID As Integer = getDBItem(row, "KGruppenID")
                If tmpID = 0 Then
                    Return Nothing
                End If
                ' Every Access row gets category element 8 before the other fields are set.
                o.KulturKategorie = Me.Datenmodel.Stammdaten.KulturKategorie.GetElement(8)

                ' IDs 401–403 and 410–420 share fixed work groups, and every other ID gets the
                ' group whose UUID is built from its own ID; for example, 415 gets the group of
                ' value 74, and 120 gets the group of 120.
                If tmpID >= 401 AndAlso tmpID <= 403 Then
                    o.ArbeitsGruppenID = Me.Datenmodel.Grunddaten.KulturGruppen(GetUUIDfromValue(UUIDArt.KulturGruppe, 72))
                ElseIf tmpID >= 410 AndAlso tmpID <= 420 Then
                    o.ArbeitsGruppenID = Me.Datenmodel.Grunddaten.KulturGruppen(GetUUIDfromValue(UUIDArt.KulturGruppe, 74))
                Else
                    o.ArbeitsGruppenID = Me.Datenmodel.Grunddaten.KulturGruppen(GetUUIDfromValue(UUIDArt.KulturGruppe, tmpID))
                End If
                Select Case tmpID
                    ' The values -1 and 1 match Humuswirkungen.Negativ and Positiv; IDs in neither
                    ' list keep 0.
                    Case 10, 11, 12, 83, 99, 104, 112, 118, 119, 131, 172, 257, 258, 260 : o.Humuswirkung = -1
                    Case 27, 28, 29, 40, 41, 45, 46, 48, 49, 50, 51, 52, 75, 79, 80, 84, 115, 122, 130 : o.Humuswirkung = 1
                End Select
                ' For example, 415 gets Standard True, while IDs of 450 and above stay False.
                If tmpID < 450 Then
                    o.Standard = True
                End If
                If tmpID = 399 Then
                    o.IstContainer = True
                End If

            Else

                ' On the non-Access path a group without a work group becomes its own, so
                ' ArbeitsGruppenID is set for every element that passes through here.
                If o.ArbeitsGruppenID Is Nothing Then o.ArbeitsGruppenID = o


            End If
            Return o
        End Function
        Public Overrides Function Init() As Boolean
            ' The base Init must succeed first; if it fails, neither fixed group is added.
            If Not MyBase.Init() Then Return False
            If Tabelle.AccessAlt Then
                ' On each Access init, a fixed group built from value 398 is added; its Id
                ' replaces the one that CreateNewId produced.
                Dim neu As New KulturGruppe(Me) With {.Name = "Obstkulturen"}
                neu.CreateNewId()
                neu.Id = GetUUIDfromValue(UUIDArt.KulturGruppe, 398)
                neu.KulturKategorie = Me.Datenmodel.Stammdaten.KulturKategorie.GetElement("O")
                neu.ArbeitsGruppenID = neu
                neu.Standard = True
                neu.PSCode = "NNNOO"
                neu.HatKatalog = True
                KulturGruppenListe.Add(neu.Id, neu)

                Dim durchwachseneSilphieExist As Boolean
                ' Detection goes by PSCode "SIPPE", not by Id or Name, so an imported group with
                ' that code prevents a second one.
                For Each KG In KulturGruppenListe.Values
                    If KG.PSCode = "SIPPE" Then durchwachseneSilphieExist = True
                Next
                If Not durchwachseneSilphieExist Then
                    Dim neuSilphie As New KulturGruppe(Me) With {.Name = "Durchwachsene Silphie"}
                    neuSilphie.CreateNewId()
                    neuSilphie.Id = GetUUIDfromValue(UUIDArt.KulturGruppe, 363)
                    neuSilphie.KulturKategorie = Me.Datenmodel.Stammdaten.KulturKategorie.GetElement("A")
                    neuSilphie.ArbeitsGruppenID = neuSilphie
                    neuSilphie.PSCode = "SIPPE"
                    neuSilphie.Standard = True

                    KulturGruppenListe.Add(neuSilphie.Id, neuSilphie)
                End If
            End If

            Return True
        End Function

    End Class

End Namespace
