Namespace GrundDaten
''' <summary>
''' Holds the farm's own materials in MaterialListe, keyed by Guid and mapped to table
''' tblStoffStromEigenMaterial. Keys of the column map are property names of
''' StoffStromEingenmaterial.
''' </summary>
Public Class StoffStromEigenmaterialien
    Inherits DatenMaster
    ''' <summary>
    ''' Keyed by each material's Guid; the constructor hands this property's name to the base class
    ''' as Variablenname.
    ''' </summary>
    Public Property MaterialListe As New ObservableDictionary(Of Guid, StoffStromEingenmaterial)

    ''' <summary>
    ''' Passes the data model to the base class, then sets the list name, the element type, the key
    ''' kind and the table mapping.
    ''' </summary>
    Public Sub New(Datenmodel As Daten)
        MyBase.New(Datenmodel)
        ' NameOf yields "MaterialListe", so renaming the property keeps this string in step.
        Variablenname = NameOf(MaterialListe)
        MyType = GetType(StoffStromEingenmaterial)
        ' This is the same key kind the Id column is tagged with below.
        _datenArt = Stuff.KeyFunktionen.UUIDArt.StoffstromEigenmaterial
        ' Each column key is a NameOf of an element property, so a property rename follows
        ' automatically. Id and geloescht are not declared in the element class, so they are
        ' inherited. geloescht is stored as Ausblenden. StoffStromTyp goes to the five-character
        ' Kategorie column, tagged with the Stammdaten key kind.
        Tabelle = New Datenbank.Tabelle(Me, "StoffStromEigenmaterial", "tblStoffStromEigenMaterial",
     New Dictionary(Of String, Spalte) From {
            {NameOf(StoffStromEingenmaterial.Id), New Spalte("StoffID", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.StoffstromEigenmaterial,)},
            {NameOf(StoffStromEingenmaterial.geloescht), New Spalte("Ausblenden", Datenbank.DatenArt.BOOL)},
            {NameOf(StoffStromEingenmaterial.Name), New Spalte("Bezeichnung", Datenbank.DatenArt.VARCHAR(50))},
            {NameOf(StoffStromEingenmaterial.StoffStromTyp), New Spalte("Kategorie", Datenbank.DatenArt.VARCHAR(5), Stuff.KeyFunktionen.UUIDArt.Stammdaten,)},
            {NameOf(StoffStromEingenmaterial.NGehalt), New Spalte("NGehalt", Datenbank.DatenArt.DOUBLE_)},
            {NameOf(StoffStromEingenmaterial.PGehalt), New Spalte("PGehalt", Datenbank.DatenArt.DOUBLE_)},
            {NameOf(StoffStromEingenmaterial.KGehalt), New Spalte("KGehalt", Datenbank.DatenArt.DOUBLE_)},
            {NameOf(StoffStromEingenmaterial.MgGehalt), New Spalte("MgGehalt", Datenbank.DatenArt.DOUBLE_)},
            {NameOf(StoffStromEingenmaterial.CaGehalt), New Spalte("CaGehalt", Datenbank.DatenArt.DOUBLE_)},
            {NameOf(StoffStromEingenmaterial.TSGehalt), New Spalte("TSGehalt", Datenbank.DatenArt.DOUBLE_)},
            {NameOf(StoffStromEingenmaterial.GrobFutter), New Spalte("GrobFu", Datenbank.DatenArt.BOOL)}
                              })
    End Sub


    ''' <summary>
    ''' One material. Nutrient contents are plain doubles with no range check here.
    ''' </summary>
    Class StoffStromEingenmaterial
        Inherits DatenElemetMaster
        ''' <summary>
        ''' The owning DatenMaster is kept in the inherited parent field.
        ''' </summary>
        Public Sub New(P As DatenMaster)
            parent = P
        End Sub
        ''' <summary>
        ''' Stored in Bezeichnung, a VARCHAR(50) column.
        ''' </summary>
        Public Property Name As String
        Public Property NGehalt As Double
        Public Property PGehalt As Double
        Public Property KGehalt As Double
        Public Property MgGehalt As Double
        Public Property CaGehalt As Double
        Public Property TSGehalt As Double
        Public Property StoffStromTyp As Stammdaten.StoffStromTypen.StoffStromTyp

        ''' <summary>
        ''' Stored as a BOOL in column GrobFu.
        ''' </summary>
        Public Property GrobFutter As Boolean
    End Class

End Class
End Namespace
