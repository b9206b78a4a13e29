' Loads yearly yield records from the table tblErtragsWerte into a Guid-keyed observable
' dictionary of JahresErtragsModell elements. The constructor registers the list's property name,
' the element type, the key kind and a column map whose keys are the element's property names, and
' DatenMaster builds the elements from these settings. Each element carries a year, a Kultur and a
' Betrieb reference resolved through their Id columns, a hand-entered yield, five previous-year
' flags and a RoteZone flag.
Namespace GrundDaten
Public Class JahresErtragsModelle
    Inherits DatenMaster

    ''' <summary>
    ''' Holds the loaded yield models keyed by Id; Variablenname repeats this property's name as a
    ''' string, so a rename must keep the two in step.
    ''' </summary>
    Public Property JahresModellListe As ObservableDictionary(Of Guid, JahresErtragsModell) = New ObservableDictionary(Of Guid, JahresErtragsModell)


    Sub New(Datenmodel As Daten)
        MyBase.New(Datenmodel)

        Variablenname = "JahresModellListe"
        MyType = GetType(JahresErtragsModell)
        _datenArt = Stuff.KeyFunktionen.UUIDArt.JahresErtragsModell
        ' Each key is a JahresErtragsModell property and each Spalte gives its column and data
        ' kind. For example, Ertrag is read from HandErtrag as a double and Vorjahr1 from
        ' V1Vorjahr as a boolean, while Kultur and Betrieb are UUID columns that point to the Id
        ' of the referenced kind.
        Tabelle = New Datenbank.Tabelle(Me, "JahresertragsModell", "tblErtragsWerte", New Dictionary(Of String, Spalte) From {{"Id", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.JahresErtragsModell, Nothing, False, False)},
                                                                                                                                     {"geloescht", New Spalte("", Datenbank.DatenArt.BOOL)},
                                                                                                                                     {"RoteZone", New Spalte("", Datenbank.DatenArt.BOOL)},
                                                                                                                                     {"Vorjahr1", New Spalte("V1Vorjahr", Datenbank.DatenArt.BOOL)},
                                                                                                                                     {"Vorjahr2", New Spalte("V2Vorjahr", Datenbank.DatenArt.BOOL)},
                                                                                                                                     {"Vorjahr3", New Spalte("V3Vorjahr", Datenbank.DatenArt.BOOL)},
                                                                                                                                     {"Vorjahr4", New Spalte("V4Vorjahr", Datenbank.DatenArt.BOOL)},
                                                                                                                                     {"Vorjahr5", New Spalte("V5Vorjahr", Datenbank.DatenArt.BOOL)},
                                                                                                                                     {"Jahr", New Spalte("Jahr", Datenbank.DatenArt.INT)},
                                                                                                                                     {"Ertrag", New Spalte("HandErtrag", Datenbank.DatenArt.DOUBLE_)},
                                                                                                                                     {"Kultur", New Spalte("Kultur", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Kultur, "Id", False, False)},
                                                                                                                                     {"Betrieb", New Spalte("Betrieb", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Betrieb, "Id", False, False)}
                                                                                                                                     }, False, Nothing)
    End Sub

    ''' <summary>
    ''' Adds nothing to the base element creation, so rows become elements exactly as DatenMaster
    ''' builds them.
    ''' </summary>
    Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object
        Return MyBase.ElementIsCreated(o, row)

    End Function
    ''' <summary>
    ''' One yield entry for a Kultur and a Betrieb in a given Jahr, filled from one row of the table
    ''' mapped above.
    ''' </summary>
    Public Class JahresErtragsModell
        Inherits DatenElemetMaster

        Public Property Jahr As Integer
        Public Property Kultur As Kulturen.Kultur
        Public Property Betrieb As Betriebe.Betrieb
        Public Property Ertrag As Double
        Public Property Vorjahr1 As Boolean
        Public Property Vorjahr2 As Boolean
        Public Property Vorjahr3 As Boolean
        Public Property Vorjahr4 As Boolean
        Public Property Vorjahr5 As Boolean
        Public Property RoteZone As Boolean
        ''' <summary>
        ''' Stores the owning collection as parent, so the element knows which DatenMaster created
        ''' it.
        ''' </summary>
        Sub New(P As DatenMaster)
            parent = P
        End Sub
    End Class


End Class
End Namespace
