' Loads service providers from a web endpoint, works out each one's distance from the stored
' Betrieb position, and shows them in a view sorted by name and filtered by radius. Setting
' AnlageModus first reads that position and then starts the download, so the distances have a
' reference point. Changing Umkreis updates the shared UmkreisFilter and assigns it to the view
' again. Accepting a provider by ID either shows an existing employee under the derived UUID again
' or creates a new employee with contact data copied from the provider.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Data
Imports Datenmodel.Stuff
Namespace MitarbeiterVerwaltung
Public Class Dienstleister

  Public Property ID As Integer
  Public Property Name As String
  Public Property Vorname As String
  Public Property Ort As String
  Public Property Teilort As String
  Public Property Straße As String
  Public Property PLZ As String
  Public Property Anzeigen As Boolean
  Public Property Fon As String
  Public Property FAX As String
  Public Property Mobil As String
  Public Property EMail As String
  Public Property DienstAktiv
  Public Property PSBerechtigt As Boolean
  Public Property Distanz As Double?
  ''' <summary>
  ''' Maps DienstAktiv to the numbers 2 (active) and 0; setting 2 makes it True, and any other value
  ''' makes it False.
  ''' </summary>
  Public Property Status As Integer
    Get
      If DienstAktiv Then
        Return 2
      Else
        Return 0
      End If
    End Get
    Set(value As Integer)
      If value = 2 Then
        DienstAktiv = True
      Else
        DienstAktiv = False
      End If
    End Set
  End Property
  ''' <summary>
  ''' Distance in km between two "latitude,longitude" positions on a plane around their mean
  ''' latitude; Nothing when a position is missing or unreadable.
  ''' </summary>
  Public Shared Function Entfernung(Von As String, Nach As String) As Double?
    Try

      If Not String.IsNullOrWhiteSpace(Von) AndAlso Not String.IsNullOrWhiteSpace(Nach) Then
        Dim BP = Von.Split(",")
        ' Points become commas before the implicit String-to-Double conversion, which uses the
        ' current culture; a missing part or unreadable number throws and ends in Nothing.
        Dim BL As Double = BP(0).Replace(".", ",")
        Dim LK As Double
        Dim BB As Double = BP(1).Replace(".", ",")
        Dim BK As Double
        Dim P = Nach.Split(",")
        LK = P(0).Replace(".", ",")
        BK = P(1).Replace(".", ",")
        ' Mean latitude in radians, with the factor being π/180; for example, latitudes 48 and 49
        ' give 48.5°, about 0.8465 rad.
        Dim Breite As Double = (BL + LK) / 2 * 0.017453292519943295
        ' One degree is taken as 111.3 km, and longitude degrees shrink by the cosine of the
        ' latitude; at 48.5° one degree of longitude is about 73.7 km.
        Dim DX As Double = 111.3 * Math.Cos(Breite) * (BB - BK)
        Dim DY As Double = 111.3 * (BL - LK)
        Return Math.Sqrt(DX * DX + DY * DY)
      Else
        Return Nothing
      End If
    Catch ex As Exception
      Return Nothing
    End Try
  End Function
End Class
Public Class ImportDienstleister
  Private Parent As MitarbeiterVW
  Public Event NeuDiestleisterVorschlagen()
  Public Enum AnlageModi
    Berater = 1
    Dienstleister = 2
  End Enum

  Public Property UmkreisListe As New Dictionary(Of Integer, String) From {
    {25, "25 km"},
    {50, "50 km"},
    {100, "100 km"},
    {200, "200 km"},
    {0, "alle"}
    }
  Private _Umkreis As Integer = 0
  ''' <summary>
  ''' Assigning the Filter delegate again makes the view re-evaluate all items with the new
  ''' DLFilter.Distanz.
  ''' </summary>
  Public Property Umkreis As Integer
    Get
      Return _Umkreis
    End Get
    Set
      _Umkreis = Value
      DLFilter.Distanz = Value
      DienstleisterView.Filter = AddressOf DLFilter.Filter
    End Set
  End Property
  ''' <summary>
  ''' Field initialisers run before the constructor body, so the filter exists when the constructor
  ''' sets Umkreis.
  ''' </summary>
  Private DLFilter As New UmkreisFilter
  Private BetriebPosition As String
  Private _AnlageModus As AnlageModi

  Public Sub New(P As MitarbeiterVW)
    Parent = P
    DienstleisterView = New ListCollectionView(DienstleisterListe)
    DienstleisterView.SortDescriptions.Add(New SortDescription("Name", ListSortDirection.Ascending))
    ' Must follow creation of DienstleisterView, because the Umkreis setter assigns that view's
    ' Filter.
    Umkreis = 25
  End Sub

  Public Property AnlageModus As AnlageModi
    Get
      Return _AnlageModus
    End Get
    Set(value As AnlageModi)
      _AnlageModus = value
      ' Uses the GeoPosition of the Betrieb with ID 1 as the reference point; it is read before
      ' the download so that DistanzRechner has it.
      BetriebPosition = CType(Parent.DModell.Grunddaten.Betriebe.GetElement(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.BetriebID, 1)), Datenmodel.GrundDaten.Betriebe.Betrieb).GeoPosition
      DienstleisterDownload()
    End Set
  End Property


  ''' <summary>
  ''' Returns Nothing when either position is empty or cannot be parsed, and the filter then hides
  ''' that provider for any nonzero radius.
  ''' </summary>
  Private Function DistanzRechner(Pos As String) As Double?
    Return Dienstleister.Entfernung(BetriebPosition, Pos)
  End Function

  Public Property DienstleisterListe As New ObservableCollection(Of Dienstleister)
  Public Property DienstleisterView As ListCollectionView
  Public Sub DienstleisterDownload()
    Dim Ergebnis = Http.getHttp("Dienstleister/GetList", Nothing, True, Nothing)
    ' Only a Ready response is read; otherwise the list stays as it was.
    If Ergebnis.status = HttpStatus.Ready Then
      Dim l = DirectCast(Newtonsoft.Json.JsonConvert.DeserializeObject(Ergebnis.data, GetType(List(Of Datenmodel.DienstLeister))), List(Of Datenmodel.DienstLeister))

      For Each B In l
        DienstleisterListe.Add(New Dienstleister With {
        .ID = B.BetriebId,
          .Name = B.Nachname.Trim,
          .Vorname = B.Vorname.Trim,
          .Ort = B.Ort.Trim,
          .Teilort = B.Teilort.Trim,
          .PLZ = B.PLZ.Trim,
          .Fon = B.Telefon.Trim,
          .FAX = B.Fax.Trim,
          .Mobil = B.Mobilfon.Trim,
          .EMail = B.EMail.Trim,
          .DienstAktiv = True,
          .PSBerechtigt = B.PSQualifikation,
          .Distanz = DistanzRechner(B.GeoPos.Trim)
        })
      Next

    End If

  End Sub

  Public Sub OnNeuvorschlag()
    RaiseEvent NeuDiestleisterVorschlagen()
  End Sub
  Public Sub OnBeraterÜbernehmen(ID As Integer)

    ' An ID that is not in the loaded list does nothing.
    Dim D = DienstleisterListe.FirstOrDefault(Function(x) x.ID = ID)
    If D IsNot Nothing Then
      ' The employee key is derived from the provider ID, so the same provider always maps to the
      ' same employee record.
      Dim g = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.MitarbeiterID, ID)
      If Parent.DModell.Grunddaten.Mitarbeiter.MitarbeiterListe.ContainsKey(g) Then
        Parent.DModell.Grunddaten.Mitarbeiter.GetElement(g).Anzeigen = True
        Parent.DModell.Grunddaten.Mitarbeiter.GetElement(g).Speichern(True, True)

      Else
        Dim N = New Datenmodel.GrundDaten.Mitarbeitende.Mitarbeiter(Parent.DModell.Grunddaten.Mitarbeiter)
        N.CreateNewId()
        N.Kontakt = New Datenmodel.GrundDaten.Kontakte.Kontakt(Parent.DModell.Grunddaten.Kontakte)
        ' Replaces the generated ID with the derived key so that a later call finds this record
        ' through ContainsKey.
        N.Id = g
        N.MitarbeiterFunktion = Parent.DModell.Stammdaten.MitarbeiterFunktion.GetElement(KeyFunktionen.MitarbeiteFunktionsArt.Dienstleister)
        N.MitarbeiterQualifikation = Parent.DModell.Stammdaten.MitarbeiterQualifikation.GetElement(KeyFunktionen.MitarbeiterQualiArt.ohne)
        ' PSRecht is only ever switched on here; otherwise it keeps the value the new Mitarbeiter
        ' starts with.
        If D.PSBerechtigt Then
          N.PSRecht = True
        End If
        With N.Kontakt
          .Name = D.Name
          .Vorname = D.Vorname
          .Strasse = D.Straße
          .PLZ = D.PLZ
          .Ort = D.Ort
          .Teilort = D.Teilort
          .Telefon = D.Fon
          .Fax = D.FAX
        End With
        N.Speichern(True, True)
      End If
    End If
  End Sub
  Public Class UmkreisFilter
    Public Property Distanz As Integer
    Public Function Filter(item As Object) As Boolean

      Dim fk = TryCast(item, Dienstleister)
      If fk Is Nothing Then Return False
      ' A radius of 0 is the "alle" entry and shows every provider.
      If Me.Distanz = 0 Then
        Return True
      End If

      If fk.Distanz IsNot Nothing Then

        ' The comparison is strict, so a provider exactly 25 km away is hidden at a 25 km radius.
        If fk.Distanz < Me.Distanz Then
          Return True
        Else
          Return False
        End If

      Else
        Return False
      End If

    End Function
  End Class


End Class
End Namespace
