' Keeps the machine combinations in a dictionary keyed by Guid and maps them to and from the
' "tblMaschinensatz" table using the column map handed to the base class in the constructor. When
' an element is built from a row, ElementIsCreated finishes it. It reuses the machine-use list of
' an already loaded element with the same Id. For old Access data it also turns the numeric set
' number into flags or drops the row. MaschinenKombi holds the combination's data and counts its
' visible machines.
Namespace GrundDaten
Public Class MaschinenKombinationen
    Inherits DatenMaster
    Public Property MaschinenKombiListe As New ObservableDictionary(Of Guid, MaschinenKombi)
    Sub New(Datenmodel As Daten)
        MyBase.New(Datenmodel)
        Variablenname = NameOf(MaschinenKombiListe)
        MyType = GetType(MaschinenKombi)
        _datenArt = Stuff.KeyFunktionen.UUIDArt.MaschinenKombi
        HauptKlasse = True
        ' The keys match MaschinenKombi property names, and the first Spalte argument is the table
        ' column. Entries with an empty column name are given no table column.
        Tabelle = New Datenbank.Tabelle(Me, "MaschinenKombi", "tblMaschinensatz", New Dictionary(Of String, Spalte) From {
         {"Id", New Spalte("MaschinenSatzNr", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.MaschinenKombi)},
         {"geloescht", New Spalte("Ausblenden", Datenbank.DatenArt.BOOL)},
         {"Entfaellt", New Spalte("", Datenbank.DatenArt.BOOL)},
         {"Dienstleister", New Spalte("", Datenbank.DatenArt.BOOL)},
         {"Handarbeit", New Spalte("", Datenbank.DatenArt.BOOL)},
         {"KannDungAusbringen", New Spalte("", Datenbank.DatenArt.BOOL)},
         {"Name", New Spalte("MaschinenKombination", Datenbank.DatenArt.VARCHAR(50))},
         {"Einsatzbereich", New Spalte("Bereich", Datenbank.DatenArt.INT, Stuff.KeyFunktionen.UUIDArt.Stammdaten)},
         {"Filter", New Spalte("Filter", Datenbank.DatenArt.INT)},
         {"Standardtaetigkeit", New Spalte("Standarttätigkeit", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Arbeitsgang, "Id")},
         {"IstDynamisch", New Spalte("IstDynamisch", Datenbank.DatenArt.BOOL)},
         {"Standardzeit", New Spalte("Standartzeit", Datenbank.DatenArt.DOUBLE_)}
        })

    End Sub
    Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object
        ' The new object takes over the existing element's list instance, so machine uses already
        ' attached to that Id stay attached after a reload.
        If MaschinenKombiListe.ContainsKey(o.Id) Then
            Dim kBase = MaschinenKombiListe(o.id)
            o.MaschinenEinsatzListe = kBase.MaschinenEinsatzListe
        End If
        ' The first Select returns Nothing for set number 3, so no element comes back for that
        ' row. The second Select maps 1, 2 and 4 to flags. For example, a row with number 2 gets
        ' Name "Dienstleister" and Dienstleister True, while other numbers leave the flags
        ' unchanged.
        If Datenmodel.altesAccess Then
            Select Case getDBItem(row, "MaschinenSatzNr", Nothing)
                Case 3
                    'Wird nicht mehr benötiogt.
                    Return Nothing
                Case 2
                    o.Name = "Dienstleister"
            End Select
            Select Case getDBItem(row, "MaschinenSatzNr", Nothing)
                Case 1
                    o.Entfaellt = True
                Case 2
                    o.Dienstleister = True
                Case 4
                    o.Handarbeit = True
            End Select
        End If
        Return o
    End Function
    Public Class MaschinenKombi
        Inherits DatenElemetMaster
        Public Property Name As String

        Public Property Einsatzbereich As Stammdaten.StammdatenMaster.StammdatenElement
#Region "Vorgabezeiten"
        Public Property Filter As Integer
        Public Property Standardtaetigkeit As Arbeitsgaenge.Arbeitsgang
        Public Property Standardzeit As Double
        Public Property IstDynamisch As Boolean
        ''' <summary>
        ''' ElementIsCreated may replace this list with the one from an earlier element of the same
        ''' Id, so both objects then share one list.
        ''' </summary>
        Public Property MaschinenEinsatzListe As New List(Of MaschinenEinsaetze.MaschinenEinsatz)
#End Region
#Region "Alter Access"
        Public Property Dienstleister As Boolean
        Public Property Handarbeit As Boolean
        Public Property Entfaellt As Boolean
        Public Property KombiErstellen As Boolean
        Public Property KannDungAusbringen As Boolean
#End Region
        Sub New(P As DatenMaster)
            parent = P
        End Sub
        ''' <summary>
        ''' This is a reference comparison, so a different Maschine instance with the same data is
        ''' not found.
        ''' </summary>
        Public Function ContainsMaschine(Maschine As Maschinen.Maschine) As Boolean
            For Each e In MaschinenEinsatzListe
                If e.Maschine Is Maschine Then
                    Return True
                End If
            Next
            Return False
        End Function
        Public ReadOnly Property MaschinenAnzahl As Integer
            Get
                ' Only uses with Anzeigen set are counted.
                Return MaschinenEinsatzListe.Where(Function(M) M.Anzeigen).Count
            End Get
        End Property
        Public ReadOnly Property MaschinenAnzahlMitBeacon As Integer
            Get
                ' A machine whose Beacon is empty or only whitespace is left out of this count.
                Return MaschinenEinsatzListe.Where(Function(M) M.Anzeigen AndAlso Not String.IsNullOrWhiteSpace(M.Maschine.Beacon)).Count
            End Get
        End Property

    End Class
End Class
End Namespace
