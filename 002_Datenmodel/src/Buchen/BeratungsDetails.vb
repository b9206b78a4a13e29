' Loads consultation details from tblBeratung into BeratungsDetail records and links each one to a
' Sammelbuchung. In legacy access mode, ElementIsCreated builds the Sammelbuchung and its
' BuchungsZuordnung from the row. It also records the old integer id in BeratungsZuordnungsListe,
' where BeratungsBilder finds the booking for each image. For each unread detail, addToMap calls
' NeuBemerkungenAnzeigen on the Schlag of every assignment.
Imports System.Net.Cache
Imports Datenmodel.Datenbank
Imports Datenmodel.GrundDaten.Mitarbeitende
Imports Datenmodel.GrundDaten.Saetze
Imports Datenmodel.GrundDaten.Schlaege
Imports Datenmodel.Stuff
Imports MySql.Data.MySqlClient
Namespace Buchen
Public Class BeratungsDetails
    Inherits BuchungsDetailMaster
    Private Shared ReadOnly _instance As New Lazy(Of BeratungsDetails)(Function() New BeratungsDetails(Daten.Instance), System.Threading.LazyThreadSafetyMode.ExecutionAndPublication)

    ''' <summary>
    ''' On a server, each call builds a new instance from the given Daten. Elsewhere, every call
    ''' returns one shared instance, created lazily and thread-safely from Daten.Instance, and the
    ''' argument is ignored.
    ''' </summary>
    Public Shared Function Instance(Datenmodel As Daten) As BeratungsDetails
        If Daten.isServer Then
            Return New BeratungsDetails(Datenmodel)
        Else
            Return _instance.Value
        End If

    End Function

    Private Sub New(Datenmodel As Daten)
        MyBase.New(Datenmodel)
        realParent = False
        Variablenname = "BuchungsDetailListe"
        MyType = GetType(BeratungsDetail)
        _datenArt = KeyFunktionen.UUIDArt.BeratungDetail
        ResetAll()

    End Sub

    Public Overrides Sub ResetAll()
        ' Id and Sammelbuchung both read the Id column, so a detail and its Sammelbuchung share
        ' one key. geloescht is stored in Ausblenden.
        Tabelle = New Tabelle(Me, "BeratungDetail", "tblBeratung", New Dictionary(Of String, Spalte) From {
            {"Id", New Spalte("Id", DatenArt.UUID, KeyFunktionen.UUIDArt.BeratungDetail, Nothing, False, False)},
            {"geloescht", New Spalte("Ausblenden", DatenArt.BOOL)},
            {"Gelesen", New Spalte("Gelesen", DatenArt.BOOL)},
            {"Anmerkung", New Spalte("Anmerkung", DatenArt.LONGTEXT)},
            {"Lng", New Spalte("Lng", DatenArt.DOUBLE_)},
            {"Lat", New Spalte("Lat", DatenArt.DOUBLE_)},
            {"Sammelbuchung", New Spalte("Id", DatenArt.UUID, KeyFunktionen.UUIDArt.Sammelbuchung, "Id", False, False)}}, False, Nothing)
    End Sub

    Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object
        If Me.Tabelle.AccessAlt Then
            Dim SB = New Sammelbuchung(Me.Datenmodel.Buchungen.Sammelbuchungen)
            SB.CreateNewId()
            ' Registered before the Schlag check below, so a row dropped for lacking a Schlag
            ' still resolves for its images.
            Me.Datenmodel.Buchungen.BeratungsZuordnungsListe.Add(CInt(getDBItem(row, "Id", Nothing)), SB)

            o.SammelBuchung = SB
            SB.Mitarbeiter = Me.Datenmodel.Grunddaten.Mitarbeiter(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Mitarbeiter, getDBItem(row, "Berater", DatenArt.UUID), Nothing).Value)

            SB.Bereich = BuchungsBereich.Beratung


            Dim B = New BuchungsZuordnung(Me.Datenmodel.Buchungen.BuchungsZuordnungen)
            B.Schlag = Me.Datenmodel.Grunddaten.Schlaege(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Schlag, getDBItem(row, "Schlag", DatenArt.UUID), Nothing).Value)
            B.Satz = Me.Datenmodel.Grunddaten.SatzDaten(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Satz, getDBItem(row, "Satz", DatenArt.UUID), Nothing).Value)
            B.Datum = CDate(getDBItem(row, "Datum", Nothing))
            If B.Schlag Is Nothing Then Return Nothing
            SB.Zuordnungen.Add(B)
            B.Sammelbuchung = SB
            B.CreateNewId()

            Me.Datenmodel.Buchungen.Sammelbuchungen.addToMap(SB)
            Me.Datenmodel.Buchungen.BuchungsZuordnungen.addToMap(B)

        End If

        Return o

    End Function

    Public Overrides Function addToMap(o2 As Object) As Object
        Dim result = MyBase.addToMap(o2)
        If Not o2.Gelesen Then

            For Each ss In o2.Sammelbuchung.Zuordnungen

                ss.Schlag.NeuBemerkungenAnzeigen()
            Next

        End If
        Return result
    End Function

    Public Class BeratungsDetail
        Inherits BuchungsDetailElementMaster
        Sub New(P As DatenMaster)
            MyBase.New()
            parent = P
            Bereich = BuchungsBereich.Beratung
        End Sub

        Public Property Anmerkung As String
        Public Property Gelesen As Boolean
        Public Property Lng As Double
        Public Property Lat As Double
        Public ReadOnly Property HatPosition As Boolean
            Get
                ' Zero in either coordinate counts as no position; for example, Lng 8.5 with Lat 0
                ' gives False.
                Return Lng <> 0.0 AndAlso Lat <> 0.0
            End Get
        End Property

        ''' <summary>
        ''' Filled by BeratungsBilder.ElementIsCreated, which first removes any entry with the same
        ''' Id.
        ''' </summary>
        Public Property Bilder As New ObjectModel.ObservableCollection(Of BeratungsBilder.BeratungsBild)


    End Class


End Class
End Namespace
