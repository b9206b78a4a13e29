' Keeps the collection of Betrieb records and maps each one onto the table tblBetrieb. The nested
' Betrieb class holds the stored fields and derives other values from them: the formatted
' Betriebsnummer, a name built from the linked contact, and two flags worked out from the assigned
' numbers and then cached. The outer constructor registers the property-to-column mapping. When
' data comes from the old Access source, ElementIsCreated decodes the Gruppe bit flags and builds
' a contact for each row. After Betriebsnummern changes, OnBetriebsnummern must be called so the
' cached flags are worked out again.
Imports Datenmodel.Datenbank
Imports Datenmodel.Stuff
Imports System.Windows


Namespace GrundDaten
Public Class Betriebe
    Inherits DatenMaster

    Public Class Betrieb
        Inherits DatenElemetMaster

        ''' <summary>
        ''' Stores the owning collection as parent, so an element knows which list it belongs to.
        ''' </summary>
        Sub New(P As DatenMaster)
            parent = P
        End Sub
#Region "Properties"

        ''' <summary>
        ''' Kontakt des Betrieb
        ''' </summary>
        ''' <returns>Kontakt Objekt</returns>
        Public Property Kontakt As Kontakte.Kontakt

        ''' <summary>
        ''' Bundesland des Betrieb,
        ''' 00 = kein bundesland,
        ''' 8 = baden-württemberg
        ''' </summary>
        Public Property BLand As Integer

        ''' <summary>
        ''' Ortsnummer des Betriebes,
        ''' länderspezifisch
        ''' </summary>
        Public Property Ortsnummer As String

        ''' <summary>
        ''' Lefdnummer des Betriebes,
        ''' landespezifisch
        ''' </summary>
        Public Property LfdNr As String
        Public Property PZ As String
        Public Property Amt As String

        Public Property AmtNr As String
        Public Property VG As Integer

        Public Property BetriebGuidKEY As String
        Public Property AmtAdr As String
        Public Property NObergrenze As Integer

        ''' <summary>
        ''' Type des Betriebes aus Stammdaten Typen
        ''' </summary>
        Public Property BetriebsTyp As Stammdaten.StammdatenMaster.StammdatenElement
        Public Property Betrieb As Integer
        Public Property Gruppe As Integer
        Public Property Region As Stammdaten.StammdatenMaster.StammdatenElement
        Public Property Verband As Stammdaten.StammdatenMaster.StammdatenElement
        Public Property Vermarktung As Stammdaten.StammdatenMaster.StammdatenElement
        Public Property Firma As String
        Public Property Kennung As String
        Public Property UnID As Integer
        Public Property Code As String

        ''' <summary>
        ''' Guid des Betriebsleiters
        ''' </summary>
        Public Property BetriebsleiterId As Guid
        Public ReadOnly Property Betriebsleiter() As Mitarbeitende.Mitarbeiter
            Get
                ' The leader is not stored here; each read looks the Mitarbeiter up again in
                ' Grunddaten by BetriebsleiterId.
                Return Datenmodel.Grunddaten.Mitarbeiter(BetriebsleiterId)
            End Get
        End Property

        Public ReadOnly Property IstBGA As Boolean
            Get
                ' True only when a type is set and its ID is 10; a missing type yields False
                ' instead of failing.
                Return BetriebsTyp IsNot Nothing AndAlso BetriebsTyp.ID = 10
            End Get
        End Property

        ''' <summary>
        ''' geo koordinaten des Betriebes
        ''' </summary>
        Public Property GeoPosition As String

        ''' <summary>
        ''' Gibt an, dass der Betrieb,
        ''' ein lieferant ist
        ''' </summary>
        Public Property Lieferant As Boolean
        Public Property Abnehmer As Boolean

        Public Property Transporteur As Boolean

        Public Property IstPartner As Boolean

        Public Property BetriebsmittelLieferant As Boolean
        Public Property BetriebsmittelAbnehmer As Boolean
        Public Property ProduktAbnehmer As Boolean

        ''' <summary>
        ''' Name des Betriebes aus dem Kontakt
        ''' </summary>
        Public ReadOnly Property Name As String
            Get
                ' Without a contact the name is empty rather than Nothing, so callers can
                ' concatenate it safely.
                If Kontakt Is Nothing Then Return ""
                ' Name comes first, then a space and Vorname; a contact with no Vorname gives a
                ' name with a trailing space, for example "Huber ".
                Return Kontakt.Name & " " & Kontakt.Vorname
            End Get
        End Property

#End Region

#Region "Betriebsnummern"
        ''' <summary>
        ''' Dictionary mit allen Betriebsnummern
        ''' </summary>
        Public Property Betriebsnummern As New ObservableDictionary(Of Guid, BetriebsNummern.BetriebsNummer)

        ''' <summary>
        ''' Betriebsnummer des Betriebes
        ''' </summary>
        Public ReadOnly Property BetriebsNummer As String
            Get
                ' A Bundesland above 16 gives no number at all.
                If BLand > 16 Then Return ""
                Dim ort As Integer, lfd As Integer
                ' A failed TryParse leaves the value at 0, so non-numeric text in Ortsnummer or
                ' LfdNr counts as zero.
                Integer.TryParse(Ortsnummer, ort)
                Integer.TryParse(LfdNr, lfd)
                ' No number is built only when both parts are zero; if just one part is zero, it
                ' is padded with zeros.
                If ort = 0 AndAlso lfd = 0 Then Return ""
                ' Example: BLand 8, Ortsnummer "123", LfdNr "45" and PZ "7" give "08 0001230045
                ' 7"; with BLand 9 the result stops at "09 0001230045".
                Dim bet As String = Format(BLand, "00") & " "
                bet &= Format(ort, "000000")
                bet &= Format(lfd, "0000")
                ' Only Bundesland 8 gets the PZ suffix appended after a space.
                If BLand = 8 Then
                    bet &= " " & PZ
                End If
                Return bet
            End Get
        End Property

        ''' <summary>
        ''' Clears both cached flags so the next read works them out again from Betriebsnummern. It
        ''' also raises PropertyChanged, so bound views read the new values.
        ''' </summary>
        Public Sub OnBetriebsnummern()
            _IstSymedexBetrieb = Nothing
            _IstValnoniaKunde = Nothing
            OnPropertyChanged("IstSymedexBetrieb")
            OnPropertyChanged("IstValnoniaKunde")
        End Sub

        ''' <summary>
        ''' Nothing means the flag has not been worked out yet; once set, it stays until
        ''' OnBetriebsnummern runs.
        ''' </summary>
        Dim _IstSymedexBetrieb As Boolean?
        Public ReadOnly Property IstSymedexBetrieb As Boolean
            Get
                If Not _IstSymedexBetrieb.HasValue Then
                    ' True when there is any non-deleted number whose assigned number type has Id
                    ' 5; numbers without an assigned type are skipped.
                    Dim BN = Betriebsnummern.Values.Where(Function(B) B.ZugeordneteNummer IsNot Nothing AndAlso B.ZugeordneteNummer.Id = 5 AndAlso B.geloescht = False).FirstOrDefault
                    _IstSymedexBetrieb = BN IsNot Nothing
                End If
                Return _IstSymedexBetrieb
            End Get
        End Property
        Dim _IstValnoniaKunde As Boolean?
        Public ReadOnly Property IstValnoniaKunde As Boolean
            Get
                If Not _IstValnoniaKunde.HasValue Then
                    ' Same test for type Id 4. If(..., False) turns the Nothing produced by ?. for
                    ' a missing ZugeordneteNummer into False.
                    _IstValnoniaKunde = Betriebsnummern.Values.Where(Function(B) If(B.ZugeordneteNummer?.Id = 4, False) = True AndAlso B.geloescht = False).FirstOrDefault() IsNot Nothing
                End If
                Return _IstValnoniaKunde
            End Get
        End Property

#End Region
    End Class


#Region "Datenbank"
    ''' <summary>
    ''' Liste aller Betriebe
    ''' </summary>
    Public Property BetriebsListe As New ObservableDictionary(Of Guid, Betrieb)
    ''' <summary>
    ''' Marks this list as a main class. It names the property that holds the elements and the
    ''' element type, and sets the UUID kind used for Betrieb ids.
    ''' </summary>
    Public Sub New(Datenmodel As Daten)
        MyBase.New(Datenmodel)
        HauptKlasse = True
        Variablenname = "BetriebsListe"
        MyType = GetType(Betrieb)
        _datenArt = UUIDArt.Betrieb
        ' Each key is a Betrieb property paired with a Spalte. Several differ in name from their
        ' property, for example geloescht with Ausblenden and Betrieb with BetriebID. Reference
        ' fields carry the UUIDArt of their target (Stammdaten, Mitarbeiter, Kontakt).
        Tabelle = New Tabelle(Me, "Betrieb", "tblBetrieb", New Dictionary(Of String, Spalte) From {
            {"Id", New Spalte("Betrieb", DatenArt.UUID, UUIDArt.Betrieb, Nothing, False, False)},
        {"geloescht", New Spalte("Ausblenden", DatenArt.BOOL)},
        {"BetriebsmittelLieferant", New Spalte("", DatenArt.BOOL)},
        {"BetriebsmittelAbnehmer", New Spalte("", DatenArt.BOOL)},
        {"ProduktAbnehmer", New Spalte("", DatenArt.BOOL)},
        {"Lieferant", New Spalte("", DatenArt.BOOL)},
        {"Abnehmer", New Spalte("", DatenArt.BOOL)},
        {"Transporteur", New Spalte("", DatenArt.BOOL)},
        {"IstPartner", New Spalte("", DatenArt.BOOL)},
        {"BLand", New Spalte("BLand", DatenArt.INT)},
        {"Ortsnummer", New Spalte("Ortsnummer", DatenArt.VARCHAR(6))},
        {"LfdNr", New Spalte("LfdNr", DatenArt.VARCHAR(5))},
        {"PZ", New Spalte("Pz", DatenArt.VARCHAR(1))},
        {"Amt", New Spalte("Amt", DatenArt.VARCHAR(50))},
        {"AmtNr", New Spalte("AmtNr", DatenArt.VARCHAR(5))},
        {"VG", New Spalte("VG", DatenArt.INT)},
        {"BetriebGuidKEY", New Spalte("BetriebGuidKEY", DatenArt.VARCHAR(50))},
        {"AmtAdr", New Spalte("AmtAdr", DatenArt.VARCHAR(255))},
        {"NObergrenze", New Spalte("NObergrenze", DatenArt.INT)},
        {"BetriebsTyp", New Spalte("BetriebTyp", DatenArt.INT, UUIDArt.Stammdaten, Nothing, False, False)},
        {"Betrieb", New Spalte("BetriebID", DatenArt.INT)},
        {"Gruppe", New Spalte("Gruppe", DatenArt.INT)},
        {"Region", New Spalte("Region", DatenArt.INT, UUIDArt.Stammdaten, Nothing, False, False)},
        {"Verband", New Spalte("Verband", DatenArt.INT, UUIDArt.Stammdaten, Nothing, False, False)},
        {"Vermarktung", New Spalte("Vermarktung", DatenArt.INT, UUIDArt.Stammdaten, Nothing, False, False)},
        {"Firma", New Spalte("Firma", DatenArt.VARCHAR(50))},
        {"Kennung", New Spalte("Kennung", DatenArt.VARCHAR(20))},
        {"UnID", New Spalte("UnID", DatenArt.INT)},
        {"Code", New Spalte("Code", DatenArt.VARCHAR(10))},
        {"BetriebsleiterId", New Spalte("Betriebleiter", DatenArt.UUID, UUIDArt.Mitarbeiter, Nothing, False, False)},
        {"GeoPosition", New Spalte("GeoPosition", DatenArt.VARCHAR(40))},
        {"Kontakt", New Spalte("", DatenArt.UUID, UUIDArt.Kontakt, "Id", False, False)}
            }, False, Nothing)
    End Sub

#End Region

#Region "Import"

    ''' <summary>
    ''' Runs after an element is created from a row. Only data from the old Access source is
    ''' changed; otherwise the element is returned untouched.
    ''' </summary>
    Protected Overrides Function ElementIsCreated(o2 As Object, row As DataRow) As Object
        Dim B As Betrieb = o2
        If Datenmodel.altesAccess = False Then Return B
        Dim Art As Integer = getDBItem(row, "Gruppe", Nothing)
        ' Gruppe is a bit mask. For example, Art 5 (binary 101) sets Lieferant and Transporteur
        ' and leaves Abnehmer False.
        B.Lieferant = (Art And 1) <> 0
        B.Abnehmer = (Art And 2) <> 0
        B.Transporteur = (Art And 4) <> 0
        ' A negative Betrieb value marks a partner. Any other value forces the record to be shown
        ' as not deleted.
        If getDBItem(row, "Betrieb", Nothing) < 0 Then
            B.IstPartner = True
        Else
            B.geloescht = False
            'Hauptbetrieb mit Daten aus Betrieb Access Tabelle
        End If
        'Kontakt erstellen
        Dim KP As New Kontakte.Kontakt(Datenmodel.Grunddaten.Kontakte, KontakType.Betrieb)
        ' The id has to exist before registration, because KP.Id.Value is used as the dictionary
        ' key below.
        KP.CreateNewId()
        KP.Name = getDBItem(row, "Name", Nothing)
        KP.Vorname = getDBItem(row, "Vorname", Nothing)
        KP.Strasse = getDBItem(row, "Strasse", Nothing)
        KP.Teilort = getDBItem(row, "Teilort", Nothing)
        KP.PLZ = getDBItem(row, "PLZ", Nothing)
        KP.Ort = getDBItem(row, "Ort", Nothing)
        KP.Telefon = getDBItem(row, "Telefon", Nothing)
        KP.Fax = getDBItem(row, "Fax", Nothing)
        KP.Mobil = getDBItem(row, "Mobil", Nothing)
        KP.Email = getDBItem(row, "Email", Nothing)
        B.Kontakt = KP
        ' Registers the new contact in the global contact list, so the reference stored in
        ' B.Kontakt can be resolved there by id.
        Datenmodel.Grunddaten.Kontakte.KontaktListe(KP.Id.Value) = KP
        Return B
    End Function

    ''' <summary>
    ''' Builds a number inside the global BetriebsNummern collection and resolves Typ through the
    ''' ZugeordneteNummer Stammdaten. It then adds the number to the Betrieb keyed by its new id and
    ''' saves it right away.
    ''' </summary>
    Private Sub AddNummer(nummer As String, ByVal Typ As Integer, bet As Betrieb)
        Dim BN As New BetriebsNummern.BetriebsNummer(Datenmodel.Grunddaten.BetriebsNummern)
        BN.Nummer = nummer
        BN.ZugeordneteNummer = Datenmodel.Stammdaten.ZugeordneteNummer.GetElement(Typ)
        BN.Betrieb = bet
        ' CreateNewId must come before the dictionary entry, because BN.Id.Value is the key.
        BN.CreateNewId()
        bet.Betriebsnummern(BN.Id.Value) = BN
        BN.Speichern()
    End Sub

#End Region
End Class
End Namespace
