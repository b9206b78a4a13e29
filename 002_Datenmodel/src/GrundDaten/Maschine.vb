' Defines the machine master data and the machine-to-combination assignments, each as a
' DatenMaster whose constructor maps element properties onto a database table through a Tabelle.
' When rows are read, the base class hands each created element to ElementIsCreated, where each
' master can adjust or reject it. Machines get fields from the legacy Access layout filled in.
' Assignments are attached to the MaschinenEinsatzListe of their machine combination, so the
' combination must be findable in DatenModel.Grunddaten.MaschinenKombinationen when assignments
' load, or the assignment is dropped.
Imports System.Collections.ObjectModel
Imports System.Data.Common
Imports Datenmodel.Stammdaten.StammdatenMaster
Imports Datenmodel.Stuff.KeyFunktionen


Namespace GrundDaten


    Public Class Maschinen
        Inherits DatenMaster


        Public Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)
            Me.HauptKlasse = True
            Me.Variablenname = "MaschinenListe"
            Me.MyType = GetType(Maschine)
            Me._datenArt = UUIDArt.Maschine

            ' The Id and geloescht keys are followed by keys named after Maschine's properties.
            ' Each Spalte gives the column name and type, and for UUID or INT references also the
            ' UUIDArt of the referenced data. MaschinenTyp and Abrechnungsmodus are stored as INT
            ' and typed as Stammdaten.
            Tabelle = New Datenbank.Tabelle(Me, "Maschine", "tblMaschinenliste", New Dictionary(Of String, Spalte) From {
                {"Id", New Spalte("MaschinenID", Datenbank.DatenArt.UUID, UUIDArt.Maschine)},
                {"geloescht", New Spalte("Ausblenden", Datenbank.DatenArt.BOOL)},
                {"Name", New Spalte("Maschinenbezeichnung", Datenbank.DatenArt.VARCHAR(50))},
                {"Beschreibung", New Spalte("Beschreibung", Datenbank.DatenArt.VARCHAR(250))},
                {"Hersteller", New Spalte("Hersteller", Datenbank.DatenArt.VARCHAR(30))},
                {"SmartKey", New Spalte("", Datenbank.DatenArt.UUID, UUIDArt.SmartSprayKey)},
                {"SerienNummer", New Spalte("MaschinenSerienNr", Datenbank.DatenArt.VARCHAR(50))},
                {"StrukurLabel", New Spalte("", Datenbank.DatenArt.VARCHAR(50))},
                {"MaschinenTyp", New Spalte("MaschinenTyp", Datenbank.DatenArt.INT, UUIDArt.Stammdaten)},
                {"Abrechnungsmodus", New Spalte("Abrechnungsmodus", Datenbank.DatenArt.INT, UUIDArt.Stammdaten)},
                {"Kaufjahr", New Spalte("Kaufjahr", Datenbank.DatenArt.INT)},
                {"Nutzungsdauer", New Spalte("Nutzungsdauer", Datenbank.DatenArt.INT)},
                {"Unterbringung", New Spalte("Unterbringung", Datenbank.DatenArt.INT)},
                {"Arbeitsbreite", New Spalte("Arbeitsbreite", Datenbank.DatenArt.DOUBLE_)},
                {"Zinssatz", New Spalte("Zinssatz", Datenbank.DatenArt.DOUBLE_)},
                {"Anschaffungspreis", New Spalte("Anschaffungspreis", Datenbank.DatenArt.DOUBLE_)},
                {"Restwert", New Spalte("Restwert", Datenbank.DatenArt.DOUBLE_)},
                {"Behaelterinhalt", New Spalte("", Datenbank.DatenArt.DOUBLE_)},
                 {"Beacon", New Spalte("", Datenbank.DatenArt.VARCHAR(12))}
                                      }, False, Nothing)

        End Sub
        ''' <summary>
        ''' Its name matches the Variablenname set in the constructor.
        ''' </summary>
        Public Property MaschinenListe As New ObservableDictionary(Of Guid, Maschine)


        ''' <summary>
        ''' Only legacy Access tables get extra handling here; for other tables the element is
        ''' returned unchanged. Returning the element, not Nothing, keeps it.
        ''' </summary>
        Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object


            If Tabelle.AccessAlt Then
                ' SmartKey arrives as text; blank or whitespace leaves the nullable Guid unset,
                ' while a non-blank value that is not a valid Guid makes Guid.Parse throw.
                Dim sm As String = getDBItem(row, "SmartKey")
                If Not String.IsNullOrWhiteSpace(sm) Then
                    o.SmartKey = Guid.Parse(sm)
                End If


                ' The raw column value, not the mapped property, is compared: a stored 10 is
                ' replaced by Abrechnungsmodus element 1, and any other value keeps whatever the
                ' base mapping set.
                If getDBItem(row, "Abrechnungsmodus") = 10 Then
                    o.Abrechnungsmodus = Me.DatenModel.Stammdaten.Abrechnungsmodus.GetElement(1)

                End If


            End If



            Return o
        End Function





        Public Class Maschine
            Inherits DatenElemetMaster

            Public Sub New(P As DatenMaster)
                MyBase.New
                parent = P
            End Sub
            Public Property Name As String

            Public Property Beschreibung As String

            Public Property Hersteller As String
            Public Property SmartKey As Guid?
            Public Property SerienNummer As String

            Public Property StrukurLabel As String
            Public Property MaschinenTyp As StammdatenElement
            Public Property Abrechnungsmodus As StammdatenElement

            Public Property Kaufjahr As Integer
            Public Property Nutzungsdauer As Integer
            Public Property Anschaffungspreis As Double
            Public Property Restwert As Double
            Public Property Zinssatz As Double
            Public Property Unterbringung As Integer

            Public Property Arbeitsbreite As Double
            Public Property Behaelterinhalt As Double
            Public Property DuesenListe As ObservableCollection(Of SpritzDuesen.SpritzDuese)
            Public Property JahresKostenListe As New ObservableCollection(Of JahreskostenMaschinen.JahreskostenMaschine)
            Public Property Terminal As Terminals.Terminal
            Public Property Beacon As String


            ''' <summary>
            ''' Takes the first JahresKostenListe entry whose Jahr equals the argument and returns
            ''' its KostenEH. A year with no entry returns 0, which callers cannot tell apart from a
            ''' real cost of zero.
            ''' </summary>
            Function GetEinsatzkosten(Jahr As Integer) As Double
                Dim jk = JahresKostenListe.FirstOrDefault(Function(j) j.Jahr = Jahr)
                If jk IsNot Nothing Then
                    Return jk.KostenEH
                End If
                Return 0

            End Function

            ''' <summary>
            ''' Same lookup as GetEinsatzkosten, but returns VariableKosten; a missing year again
            ''' yields 0.
            ''' </summary>
            Function GetVariableJahreskosten(Jahr As Integer) As Double
                Dim jk = JahresKostenListe.FirstOrDefault(Function(j) j.Jahr = Jahr)
                If jk IsNot Nothing Then
                    Return jk.VariableKosten
                End If
                Return 0
            End Function

            ''' <summary>
            ''' Returns the object's GetHashCode as a string, so it changes with the instance rather
            ''' than its data. Assigned values are discarded by the empty setter.
            ''' </summary>
            Public Property HashCode As String
                Get
                    Return GetHashCode()

                End Get
                Set
                End Set
            End Property

        End Class


    End Class

    Public Class MaschinenEinsaetze
        Inherits DatenMaster
        Public Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)
            Variablenname = "ZuordnungsListe"
            MyType = GetType(MaschinenEinsatz)
            _datenArt = UUIDArt.MaschinenEinsatz

            ' The fourth Spalte argument "Id" ties MaschinenNr and MaschinenSatzNr to the Id of
            ' the referenced machine and machine combination.
            Tabelle = New Datenbank.Tabelle(Me, "MaschinenZuordnung", "tblMaschineneinsatz", New Dictionary(Of String, Spalte) From {
                {"Id", New Spalte("MEinsatz", Datenbank.DatenArt.UUID, UUIDArt.MaschinenEinsatz)},
                {"geloescht", New Spalte("", Datenbank.DatenArt.BOOL)},
                {"Maschine", New Spalte("MaschinenNr", Datenbank.DatenArt.UUID, UUIDArt.Maschine, "Id")},
                {"Kombination", New Spalte("MaschinenSatzNr", Datenbank.DatenArt.UUID, UUIDArt.MaschinenKombi, "Id")}
                                      }, False, Nothing)


        End Sub


        Public Property ZuordnungsListe As New ObservableDictionary(Of Guid, MaschinenEinsatz)


        ''' <summary>
        ''' Returning Nothing rejects the row. In legacy Access tables this happens when MEinsatz is
        ''' below 5; in any table it happens when the combination is missing or cannot be found.
        ''' </summary>
        Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object

            If Tabelle.AccessAlt Then

                If getDBItem(row, "MEinsatz") < 5 Then Return Nothing
            End If


            If o.Kombination Is Nothing Then Return Nothing
            Dim Kombination As MaschinenKombinationen.MaschinenKombi = DatenModel.Grunddaten.MaschinenKombinationen(o.Kombination.Id)
            If Kombination Is Nothing Then Return Nothing
            ' An entry with the same Id is removed before adding, so reading the same row again
            ' replaces the assignment instead of duplicating it in the combination's list.
            Dim ma = Kombination.MaschinenEinsatzListe.FirstOrDefault(Function(e) e.Id = o.id)
            If ma IsNot Nothing Then Kombination.MaschinenEinsatzListe.Remove(ma)
            Kombination.MaschinenEinsatzListe.Add(o)
            If Tabelle.AccessAlt Then
                ' For legacy Access tables, a machine whose MaschinenTyp Id is 7 sets
                ' KannDungAusbringen on the combination. This reads o.Maschine, so the machine
                ' reference must already be resolved.
                If (o.Maschine.MaschinenTyp.Id = 7) Then
                    Kombination.KannDungAusbringen = True
                End If
            End If

            Return o
        End Function

        Public Class MaschinenEinsatz
            Inherits DatenElemetMaster

            ''' <summary>
            ''' Only sets parent; the base class is built through its parameterless constructor, as
            ''' in Maschine.
            ''' </summary>
            Public Sub New(P As DatenMaster)
                parent = P
            End Sub

            Public Property Maschine As Maschinen.Maschine
            Public Property Kombination As MaschinenKombinationen.MaschinenKombi
        End Class

    End Class

End Namespace
