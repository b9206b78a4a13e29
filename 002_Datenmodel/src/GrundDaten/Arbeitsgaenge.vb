' Registers the work-step collection with the data model: the constructor maps each Arbeitsgang
' property to a column of tblArbeitsgänge, using an empty source name where the legacy table has
' no such column. When data comes from the old Access source (Tabelle.AccessAlt), ElementIsCreated
' derives the fields that have no column from the ArbeitsID text. Init then adds a fixed
' Fertigation entry to TaetigkeitsListe, the Guid-keyed dictionary that holds the entries.
Imports Datenmodel.Datenbank
Imports Datenmodel.Stuff
Imports Datenmodel.Stuff.KeyFunktionen

Namespace GrundDaten
Partial Public Class Arbeitsgaenge
  Inherits DatenMaster
  Public Sub New(Datenmodel As Daten)
    MyBase.New(Datenmodel)
    _TaetigkeitsListe = New ObservableDictionary(Of Guid, Arbeitsgang)
    Variablenname = "TaetigkeitsListe"
    MyType = GetType(Arbeitsgang)
    _datenArt = UUIDArt.Arbeitsgang
    HauptKlasse = True
    ' ZeigeZuordnung, HatZiel, Kulturgruppe and KulturKategorie have empty source names, so on old
    ' Access data their values come only from the ArbeitsID logic in ElementIsCreated.
    Tabelle = New Datenbank.Tabelle(Me, "Arbeitsgang", "tblArbeitsgänge",
                                    New Dictionary(Of String, Spalte) From {
          {"Id", New Spalte("ArbeitsID", DatenArt.UUID, UUIDArt.Arbeitsgang)},
          {"geloescht", New Spalte("AusFiltern", DatenArt.BOOL)},
          {"ZeigeZuordnung", New Spalte("", DatenArt.BOOL)},
          {"HatZiel", New Spalte("", DatenArt.BOOL)},
          {"Name", New Spalte("Tätigkeitsbeschreibung", DatenArt.VARCHAR(30))},
          {"Bereich", New Spalte("Bereich", DatenArt.VARCHAR(2))},
          {"Kulturgruppe", New Spalte("", DatenArt.UUID, UUIDArt.KulturGruppe, "Id")},
          {"KulturKategorie", New Spalte("", DatenArt.INT, UUIDArt.Stammdaten)},
          {"Standard", New Spalte("Default", DatenArt.BOOL)}
        })
  End Sub

  Protected Overrides Function ElementIsCreated(o As Object, row As System.Data.DataRow) As Object
    If Tabelle.AccessAlt Then
      Dim s As String = getDBItem(row, "ArbeitsID")
      Dim bereich As String = getDBItem(row, "Bereich")
      If bereich = "KB" Then
        ' The first two characters of ArbeitsID choose the category. For example, an id starting
        ' "12" gives 12 and category "O". Any other prefix leaves KulturKategorie unset. The id
        ' needs two numeric leading characters or CInt throws.
        Select Case CInt(s.Substring(0, 2))

          Case 11
            o.KulturKategorie = Datenmodel.Stammdaten.KulturKategorie.GetElement("A")
          Case 12
            o.KulturKategorie = Datenmodel.Stammdaten.KulturKategorie.GetElement("O")
          Case 13
            o.KulturKategorie = Datenmodel.Stammdaten.KulturKategorie.GetElement("F")
          Case 14
            o.KulturKategorie = Datenmodel.Stammdaten.KulturKategorie.GetElement("G")
          Case 15
            o.KulturKategorie = Datenmodel.Stammdaten.KulturKategorie.GetElement("H")
          Case 16
            o.KulturKategorie = Datenmodel.Stammdaten.KulturKategorie.GetElement("S")

        End Select
      ElseIf bereich = "EZ" Then
        ' Characters two to four of the id give the culture group number. For example, "5123"
        ' yields 123, which is turned into the group's Guid for the dictionary lookup. The id
        ' therefore needs at least four characters.
        Dim i As Integer = s.Substring(1, 3)
        o.Kulturgruppe = Datenmodel.Grunddaten.KulturGruppen(GetUUIDfromValue(UUIDArt.KulturGruppe, i))
      End If

      ' This check runs for every Bereich. The id string is compared with numbers, so "336" falls
      ' into 335 To 345 and sets HatZiel.
      Select Case s
        Case 33
          o.geloescht = True

        Case 75, 112
          o.ZeigeZuordnung = True
        Case 325, 330, 335 To 345, 8072001, 8072002, 8072009, 8072010
          o.HatZiel = True

      End Select

    End If

    Return o
  End Function
  Public Property TaetigkeitsListe As ObservableDictionary(Of Guid, Arbeitsgang)

  ''' <summary>
  ''' The base initialisation must succeed first. On old Access data, Fertigation then gets an Id
  ''' built from value 81, which replaces the one CreateNewId produced.
  ''' </summary>
  Public Overrides Function Init() As Boolean
    If Not MyBase.Init() Then Return False
    If Tabelle.AccessAlt Then
      Dim Fertigation = New Arbeitsgang(Me)
      Fertigation.CreateNewId()
      Fertigation.Id = GetUUIDfromValue(UUIDArt.Arbeitsgang, 81)
      Fertigation.Name = "Fertigation"
      Fertigation.Bereich = "V"
      Fertigation.Standard = True
      TaetigkeitsListe.Add(Fertigation.Id, Fertigation)
    End If
    Return True
  End Function

  Public Class Arbeitsgang
    Inherits DatenElemetMaster

    Public Sub New(P As DatenMaster)
      parent = P
    End Sub
    Public Property Name As String
    Public Property Bereich As String
    Public Property Standard As Boolean
    Public Property Kulturgruppe As KulturGruppen.KulturGruppe
    Public Property KulturKategorie As Stammdaten.KulturKategorien.KulturKategorie
    Public Property ZeigeZuordnung As Boolean
    Public Property HatZiel As Boolean

  End Class

End Class
End Namespace
