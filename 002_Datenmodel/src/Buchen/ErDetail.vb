Imports Datenmodel.Datenbank
Imports Datenmodel.Stuff.KeyFunktionen

Namespace Buchen
  ''' <summary>
  ''' Holds the ErDetail elements (MyType) under data kind ErDetail. The table definition lives in
  ''' ResetAll, which the constructor calls.
  ''' </summary>
  Public Class ERDetails
    Inherits BuchungsDetailMaster

    ''' <summary>
    ''' ExecutionAndPublication makes concurrent first calls wait for one build, so the desktop gets
    ''' a single list bound to Daten.Instance(0).
    ''' </summary>
    Private Shared ReadOnly _instance As New Lazy(Of ERDetails)(Function() New ERDetails(Daten.Instance(0)), System.Threading.LazyThreadSafetyMode.ExecutionAndPublication)
    ''' <summary>
    ''' On the server every call builds a new list. Elsewhere the shared one bound to
    ''' Daten.Instance(0) is returned and the argument is ignored.
    ''' </summary>
    Public Shared Function Instance(Optional datenmodel As Daten = Nothing) As ERDetails
      If Daten.isServer Then Return New ERDetails(datenmodel)
      Return _instance.Value
    End Function

    ''' <summary>
    ''' The constructor is private, so instances come only from Instance. ResetAll runs last, after
    ''' MyType and _datenArt are set, when Tabelle is created with Me.
    ''' </summary>
    Private Sub New(datenmodel As Daten)
      MyBase.New(datenmodel)
      realParent = False
      ' KoDetails, MDDetails, WADetails and PSRahmenDetails use this same Variablenname.
      Variablenname = "BuchungsDetailListe"
      MyType = GetType(ErDetail)
      _datenArt = UUIDArt.ErDetail
      ResetAll()
    End Sub

    ''' <summary>
    ''' Each call replaces Tabelle with a new definition. Id is keyed by the ErDetail kind, Mittel
    ''' points to a Kultur by Id and Sammelbuchung to its booking by Id. NutzungsTyp and NutzungsNr
    ''' are INT keys into Stammdaten.
    ''' </summary>
    Public Overrides Sub ResetAll()
      ' The old Access table of these details is not known, so nothing is imported from it.
      Tabelle = New Datenbank.Tabelle(Me, "ErnteDetail", "",
      New Dictionary(Of String, Spalte) From {
      {"Id", New Spalte("", DatenArt.UUID, UUIDArt.ErDetail)},
      {"geloescht", New Spalte("", DatenArt.BOOL)},
      {"Mittel", New Spalte("", DatenArt.UUID, UUIDArt.Kultur, "Id")},
      {"Nebenprodukt", New Spalte("", DatenArt.BOOL)},
      {"NutzungsTyp", New Spalte("", DatenArt.INT, UUIDArt.Stammdaten)},
      {"NutzungsNr", New Spalte("", DatenArt.INT, UUIDArt.Stammdaten)},
      {"Verpackung", New Spalte("", DatenArt.UUID, UUIDArt.Verpackung, "Id")},
      {"Gebinde", New Spalte("", DatenArt.DOUBLE_)},
      {"Quote", New Spalte("", DatenArt.DOUBLE_)},
      {"Erntereife", New Spalte("", DatenArt.BOOL)},
      {"Befahrbar", New Spalte("", DatenArt.BOOL)},
      {"Unkraeuter", New Spalte("", DatenArt.BOOL)},
      {"Faekalien", New Spalte("", DatenArt.BOOL)},
      {"GrundMenge", New Spalte("", DatenArt.DOUBLE_)},
      {"GesamtMenge", New Spalte("", DatenArt.DOUBLE_)},
      {"GrundPreis", New Spalte("", DatenArt.DOUBLE_)},
      {"Sammelbuchung", New Spalte("", DatenArt.UUID, UUIDArt.Sammelbuchung, "Id")}}, False, Nothing)
    End Sub
  End Class

  Public Class ErDetail
    Inherits BuchungsDetailElementMaster

    ''' <summary>
    ''' Bereich is set to Ernte here, so every ErDetail carries that area whatever its parent is.
    ''' </summary>
    Public Sub New(P As DatenMaster)
      parent = P
      Bereich = BuchungsBereich.Ernte
    End Sub
    Public Property Nebenprodukt As Boolean
    Public Property NutzungsTyp As Stammdaten.NutzungsTypen.NutzungsTyp
    Public Property NutzungsNr As Stammdaten.NutzungsNummern.NutzungsNr
    Public Property Verpackung As GrundDaten.Verpackungen.Verpackung
    Public Property Gebinde As Double
    Public Property Quote As Double
    ''' <summary>
    ''' These four checks are Boolean?, so an unrecorded value stays Nothing instead of becoming
    ''' False.
    ''' </summary>
    Public Property Erntereife As Boolean?
    Public Property Befahrbar As Boolean?
    Public Property Unkraeuter As Boolean?
    Public Property Faekalien As Boolean?
  End Class
End Namespace
