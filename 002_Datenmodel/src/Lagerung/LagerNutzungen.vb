' Defines the storage-usage data set and its element type. The constructor sets the element type,
' the UUID kind and the table schema, and the elements are held in NutzungsListe under their Guid.
' Each usage points to a storage cell and an end time, and it holds a product given as a kind code
' plus an Id, which is looked up each time it is read. Its LagerAktionsListe is filled by the pest
' and incident data sets when their rows are created.
Imports System.Collections.ObjectModel
Imports Datenmodel.GrundDaten
Imports Datenmodel.Stuff.KeyFunktionen

Namespace Lagerung
    Public Class LagerNutzungen
        Inherits DatenMaster
        Public Property NutzungsListe As New ObservableDictionary(Of Guid, LagerNutzung)
        Public Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)
            HauptKlasse = True
            ' NameOf gives the string "NutzungsListe", so renaming the dictionary property keeps
            ' this value in step.
            Variablenname = NameOf(NutzungsListe)
            MyType = GetType(LagerNutzung)
            _datenArt = UUIDArt.LagerNutzung
            Tabelle = New Datenbank.Tabelle(Me, "LagerNutzung", "", New Dictionary(Of String, Spalte) From {
                {"Id", New Spalte("", Datenbank.DatenArt.UUID, UUIDArt.LagerNutzung, Nothing)},
                {"geloescht", New Spalte("", Datenbank.DatenArt.BOOL)},
                {"NutzungsEnde", New Spalte("", Datenbank.DatenArt.DATETIME)},
                {"LagerZelle", New Spalte("", Datenbank.DatenArt.UUID, UUIDArt.LagerZelle, "Id")},
                {"FolgeNutzungsID", New Spalte("", Datenbank.DatenArt.UUID, UUIDArt.LagerZelle)},
                {"ProduktId", New Spalte("", Datenbank.DatenArt.UUID, UUIDArt.KulturGruppe)},
                {"Detail", New Spalte("", Datenbank.DatenArt.VARCHAR(50))},
                {"VolumenGewicht", New Spalte("", Datenbank.DatenArt.DOUBLE_)},
                {"ProduktTyp", New Spalte("", Datenbank.DatenArt.INT)}
            }, False)
        End Sub
        Public Class LagerNutzung
            Inherits DatenElemetMaster
            Public Property LagerZelle As LagerZellen.LagerZelle
            Public Property ProduktId As Guid
            Public Property ProduktTyp As Integer
            Public Overloads ReadOnly Property Produkt As DatenElemetMaster
                Get
                    ' ProduktTyp holds the integer value of a UUIDArt member and chooses which
                    ' collection is searched. For example, the value of UUIDArt.KulturGruppe looks
                    ' up ProduktId among those objects, so ProduktTyp and ProduktId must be kept
                    ' consistent.
                    Return parent.Datenmodel.getObjectByUUIDArt(CType(ProduktTyp, UUIDArt))(ProduktId)
                End Get
            End Property
            Public Property FolgeNutzungsID As Guid?
            Public Property NutzungsEnde As DateTime
            ''' <summary>
            ''' LagerSchaedlinge and LagerVorfaelle add entries here in their ElementIsCreated,
            ''' replacing any entry that has the same Id.
            ''' </summary>
            Public Property LagerAktionsListe As New ObservableCollection(Of LagerAktionMaster)
            Public Sub New(P As DatenMaster)
                MyBase.New()
                ' The Produkt lookup goes through parent.Datenmodel, so parent must be set before
                ' Produkt or Produktname is read.
                parent = P
            End Sub

            Public Property VolumenGewicht As Double

            Public Property Detail As String

            Public ReadOnly Property Produktname As String
                Get
                    ' Returns "" when the product is not a KulturGruppe, because TryCast gives
                    ' Nothing, ?. passes Nothing on, and If falls back to the empty string.
                    Return If(TryCast(Produkt, KulturGruppen.KulturGruppe)?.Name, "")
                End Get
            End Property
        End Class
    End Class
End Namespace
