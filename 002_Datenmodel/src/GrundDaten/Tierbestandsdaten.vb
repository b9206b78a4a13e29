' Describes livestock records and how they map to the database. The container constructor
' registers itself with the data model as a main class, names its collection property and element
' type, and builds the table description that ties each element property to a column of
' tblTierbestand. Records are kept in Tierbestandsliste, keyed by Guid, and each record holds a
' reference to its container.
Namespace GrundDaten
Public Class Tierbestandsdaten
    Inherits DatenMaster
    Public Sub New(Datenmodel As Daten)
        MyBase.New(Datenmodel)
        HauptKlasse = True
        ' Holds the same text as the name of the Tierbestandsliste property below.
        Variablenname = "Tierbestandsliste"
        MyType = GetType(Tierbestand)
        _datenArt = Stuff.KeyFunktionen.UUIDArt.Tierbestand
        ' The dictionary keys are property names of Tierbestand, which do not always match the
        ' column names: Anzahl is stored in StückGülle and Haltungsform in StückStroh, while
        ' geloescht gets an empty column name. Tierart and Haltungsform are INT columns linked to
        ' master data, and Betrieb is a UUID linked to farms through Id.
        Tabelle = New Datenbank.Tabelle(Me, "Tierbestand", "tblTierbestand",
       New Dictionary(Of String, Spalte) From {
                    {"Id", New Spalte("IDTiere", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Tierbestand, Nothing, False, False)},
                    {"geloescht", New Spalte("", Datenbank.DatenArt.BOOL)},
                    {"Tierart", New Spalte("Tiergattung", Datenbank.DatenArt.INT, Stuff.KeyFunktionen.UUIDArt.Stammdaten, Nothing, False, False)},
                    {"Anzahl", New Spalte("StückGülle", Datenbank.DatenArt.DOUBLE_)},
                    {"Haltungsform", New Spalte("StückStroh", Datenbank.DatenArt.INT, Stuff.KeyFunktionen.UUIDArt.Stammdaten, Nothing, False, False)},
                    {"BioGas", New Spalte("BioGas", Datenbank.DatenArt.BOOL)},
                    {"Betrieb", New Spalte("Betrieb", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Betrieb, "Id", False, False)},
                    {"Jahr", New Spalte("Jahr", Datenbank.DatenArt.INT)},
                    {"Weidestunden", New Spalte("Weidestunden", Datenbank.DatenArt.DOUBLE_)},
                    {"Weidetage", New Spalte("Weidetage", Datenbank.DatenArt.INT)}
                    }, False, Nothing
        )

    End Sub

    ''' <summary>
    ''' Each entry is keyed by the record's Guid, the same value as the IDTiere column.
    ''' </summary>
    Public Property Tierbestandsliste As New ObservableDictionary(Of Guid, Tierbestand)


    Public Class Tierbestand
        Inherits DatenElemetMaster

        Public Sub New(P As DatenMaster)
            ' Sets the record's parent to the container passed in.
            parent = P
        End Sub

        ''' <summary>
        ''' Das Jahr, in dem der Tierbestand ausgewählt ist
        ''' </summary>
        Public Property Jahr As Integer

        ''' <summary>
        ''' Tierart von dem Bestand
        ''' </summary>
        Public Property Tierart As Stammdaten.Tierarten.Tierart

        ''' <summary>
        ''' Der Betrieb der dazu gehört
        ''' </summary>
        Public Property Betrieb As Betriebe.Betrieb


        Public Property BioGas As Boolean

        ''' <summary>
        ''' Wie viele Weidetage?
        ''' </summary>
        Public Property Weidetage As Integer

        ''' <summary>
        ''' Wie viele Weidestunden?
        ''' </summary>
        Public Property Weidestunden As Double


        ''' <summary>
        ''' Wie viele Tiere?
        ''' </summary>
        Public Property Anzahl As Double

        ''' <summary>
        ''' Unter welchen Haltungsform?
        ''' </summary>
        Public Property Haltungsform As Stammdaten.StammdatenMaster.StammdatenElement


    End Class

End Class
End Namespace
