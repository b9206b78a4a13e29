' Maps soil test results (BUWert) onto tblBodenuntersuchungsergebnisse and keeps them in
' BodenProbenListe, keyed by Guid. Phosphorus and potassium are stored only in oxide form
' (P2O5Gehalt, K2OGehalt). PGehalt and KGehalt are computed views that read and write those stored
' values. For old Access data, ElementIsCreated fills in the sample number and a default soil type
' after a row becomes a BUWert.
Imports Datenmodel.Datenbank
Imports Datenmodel.Stammdaten
Imports Datenmodel.Stuff.KeyFunktionen

Namespace GrundDaten
Partial Public Class BodenProben
  Inherits DatenMaster
  Public Sub New(Datenmodel As Daten)
    MyBase.New(Datenmodel)
    _BodenProbenListe = New ObservableDictionary(Of Guid, BUWert)
    HauptKlasse = True
    Variablenname = "BodenProbenListe"
    MyType = GetType(BUWert)
    _datenArt = UUIDArt.BodenProbe
    ' PGehalt and KGehalt are deliberately absent from this mapping, so only the oxide values are
    ' persisted. ProbenNr has no legacy column name.
    Tabelle = New Datenbank.Tabelle(Me, "BodenProben", "tblBodenuntersuchungsergebnisse", New Dictionary(Of String, Spalte) From {
        {"Id", New Spalte("BUID", DatenArt.UUID, UUIDArt.BodenProbe)},
        {"Name", New Spalte("ProbenOrt", DatenArt.VARCHAR(50))},
        {"geloescht", New Spalte("Ausblenden", DatenArt.BOOL)},
        {"Datum", New Spalte("Datum", DatenArt.DATETIME)},
        {"P2O5Gehalt", New Spalte("PGehalt", DatenArt.DOUBLE_)},
        {"PKlasse", New Spalte("PWert", DatenArt.VARCHAR(2), UUIDArt.Stammdaten)},
        {"K2OGehalt", New Spalte("KGehalt", DatenArt.DOUBLE_)},
        {"KKlasse", New Spalte("KWert", DatenArt.VARCHAR(2), UUIDArt.Stammdaten)},
        {"MgGehalt", New Spalte("MgGehalt", DatenArt.DOUBLE_)},
        {"MgKlasse", New Spalte("MgWert", DatenArt.VARCHAR(2), UUIDArt.Stammdaten)},
        {"pHWert", New Spalte("pHWert", DatenArt.DOUBLE_)},
        {"CaKlasse", New Spalte("CaWert", DatenArt.VARCHAR(2), UUIDArt.Stammdaten)},
        {"KalkBedarf", New Spalte("KalkBedarf", DatenArt.INT)},
        {"Humus", New Spalte("Humusgehalt", DatenArt.DOUBLE_)},
        {"Ton", New Spalte("Ton", DatenArt.DOUBLE_)},
        {"ProbenNr", New Spalte("", DatenArt.VARCHAR(10))},
        {"Betrieb", New Spalte("Betrieb", DatenArt.UUID, UUIDArt.Betrieb, "Id")},
        {"Bodenart", New Spalte("Bodenart", DatenArt.VARCHAR(6), UUIDArt.Stammdaten)},
        {"NutzTyp", New Spalte("AG_Typ", DatenArt.INT, UUIDArt.Stammdaten)}
      })
  End Sub
  Public Property BodenProbenListe As ObservableDictionary(Of Guid, BUWert)

  Protected Overrides Function ElementIsCreated(o As Object, row As System.Data.DataRow) As Object
    If Tabelle.AccessAlt Then
      Dim bu As BUWert = TryCast(o, BUWert)
      ' A sample number of zero or below leaves ProbenNr unchanged.
      Dim nr As Integer = getDBItem(row, "ProbenNr")
      If nr > 0 Then bu.ProbenNr = nr
      ' The legacy BodenKlasse value picks a soil type only when none was read. A value of 1 gives
      ' "l`S" and 3 gives "lT". Any other value, including 2 or an empty one, falls back to "sL".
      If o.Bodenart Is Nothing Then
        Dim s As Object = getDBItem(row, "BodenKlasse")
        If s = 1 Then 'sL-S
          o.Bodenart = Datenmodel.Stammdaten.Bodenart.GetElement("l`S")
        ElseIf s = 3 Then 'lT
          o.Bodenart = Datenmodel.Stammdaten.Bodenart.GetElement("lT")
        Else
          o.Bodenart = Datenmodel.Stammdaten.Bodenart.GetElement("sL")
        End If

      End If

    End If
    Return o
  End Function


  ''' <summary>
  ''' One soil analysis. The constructor stores the owning collection in parent.
  ''' </summary>
  Public Class BUWert
    Inherits DatenElemetMaster

    Public Sub New(P As DatenMaster)
      parent = P
    End Sub
    Public Property Name As String
    Public Property Datum As DateTime
    Public Property P2O5Gehalt As Double
    ''' <summary>
    ''' Derived from the stored P2O5Gehalt. For example, 22.914 reads as 10, and setting 10 stores
    ''' 22.914.
    ''' </summary>
    Public Property PGehalt As Double
      Get
        Return P2O5Gehalt / 2.2914       'Prozent P2O5 in Prozent P
      End Get
      Set(value As Double)
        P2O5Gehalt = value * 2.2914      'Prozent P in Prozent P2O5
      End Set
    End Property
    Public Property PKlasse As BodenProbeFarben.BodenProbeFrabe

    ''' <summary>
    ''' Derived from the stored K2OGehalt. For example, 10 reads as 8.302, and setting 8.302 stores
    ''' 10 again.
    ''' </summary>
    Public Property KGehalt As Double
      Get
        Return K2OGehalt * 0.8302       'Prozent K2O in Prozent K
      End Get
      Set(value As Double)
        K2OGehalt = value / 0.8302      'Prozent K in Prozent K2O
      End Set
    End Property
    Public Property K2OGehalt As Double
    Public Property KKlasse As Stammdaten.BodenProbeFarben.BodenProbeFrabe

    Public Property MgGehalt As Double
    Public Property MgKlasse As Stammdaten.BodenProbeFarben.BodenProbeFrabe

    Public Property pHWert As Double
    Public Property CaKlasse As Stammdaten.BodenProbeFarben.BodenProbeFrabe

    Public Property ProbenNr As String
    Public Property Humus As Double
    Public Property Ton As Double
    Public Property Bodenart As Stammdaten.Bodenarten.Bodenart
    Public Property NutzTyp As StammdatenMaster.StammdatenElement
    Public Property KalkBedarf As Integer
    Public Property Betrieb As Betriebe.Betrieb
  End Class

End Class
End Namespace
