' Maps two database tables of orchard data to in-memory elements: one holds the installation
' details of a Satz, the other the biodiversity data of a Schlag. Each DatenMaster constructor
' registers the list property's name, the element type, a UUID kind and a Tabelle. The Tabelle
' maps each element property to a database column and its data type, and marks columns that refer
' to master data. When a row becomes an element, ElementIsCreated attaches it to its owning
' record, but only for the AccessAlt table variant. The element constructors preset every
' master-data property to element 0 of the shared Stammdaten lists.
Imports System.Runtime.CompilerServices
Imports Datenmodel.Datenbank
Imports Datenmodel.Stammdaten
Imports Datenmodel.Stuff


Namespace GrundDaten
Public Class ObstanlagenDaten
    Inherits DatenMaster
    ''' <summary>
    ''' Elements keyed by their Guid Id. The property name is stored in Variablenname, so the
    ''' dictionary and that string must keep matching names.
    ''' </summary>
    Public Property AnlagenListe As New ObservableDictionary(Of Guid, ObstAnlageData)
    Public Sub New(ByVal Datenmodel As Daten)
        MyBase.New(Datenmodel)
        ' NameOf keeps the stored name in step with the property if it is renamed.
        Variablenname = NameOf(AnlagenListe)
        MyType = GetType(ObstAnlageData)
        _datenArt = KeyFunktionen.UUIDArt.ObstanlagenDaten
        ' Dictionary keys are ObstAnlageData property names and values name the source column. The
        ' Id column is converted in the Satz key space, so an element's Id equals the Id of its
        ' Satz, which ElementIsCreated relies on. Columns tagged Stammdaten hold integers that
        ' refer to master-data entries.
        Tabelle = New Tabelle(Me, "ObstanlagenDaten", "tblObstAnlagenDaten", New Dictionary(Of String, Spalte) From {
                {"Id", New Spalte("AnID", DatenArt.UUID, KeyFunktionen.UUIDArt.Satz)},
                {"geloescht", New Spalte("", DatenArt.BOOL)},
                {"ErstellJahr", New Spalte("ErstellJahr", DatenArt.INT)},
                {"StuetzPfahl", New Spalte("Stützpfähle", DatenArt.INT, KeyFunktionen.UUIDArt.Stammdaten)},
                {"EinzelPfahl", New Spalte("Einzelpfähle", DatenArt.INT, KeyFunktionen.UUIDArt.Stammdaten)},
                {"Drahtgeruest", New Spalte("Drahtgerüst", DatenArt.INT, KeyFunktionen.UUIDArt.Stammdaten)},
                {"Netzfarbe", New Spalte("Netzfarbe", DatenArt.INT, KeyFunktionen.UUIDArt.Stammdaten)},
                {"AnlagenHoehe", New Spalte("Höhe", DatenArt.INT, KeyFunktionen.UUIDArt.Stammdaten)},
                {"Seitennetz", New Spalte("Seitennetz", DatenArt.INT, KeyFunktionen.UUIDArt.Stammdaten)},
                {"StinseiteEingenetzt", New Spalte("Strinseite_ein", DatenArt.BOOL)}
                    })
    End Sub

    ''' <summary>
    ''' Links the new element to the Satz that has the same Guid. If no such Satz exists, the
    ''' element is still returned, just unattached.
    ''' </summary>
    Protected Overrides Function ElementIsCreated(ByVal o As Object, ByVal row As DataRow) As Object
        If Tabelle.AccessAlt = True Then
            ' o is typed Object, so o.Id is resolved by late binding at run time.
            Dim Stamm As Saetze.Satz = Datenmodel.Grunddaten.SatzDaten(CType(o.Id, Guid))
            If Stamm IsNot Nothing Then
                Stamm.ObstanlagenDaten = CType(o, ObstAnlageData)
            End If
        End If
        Return o
    End Function

    Public Class ObstAnlageData
        Inherits DatenElemetMaster
        Public Property ErstellJahr As Integer

        Public Property StuetzPfahl As StammdatenMaster.StammdatenElement
        Public Property EinzelPfahl As StammdatenMaster.StammdatenElement
        Public Property Drahtgeruest As StammdatenMaster.StammdatenElement
        Public Property Netzfarbe As StammdatenMaster.StammdatenElement
        Public Property AnlagenHoehe As StammdatenMaster.StammdatenElement
        Public Property Seitennetz As StammdatenMaster.StammdatenElement
        Public Property StinseiteEingenetzt As Boolean


        ''' <summary>
        ''' Sets Parent first, then gives each master-data property element 0 of its list so none
        ''' starts as Nothing. ErstellJahr stays 0 and StinseiteEingenetzt stays False.
        ''' </summary>
        Public Sub New(ByVal P As DatenMaster)
            Me.Parent = P
            With Datenmodel.Stammdaten
                StuetzPfahl = .StuetzPfahl.GetElement(0)
                EinzelPfahl = .EinzelPfahl.GetElement(0)
                Drahtgeruest = .Drahtgeruest.GetElement(0)
                Netzfarbe = .Netzfarbe.GetElement(0)
                AnlagenHoehe = .AnlagenHoehe.GetElement(0)
                Seitennetz = .Seitennetz.GetElement(0)
            End With
        End Sub
    End Class

End Class

Public Class ObstBiodiversitaet
    Inherits DatenMaster
    Public Property BioDivListe As New ObservableDictionary(Of Guid, BiodivData)
    Public Sub New(ByVal Datenmodel As Daten)
        MyBase.New(Datenmodel)
        Variablenname = NameOf(BioDivListe)
        MyType = GetType(BiodivData)
        _datenArt = KeyFunktionen.UUIDArt.BioDiversitaet
        ' The Id comes from SchlagID in the BioDiversitaet key space. ElementIsCreated converts
        ' the same raw value in the Schlag key space to find the owning Schlag.
        Tabelle = New Tabelle(Me, "ObstBiodiversitaet", "tblObstBioDivDaten", New Dictionary(Of String, Spalte) From {
            {"Id", New Spalte("SchlagID", DatenArt.UUID, KeyFunktionen.UUIDArt.BioDiversitaet)},
            {"geloescht", New Spalte("", DatenArt.BOOL)},
            {"Ankerpflanze", New Spalte("Ankerpflanze", DatenArt.INT, KeyFunktionen.UUIDArt.Stammdaten)},
            {"AnkerPosition", New Spalte("AnkerPos", DatenArt.INT, KeyFunktionen.UUIDArt.Stammdaten)},
            {"Vogel25", New Spalte("Vogel25", DatenArt.INT)},
            {"Vogel32", New Spalte("Vogel32", DatenArt.INT)},
            {"Vogel35", New Spalte("Vogel35", DatenArt.INT)},
            {"VogelHalbe", New Spalte("VogelHalb", DatenArt.INT)},
            {"Wildbiene", New Spalte("Wildbiene", DatenArt.INT)},
            {"Mauerbiene", New Spalte("Mauerbiene", DatenArt.INT)},
            {"SaumTyp", New Spalte("SaumTyp", DatenArt.INT, KeyFunktionen.UUIDArt.Stammdaten)},
            {"SaumLaenge", New Spalte("SaumLänge", DatenArt.DOUBLE_)},
            {"SaumBreite", New Spalte("SaumBreite", DatenArt.DOUBLE_)},
            {"FGeinjaehrig", New Spalte("FGeinjährig", DatenArt.DOUBLE_)},
            {"FGmehrjaehrig", New Spalte("FGmehrjährig", DatenArt.DOUBLE_)},
            {"FGalternierend", New Spalte("FGalternierend", DatenArt.DOUBLE_)},
            {"FGnatuerlich", New Spalte("FGnatürlich", DatenArt.DOUBLE_)},
            {"Hecke", New Spalte("Hecke", DatenArt.BOOL)},
            {"Gehoelz", New Spalte("Gehölz", DatenArt.BOOL)}
            })
    End Sub
    ''' <summary>
    ''' Unlike the installation table, a row with no matching Schlag returns Nothing instead of the
    ''' element.
    ''' </summary>
    Protected Overrides Function ElementIsCreated(ByVal o As Object, ByVal row As DataRow) As Object
        If Tabelle.AccessAlt = True Then
            ' Reads the raw SchlagID straight from the row because the element's Id is in a
            ' different key space.
            Dim ID = getDBItem(row, "SchlagID")
            Dim Stamm As Schlaege.Schlag = Datenmodel.Grunddaten.Schlaege(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Schlag, ID))
            If Stamm Is Nothing Then Return Nothing
            Stamm.BioDiversitaet = CType(o, BiodivData)
        End If
        Return o
    End Function

    Public Class BiodivData
        Inherits DatenElemetMaster
        Public Property Ankerpflanze As StammdatenMaster.StammdatenElement
        Public Property AnkerPosition As StammdatenMaster.StammdatenElement
        ''' <summary>
        ''' The nullable counts and areas let Nothing mean "not entered", which stays distinct from
        ''' an entered 0.
        ''' </summary>
        Public Property Vogel25 As Integer?
        Public Property Vogel32 As Integer?
        Public Property Vogel35 As Integer?
        Public Property VogelHalbe As Integer?
        Public Property Mauerbiene As Integer?
        Public Property Wildbiene As Integer?
        Public Property FGeinjaehrig As Double?
        Public Property FGmehrjaehrig As Double?
        Public Property FGalternierend As Double?
        Public Property FGnatuerlich As Double?
        Public Property SaumTyp As StammdatenMaster.StammdatenElement
        Public Property SaumLaenge As Double?
        Public Property SaumBreite As Double?
        Public Property Hecke As Boolean
        Public Property Gehoelz As Boolean
        ''' <summary>
        ''' Presets the three master-data selections to element 0. Numeric fields stay Nothing and
        ''' the flags stay False.
        ''' </summary>
        Public Sub New(ByVal P As DatenMaster)
            Me.Parent = P
            With Datenmodel.Stammdaten
                AnkerPosition = .AnkerPosition.GetElement(0)
                Ankerpflanze = .Ankerpflanze.GetElement(0)
                SaumTyp = .SaumTyp.GetElement(0)
            End With
        End Sub

        ''' <summary>
        ''' Decides whether anything was entered by summing the three master-data Ids, every
        ''' non-Nothing number and 1 per set flag, then testing the sum against zero. Example: Ids
        ''' all 0, numbers all Nothing and flags False give 0, so False. Setting Vogel25 to 3 gives
        ''' 3, so True.
        ''' </summary>
        Public Function HatWerte() As Boolean
            Dim Ziel As Double = Ankerpflanze.Id + AnkerPosition.Id + SaumTyp.Id
            If Vogel25 IsNot Nothing Then Ziel += Vogel25
            If Vogel32 IsNot Nothing Then Ziel += Vogel32
            If Vogel35 IsNot Nothing Then Ziel += Vogel35
            If VogelHalbe IsNot Nothing Then Ziel += VogelHalbe
            If Wildbiene IsNot Nothing Then Ziel += Wildbiene
            If Mauerbiene IsNot Nothing Then Ziel += Mauerbiene
            If FGeinjaehrig IsNot Nothing Then Ziel += FGeinjaehrig
            If FGmehrjaehrig IsNot Nothing Then Ziel += FGmehrjaehrig
            If FGalternierend IsNot Nothing Then Ziel += FGalternierend
            If FGnatuerlich IsNot Nothing Then Ziel += FGnatuerlich
            If SaumLaenge IsNot Nothing Then Ziel += SaumLaenge
            If SaumBreite IsNot Nothing Then Ziel += SaumBreite
            ' Each set flag adds 1, so a hedge alone makes the result True.
            If Hecke Then Ziel += 1
            If Gehoelz Then Ziel += 1
            Return Not Ziel = 0
        End Function
    End Class
End Class


End Namespace
