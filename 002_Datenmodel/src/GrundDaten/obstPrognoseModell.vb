' Defines the table mapping for ObstPrognosemodell records and keeps them in ModellListe keyed by
' Guid. Each record links a Betrieb, a Jahr, four Stammdaten entries and three numeric values.
' Variablenname names the ModellListe property and MyType the element type, for the DatenMaster
' base to use.
Imports Datenmodel.Stuff
Namespace GrundDaten
Public Class ObstPrognoseModelle
    Inherits DatenMaster

    Public Property ModellListe As New ObservableDictionary(Of Guid, ObstPrognosemodell)
    Public Sub New(ByVal Datenmodel As Daten)
        MyBase.New(Datenmodel)
        Variablenname = "ModellListe"
        MyType = GetType(ObstPrognosemodell)
        _datenArt = KeyFunktionen.UUIDArt.ObstPrognosseModell

        Dim sp As New Dictionary(Of String, Spalte)
        ' The keys match ObstPrognosemodell property names, while the first Spalte argument gives
        ' the differently named column, such as BID for Id.
        sp.Add("Id", New Spalte("BID", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.ObstPrognosseModell, Nothing, False, False))
        ' geloescht has an empty first column name, unlike every other entry here.
        sp.Add("geloescht", New Spalte("", Datenbank.DatenArt.BOOL))
        ' The Betrieb column holds a Betrieb UUID matched against its Id.
        sp.Add("Betrieb", New Spalte("Betrieb", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.Betrieb, "Id", False, False))
        sp.Add("Jahr", New Spalte("Jahr", Datenbank.DatenArt.INT))

        ' These four INT columns are tied to UUIDArt.Stammdaten, matching the StammdatenElement
        ' type of the corresponding properties.
        sp.Add("ObstPrognoseSchorf", New Spalte("Schorf", Datenbank.DatenArt.INT, KeyFunktionen.UUIDArt.Stammdaten, Nothing, False, False))
        sp.Add("ObstPrognoseApfelwickler", New Spalte("Apfelwickler", Datenbank.DatenArt.INT, KeyFunktionen.UUIDArt.Stammdaten, Nothing, False, False))
        sp.Add("ObstPrognoseRegenflecken", New Spalte("Regenflecken", Datenbank.DatenArt.INT, KeyFunktionen.UUIDArt.Stammdaten, Nothing, False, False))
        sp.Add("ObstOptimierungSpritzung", New Spalte("Spritzung", Datenbank.DatenArt.INT, KeyFunktionen.UUIDArt.Stammdaten, Nothing, False, False))

        sp.Add("Spritzmenge", New Spalte("Spritzmenge", Datenbank.DatenArt.DOUBLE_))
        sp.Add("GesamtStunden", New Spalte("GesamtStunden", Datenbank.DatenArt.DOUBLE_))
        sp.Add("EmpfindlicheStunden", New Spalte("EmpfindlicheStunden", Datenbank.DatenArt.DOUBLE_))

        Tabelle = New Datenbank.Tabelle(Me, "ObstPrognoseModell", "tblBetriebObst", sp, False, Nothing)
    End Sub

    Public Class ObstPrognosemodell
        Inherits DatenElemetMaster
        ''' <summary>
        ''' Stores the owning ObstPrognoseModelle as parent.
        ''' </summary>
        Sub New(ByVal P As DatenMaster)
            parent = P
        End Sub
        Public Property Betrieb As Betriebe.Betrieb
        Public Property Jahr As Integer

        Public Property ObstPrognoseSchorf As Stammdaten.StammdatenMaster.StammdatenElement
        Public Property ObstPrognoseApfelwickler As Stammdaten.StammdatenMaster.StammdatenElement
        Public Property ObstPrognoseRegenflecken As Stammdaten.StammdatenMaster.StammdatenElement
        Public Property ObstOptimierungSpritzung As Stammdaten.StammdatenMaster.StammdatenElement

        Public Property Spritzmenge As Double
        Public Property GesamtStunden As Double
        Public Property EmpfindlicheStunden As Double


    End Class
End Class


End Namespace
