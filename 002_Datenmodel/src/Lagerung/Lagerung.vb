' Keeps the two kinds of stock movement, removals (Auslagerungen) and intakes (Einlagerungen),
' each as a DatenMaster holding a Guid-keyed list of its nested element class. Each constructor
' binds the list property name, the element type, the key kind and a Tabelle whose column map
' pairs element properties with database column types. When an element is built from a DataRow,
' ElementIsCreated first puts it into the LagerAktionsListe of its LagerNutzung and then passes on
' to the base class. Elements look up their product at read time through the data model, using
' ProduktTyp and ProduktId.
Imports Datenmodel.Stuff

Namespace Lagerung
    Public Class Auslagerungen
        Inherits DatenMaster

        ''' <summary>
        ''' Guid-keyed store of removals; Variablenname in the constructor names this property.
        ''' </summary>
        Public Property AuslagerListe As New ObservableDictionary(Of Guid, Auslagerung)

        Public Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)

            ' Must match the name of the list property above exactly.
            Variablenname = "AuslagerListe"
            MyType = GetType(Auslagerung)
            _datenArt = KeyFunktionen.UUIDArt.Auslagerung
            ' Keys mirror Auslagerung property names, including the spelling Sammeldbuchung, so
            ' rename both sides together. The Reinigung columns are typed INT although their
            ' properties hold StammdatenElement values.
            Tabelle = New Datenbank.Tabelle(Me, "Auslagerung", "", New Dictionary(Of String, Spalte) From {
                {"Id", New Spalte("AusID", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.Auslagerung)},
                {"geloescht", New Spalte("", Datenbank.DatenArt.BOOL)},
                {"LagerNutzung", New Spalte("", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.LagerNutzung, "Id")},
                {"Mitarbeiter", New Spalte("", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.Mitarbeiter, "Id")},
                {"Empfaenger", New Spalte("", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.Betrieb, "Id")},
                {"Sammeldbuchung", New Spalte("", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.Sammelbuchung, "Id")},
                {"Datum", New Spalte("Datum", Datenbank.DatenArt.DATETIME)},
                {"VerladeTag", New Spalte("", Datenbank.DatenArt.DATETIME)},
                {"EntladeTag", New Spalte("", Datenbank.DatenArt.DATETIME)},
                {"Nass1", New Spalte("", Datenbank.DatenArt.BOOL)},
                {"Nass2", New Spalte("", Datenbank.DatenArt.BOOL)},
                {"Nass3", New Spalte("", Datenbank.DatenArt.BOOL)},
                {"Menge", New Spalte("", Datenbank.DatenArt.DOUBLE_)},
                {"Fahrer", New Spalte("", Datenbank.DatenArt.VARCHAR(50))},
                {"Spedition", New Spalte("", Datenbank.DatenArt.VARCHAR(50))},
                {"Bemerkung", New Spalte("", Datenbank.DatenArt.VARCHAR(100))},
                {"Fahrzeug", New Spalte("", Datenbank.DatenArt.VARCHAR(50))},
                {"Kennzeichen", New Spalte("", Datenbank.DatenArt.VARCHAR(50))},
                {"Verladeort", New Spalte("", Datenbank.DatenArt.VARCHAR(50))},
                {"Entladeort", New Spalte("", Datenbank.DatenArt.VARCHAR(50))},
                {"Vorladung1", New Spalte("", Datenbank.DatenArt.VARCHAR(50))},
                {"Vorladung2", New Spalte("", Datenbank.DatenArt.VARCHAR(50))},
                {"Vorladung3", New Spalte("", Datenbank.DatenArt.VARCHAR(50))},
                {"Reinigung1", New Spalte("", Datenbank.DatenArt.INT, KeyFunktionen.UUIDArt.Stammdaten)},
                {"Reinigung2", New Spalte("", Datenbank.DatenArt.INT, KeyFunktionen.UUIDArt.Stammdaten)},
                {"Reinigung3", New Spalte("", Datenbank.DatenArt.INT, KeyFunktionen.UUIDArt.Stammdaten)},
                {"Desinfekt1", New Spalte("", Datenbank.DatenArt.VARCHAR(50))},
                {"Desinfekt2", New Spalte("", Datenbank.DatenArt.VARCHAR(50))},
                {"Desinfekt3", New Spalte("", Datenbank.DatenArt.VARCHAR(50))},
                {"ProduktId", New Spalte("", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.Betriebsmittel)},
                {"ProduktTyp", New Spalte("", Datenbank.DatenArt.INT)}
                                  })
        End Sub

        ''' <summary>
        ''' o is late-bound Object, so LagerNutzung, Id and LagerAktionsListe are resolved at run
        ''' time. Reloading a row whose Id already sits in the LagerNutzung list drops the old entry
        ''' and adds the new object, so the list keeps one action per Id instead of collecting
        ''' duplicates.
        ''' </summary>
        Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object
            If o.LagerNutzung IsNot Nothing Then
                Dim LN = CType(o.Lagernutzung, LagerNutzungen.LagerNutzung)
                ' Alt is Nothing when this Id is not yet in the list.
                Dim Alt = LN.LagerAktionsListe.FirstOrDefault(Function(A) A.Id = o.id)
                LN.LagerAktionsListe.Remove(Alt)
                o.LagerNutzung.LagerAktionsListe.Add(o)
            End If

            ' The base class runs only after the element has been linked into its LagerNutzung.
            Return MyBase.ElementIsCreated(o, row)
        End Function


        Public Class Auslagerung
            Inherits LagerAktionMaster

            ''' <summary>
            ''' AktionsTyp marks this action as a removal wherever it appears in a shared
            ''' LagerAktionsListe.
            ''' </summary>
            Public Sub New(P As DatenMaster)
                parent = P
                AktionsTyp = LagerAktionsTyp.Auslagerung
            End Sub

            ''' <summary>
            ''' ProduktTyp chooses the collection through getObjectByUUIDArt, and ProduktId is the
            ''' key within it. Any exception, such as an unknown type or a missing id, gives Nothing
            ''' rather than an error.
            ''' </summary>
            Public ReadOnly Property Produkt As DatenElemetMaster
                Get
                    Try
                        Return parent.Datenmodel.getObjectByUUIDArt(Me.ProduktTyp).item(ProduktId)
                    Catch ex As Exception
                        Return Nothing
                    End Try
                End Get
            End Property

            ''' <summary>
            ''' Tests Nothing and HasValue only, not the contents of fields. For example, with
            ''' Empfaenger and both dates unset but Kennzeichen set, the third check gives True.
            ''' Fahrzeug, Vorladung, Nass, Reinigung and Desinfekt never affect the result.
            ''' </summary>
            Public ReadOnly Property IstTransportDokument As Boolean
                Get
                    Dim Ist As Boolean = False
                    If Me.Empfaenger IsNot Nothing Then Ist = True
                    If Not Ist AndAlso (Me.VerladeTag.HasValue OrElse Me.EntladeTag.HasValue) Then Ist = True
                    If Not Ist AndAlso (Me.Verladeort IsNot Nothing OrElse Me.Entladeort IsNot Nothing OrElse Me.Fahrer IsNot Nothing OrElse Me.Kennzeichen IsNot Nothing OrElse Me.Spedition IsNot Nothing) Then Ist = True
                    Return Ist
                End Get
            End Property


            Public Property Sammeldbuchung As Buchen.Sammelbuchung
            Public Property Bemerkung As String

            Public Property ProduktId As Guid
            Public Property ProduktTyp As Integer
            ''' <summary>
            ''' A non-nullable Double, so an element that was never set reads 0.
            ''' </summary>
            Public Property Menge As Double

            Public Property Empfaenger As GrundDaten.Betriebe.Betrieb

            Public Property Fahrer As String
            Public Property Spedition As String
            Public Property Fahrzeug As String
            Public Property Kennzeichen As String

            Public Property Verladeort As String
            Public Property Entladeort As String

            ''' <summary>
            ''' The numbered Vorladung, Nass, Reinigung and Desinfekt fields form three parallel
            ''' slots, each with its own column.
            ''' </summary>
            Public Property Vorladung1 As String
            Public Property Vorladung2 As String
            Public Property Vorladung3 As String

            Public Property Nass1 As Boolean
            Public Property Nass2 As Boolean
            Public Property Nass3 As Boolean

            Public Property Reinigung1 As Stammdaten.StammdatenMaster.StammdatenElement
            Public Property Reinigung2 As Stammdaten.StammdatenMaster.StammdatenElement
            Public Property Reinigung3 As Stammdaten.StammdatenMaster.StammdatenElement

            Public Property Desinfekt1 As String
            Public Property Desinfekt2 As String
            Public Property Desinfekt3 As String

            ''' <summary>
            ''' Nullable so that IstTransportDokument can tell an unset date from a set one.
            ''' </summary>
            Public Property VerladeTag As Date?
            Public Property EntladeTag As Date?

        End Class
    End Class

    Public Class Einlagerungen
        Inherits DatenMaster

        ''' <summary>
        ''' Guid-keyed store of intakes; Variablenname names this property.
        ''' </summary>
        Public Property EinlagerListe As New ObservableDictionary(Of Guid, Einlagerung)

        Public Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)

            Variablenname = "EinlagerListe"
            MyType = GetType(Einlagerung)
            _datenArt = KeyFunktionen.UUIDArt.Einlagerung
            ' Keys mirror Einlagerung property names. Here the reference column is spelled
            ' Sammelbuchung, unlike in Auslagerungen.
            Tabelle = New Datenbank.Tabelle(Me, "Einlagerung", "", New Dictionary(Of String, Spalte) From {
                {"Id", New Spalte("", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.Einlagerung)},
                {"geloescht", New Spalte("", Datenbank.DatenArt.BOOL)},
                {"LagerNutzung", New Spalte("", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.LagerNutzung, "Id")},
                {"Mitarbeiter", New Spalte("", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.Mitarbeiter, "Id")},
                {"Datum", New Spalte("", Datenbank.DatenArt.DATETIME)},
                {"Getrocknet", New Spalte("", Datenbank.DatenArt.BOOL)},
                {"Gereinigt", New Spalte("", Datenbank.DatenArt.BOOL)},
                {"Menge", New Spalte("", Datenbank.DatenArt.DOUBLE_)},
                {"Feuchte", New Spalte("", Datenbank.DatenArt.DOUBLE_)},
                {"ProduktId", New Spalte("", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.Betriebsmittel)},
                {"ProduktTyp", New Spalte("", Datenbank.DatenArt.INT)},
                {"Sammelbuchung", New Spalte("", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.Sammelbuchung, "Id")}
                                  })
        End Sub

        ''' <summary>
        ''' Same re-linking as for removals: any entry with the same Id is removed from the
        ''' LagerNutzung list before this object is added, and then the base class runs.
        ''' </summary>
        Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object
            If o.LagerNutzung IsNot Nothing Then
                Dim LN = CType(o.Lagernutzung, LagerNutzungen.LagerNutzung)
                Dim Alt = LN.LagerAktionsListe.FirstOrDefault(Function(A) A.Id = o.id)
                LN.LagerAktionsListe.Remove(Alt)
                o.LagerNutzung.LagerAktionsListe.Add(o)
            End If

            Return MyBase.ElementIsCreated(o, row)
        End Function


        ''' <summary>
        ''' AktionsTyp marks this action as an intake, which sets it apart from removals in the
        ''' shared LagerAktionsListe.
        ''' </summary>
        Public Class Einlagerung
            Inherits LagerAktionMaster

            Public Sub New(P As DatenMaster)
                parent = P
                AktionsTyp = LagerAktionsTyp.Einlagerung
            End Sub

            ''' <summary>
            ''' Same lookup as Auslagerung.Produkt: the collection comes from ProduktTyp and the key
            ''' from ProduktId, and any failure gives Nothing.
            ''' </summary>
            Public ReadOnly Property Produkt As DatenElemetMaster
                Get
                    Try
                        Return parent.Datenmodel.getObjectByUUIDArt(Me.ProduktTyp).item(ProduktId)
                    Catch ex As Exception
                        Return Nothing
                    End Try
                End Get
            End Property

            Public Property ProduktId As Guid
            Public Property ProduktTyp As Integer
            Public Property Menge As Double
            Public Property Sammelbuchung As Buchen.Sammelbuchung

            Public Property Getrocknet As Boolean
            Public Property Gereinigt As Boolean
            ''' <summary>
            ''' Nullable, unlike Menge, so a missing moisture value stays apart from 0.
            ''' </summary>
            Public Property Feuchte As Double?
        End Class
    End Class

End Namespace
