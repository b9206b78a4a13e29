Imports Datenmodel.Datenbank
Imports Datenmodel.GrundDaten
Imports Datenmodel.Stammdaten
Imports Datenmodel.Stuff
Imports Newtonsoft.Json

Namespace GrundDaten

    ''' <summary>
    ''' Holds every employee of the data model as Mitarbeiter objects keyed by their Guid, describes
    ''' how they map to the table tblMitarbeiter, and turns each loaded row into a fully set-up
    ''' Mitarbeiter through ElementIsCreated.
    ''' </summary>
    Public Class Mitarbeitende
        Inherits DatenMaster

        Public Property MitarbeiterListe As New ObservableDictionary(Of Guid, Mitarbeiter)
        ''' <summary>
        ''' Configures the DatenMaster base: the element type, the key kind for ids and the string
        ''' in Variablenname, which equals the name of the MitarbeiterListe property.
        ''' </summary>
        Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)
            HauptKlasse = True
            Variablenname = "MitarbeiterListe"
            MyType = GetType(Mitarbeiter)
            _datenArt = KeyFunktionen.UUIDArt.Mitarbeiter


            ' Each dictionary key matches a property name on Mitarbeiter, such as Id, PSRecht or
            ' Lohn. The first Spalte argument is either empty or a column name, and for
            ' Austrittdatum it is spelled Austrittsdatum, so change the key and the property
            ' together but leave that argument alone. MitarbeiterQualifikation and
            ' MitarbeiterFunktion are stored as INT with the Stammdaten key kind, although the
            ' properties hold StammdatenElement objects.
            Tabelle = New Tabelle(Me, "Mitarbeiter", "tblMitarbeiter",
                                  New Dictionary(Of String, Spalte) From {
                                                        {"Id", New Spalte("MaID", DatenArt.UUID, KeyFunktionen.UUIDArt.Mitarbeiter)},
                                                        {"geloescht", New Spalte("Ausblenden", Datenbank.DatenArt.BOOL)},
                                                        {"PSRecht", New Spalte("", Datenbank.DatenArt.BOOL)},
                                                        {"IstAdmin", New Spalte("", Datenbank.DatenArt.BOOL)},
                                                        {"Universal", New Spalte("", Datenbank.DatenArt.BOOL)},
                                                        {"Passwort", New Spalte("", Datenbank.DatenArt.VARCHAR(20))},
                                                        {"MitarbeiterQualifikation", New Spalte("", Datenbank.DatenArt.INT, KeyFunktionen.UUIDArt.Stammdaten)},
                                                        {"OnlineRechte", New Spalte("", DatenArt.INT)},
                                                        {"RechteJSON", New Spalte("", Datenbank.DatenArt.LONGTEXT)},
                                                        {"SmartKey", New Spalte("", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.SmartSprayKey)},
                                                        {"Einstelldatum", New Spalte("Einstelldatum", DatenArt.DATETIME)},
                                                        {"Austrittdatum", New Spalte("Austrittsdatum", DatenArt.DATETIME)},
                                                        {"PSQualDatum", New Spalte("PSQualDatum", DatenArt.DATETIME)},
                                                        {"Lohn", New Spalte("Lohn", DatenArt.DOUBLE_)},
                                                        {"MitarbeiterFunktion", New Spalte("", Datenbank.DatenArt.INT, KeyFunktionen.UUIDArt.Stammdaten)},
                                                        {"Kontakt", New Spalte("", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.Kontakt, "Id")}
                                   })
        End Sub

        Public Class Mitarbeiter
            Inherits DatenElemetMaster

            ''' <summary>
            ''' Stores the owning collection in parent so the element is tied to its Mitarbeitende
            ''' instance.
            ''' </summary>
            Sub New(P As DatenMaster)
                parent = P
            End Sub

            ''' <summary>
            ''' Writes the current Rechte object into RechteJSON before the base save runs, so the
            ''' stored text always follows the latest rights. If Rechte is Nothing, Json.NET writes
            ''' the text "null", and on the next load that deserializes to Nothing and default
            ''' rights are created.
            ''' </summary>
            Overrides Function Speichern(Optional ausfuehren As Boolean = True, Optional childs As Boolean = True, Optional speichernVorgaenger As List(Of Object) = Nothing) As List(Of Query)
                RechteJSON = JsonConvert.SerializeObject(Rechte)
                Return MyBase.Speichern(ausfuehren, childs, speichernVorgaenger)
            End Function

            Dim _Name As String = ""
            ''' <summary>
            ''' The Kontakt wins over the stored _Name. With Name "Muster" and Vorname "Max" the
            ''' result is "Muster Max", and with Name "Muster" and no Vorname it is just "Muster".
            ''' _Name is returned only when Kontakt is missing or has neither part, so the setter
            ''' has no visible effect while a contact name exists.
            ''' </summary>
            Property Name As String
                Get
                    If Kontakt?.Name Is Nothing And Kontakt?.Vorname Is Nothing Then
                        Return _Name
                    Else
                        If Kontakt?.Vorname Is Nothing Then
                            Return Kontakt?.Name
                        Else
                            Return Kontakt?.Name & " " & Kontakt?.Vorname
                        End If
                    End If

                End Get
                Set(value As String)
                    _Name = value
                End Set
            End Property

            Property Kontakt As Kontakte.Kontakt
            Property Einstelldatum As DateTime?
            Property Austrittdatum As DateTime?
            Property MitarbeiterQualifikation As StammdatenMaster.StammdatenElement
            Property Lohn As Double?
            ''' <summary>
            ''' Bitmask from the older storage; ElementIsCreated reads it only when RechteJSON is
            ''' blank.
            ''' </summary>
            Property OnlineRechte As Integer
            Property MitarbeiterFunktion As StammdatenMaster.StammdatenElement
            Property PSQualDatum As DateTime?
            Property SmartKey As Guid?
            Property PSRecht As Boolean
            Property Passwort As String

            Property IstAdmin As Boolean
            Property Universal As Boolean
            Property RechteJSON As String
            Property Rechte As UserRechte

            ''' <summary>
            ''' Replaces Rechte with a fresh UserRechte holding ten BuchungsRechte entries, each
            ''' with Neu, Edit and Delete left at True. Because a new object is created, calling it
            ''' again never raises a duplicate-key error but does discard any earlier changes.
            ''' </summary>
            Sub RechteErstellen()
                Rechte = New UserRechte
                Rechte.BuchungsRechte.Add(Global.Datenmodel.Buchen.BuchungsBereich.Mechanisch, New RechteGruppe With {.Bereich = "MM"})
                Rechte.BuchungsRechte.Add(Global.Datenmodel.Buchen.BuchungsBereich.Bestellung, New RechteGruppe With {.Bereich = "BE"})
                Rechte.BuchungsRechte.Add(Global.Datenmodel.Buchen.BuchungsBereich.Pflanzenschutz, New RechteGruppe With {.Bereich = "PS"})
                Rechte.BuchungsRechte.Add(Global.Datenmodel.Buchen.BuchungsBereich.Mineraldüngung, New RechteGruppe With {.Bereich = "MD"})
                Rechte.BuchungsRechte.Add(Global.Datenmodel.Buchen.BuchungsBereich.Wirtschaftsdünger, New RechteGruppe With {.Bereich = "WD"})
                Rechte.BuchungsRechte.Add(Global.Datenmodel.Buchen.BuchungsBereich.Wassergabe, New RechteGruppe With {.Bereich = "WA"})
                Rechte.BuchungsRechte.Add(Global.Datenmodel.Buchen.BuchungsBereich.Weide, New RechteGruppe With {.Bereich = "WE"})
                Rechte.BuchungsRechte.Add(Global.Datenmodel.Buchen.BuchungsBereich.Kontrolle, New RechteGruppe With {.Bereich = "KO"})
                Rechte.BuchungsRechte.Add(Global.Datenmodel.Buchen.BuchungsBereich.ArtenReichtum, New RechteGruppe With {.Bereich = "AG"})
                Rechte.BuchungsRechte.Add(Global.Datenmodel.Buchen.BuchungsBereich.Ernte, New RechteGruppe With {.Bereich = "ER"})
            End Sub
        End Class

        ''' <summary>
        ''' Finishes an element the base has built from a row. Rows from the old Access layout first
        ''' get a Kontakt, key and Stammdaten links built from their own columns. All rows then get
        ''' a default function if needed and a Rechte object.
        ''' </summary>
        Protected Overrides Function ElementIsCreated(o2 As Object, row As DataRow) As Object
            Dim MA As Mitarbeiter = o2
            Try
                If Datenmodel.altesAccess Then
                    ' The contact is created with a new Id and registered in the shared
                    ' KontaktListe, so it exists outside this employee as well.
                    Dim Kontakt As New Kontakte.Kontakt(Datenmodel.Grunddaten.Kontakte, KontakType.Mitarbeiter)
                    Kontakt.CreateNewId()
                    Kontakt.Name = getDBItem(row, "Name")
                    Kontakt.Vorname = getDBItem(row, "Vorname")
                    Kontakt.Strasse = getDBItem(row, "Strasse")
                    Kontakt.PLZ = getDBItem(row, "PLZ")
                    Kontakt.Ort = getDBItem(row, "Ort")
                    Kontakt.Telefon = getDBItem(row, "Telefon")
                    MA.Kontakt = Kontakt
                    Datenmodel.Grunddaten.Kontakte.KontaktListe(Kontakt.Id) = Kontakt
                    Dim SmartKey As String = getDBItem(row, "SmartKey")
                    If Not String.IsNullOrWhiteSpace(SmartKey) Then MA.SmartKey = Guid.Parse(SmartKey)
                    ' The row with MaID 1 is kept but renamed and marked as deleted.
                    If getDBItem(row, "MaID") = 1 Then
                        Kontakt.Name = "[entfällt]"
                        MA.geloescht = True
                    End If

                    ' Only bit 0 of Qualifikationen counts: a value of 5 gives 1 and sets PSRecht,
                    ' while a value of 4 gives 0 and leaves it False.
                    If CInt(getDBItem(row, "Qualifikationen")) And 1 Then
                        MA.PSRecht = True
                    End If

                    ' A blank text takes element 0. Otherwise the first list entry whose Name
                    ' exactly equals the trimmed text is used, and if none matches, the property
                    ' is left unchanged.
                    Dim Qualifikation As String = getDBItem(row, "Qualifikation")
                    If String.IsNullOrWhiteSpace(Qualifikation) Then
                        MA.MitarbeiterQualifikation = Datenmodel.Stammdaten.MitarbeiterQualifikation.GetElement(0)
                    Else
                        For Each S As StammdatenMaster.StammdatenElement In Datenmodel.Stammdaten.MitarbeiterQualifikation.GetList
                            If S.Name = Qualifikation.Trim Then
                                MA.MitarbeiterQualifikation = S
                                Exit For
                            End If
                        Next
                    End If

                    Dim FunktionID As Integer = getDBItem(row, "Funktion")
                    MA.MitarbeiterFunktion = Datenmodel.Stammdaten.MitarbeiterFunktion.GetElement(FunktionID)
                End If

                ' Runs for every row, not only old Access ones, so an employee never leaves here
                ' without a function unless GetElement(0) itself returns Nothing.
                If MA.MitarbeiterFunktion Is Nothing Then
                    MA.MitarbeiterFunktion = Datenmodel.Stammdaten.MitarbeiterFunktion.GetElement(0)
                End If

                ' Any deserialization error is ignored and, like a JSON null, leads to the default
                ' rights.
                If Not String.IsNullOrWhiteSpace(MA.RechteJSON) Then
                    Try
                        MA.Rechte = JsonConvert.DeserializeObject(Of UserRechte)(MA.RechteJSON)
                    Catch ex As Exception

                    End Try
                    If MA.Rechte Is Nothing Then MA.RechteErstellen()

                Else
                    ' Without JSON the defaults are created first, then narrowed from the legacy
                    ' OnlineRechte mask when it is positive.
                    MA.RechteErstellen()
                    If MA.OnlineRechte > 0 Then
                        ' Each pass i uses the three bits i*3+1, i*3+2 and i*3+3 for Neu, Edit and
                        ' Delete; bit 0 is never read here. The mask is inverted, so a set bit
                        ' removes a right. For i = 2 (Pflanzenschutz), with OnlineRechte = 129,
                        ' bit 7 is set and Neu becomes False, while bits 8 and 9 are clear and
                        ' Edit and Delete stay True. Weide and ArtenReichtum are not in the
                        ' mapping and keep their defaults.
                        For i As Integer = 0 To 8
                            Dim RG As Datenmodel.Grunddaten.Mitarbeitende.RechteGruppe = Nothing
                            Select Case i
                                Case 0
                                    RG = MA.Rechte.BuchungsRechte(Global.Datenmodel.Buchen.BuchungsBereich.Mechanisch)
                                Case 1
                                    RG = MA.Rechte.BuchungsRechte(Global.Datenmodel.Buchen.BuchungsBereich.Bestellung)
                                Case 2
                                    RG = MA.Rechte.BuchungsRechte(Global.Datenmodel.Buchen.BuchungsBereich.Pflanzenschutz)
                                Case 3
                                    RG = MA.Rechte.BuchungsRechte(Global.Datenmodel.Buchen.BuchungsBereich.Mineraldüngung)
                                Case 4
                                    RG = MA.Rechte.BuchungsRechte(Global.Datenmodel.Buchen.BuchungsBereich.Wirtschaftsdünger)
                                Case 5
                                    RG = MA.Rechte.BuchungsRechte(Global.Datenmodel.Buchen.BuchungsBereich.Wassergabe)
                                Case 6
                                    RG = MA.Rechte.BuchungsRechte(Global.Datenmodel.Buchen.BuchungsBereich.Ernte)
                                Case 7
                                    RG = MA.Rechte.BuchungsRechte(Global.Datenmodel.Buchen.BuchungsBereich.Kontrolle)
                                Case 8
                                    RG = MA.Rechte.GemuseRechte
                            End Select
                            If RG IsNot Nothing Then
                                ' A nonzero result of the And converts to True and zero to False.
                                RG.Neu = (Not MA.OnlineRechte) And (2 ^ (i * 3 + 1))
                                RG.Edit = (Not MA.OnlineRechte) And (2 ^ (i * 3 + 2))
                                RG.Delete = (Not MA.OnlineRechte) And (2 ^ (i * 3 + 3))
                            End If

                            ' These four flags read bits 27 to 30 without inversion, so here a set
                            ' bit grants the right. They give the same result on every pass.
                            MA.Rechte.PreiseErlaubt = MA.OnlineRechte And 2 ^ 27
                            MA.Rechte.PreisePflicht = MA.OnlineRechte And 2 ^ 28
                            MA.Rechte.DauerPflicht = MA.OnlineRechte And 2 ^ 29
                            MA.Rechte.Auftrag = MA.OnlineRechte And 2 ^ 30
                        Next
                    End If
                End If
            Catch ex As Exception
                ' Any error is shown in a message box with the full exception text, and the partly
                ' filled element is still returned.
                MsgBox(ex.ToString)
            End Try

            Return MA

        End Function

        ''' <summary>
        ''' Json.NET serializes this class into RechteJSON. Fields absent from older JSON keep the
        ''' initial values given here, such as True for Mitarbeiterwahl and Oekonomik.
        ''' </summary>
        Public Class UserRechte
            Property Version = "Version 1.0"
            Property PreisePflicht As Boolean = True
            Property PreiseErlaubt As Boolean = True
            Property DauerPflicht As Boolean = True
            Property Auftrag As Boolean

            Property AuftragEdit As Boolean = False
            Property AuftragDelete As Boolean = False
            Property Mitarbeiterwahl As Boolean = True
            Property Oekonomik As Boolean = True
            ''' <summary>
            ''' Keyed by booking area. RechteErstellen fills ten entries, and the legacy mapping
            ''' reads eight of them by key.
            ''' </summary>
            Property BuchungsRechte As New Dictionary(Of Buchen.BuchungsBereich, RechteGruppe)
            Property GemuseRechte As New RechteGruppe
            Property BuchungenVorlauefig As Boolean

        End Class

        ''' <summary>
        ''' One area's rights. The code fills Bereich with a two-letter label, and every right
        ''' starts as True until narrowed.
        ''' </summary>
        Public Class RechteGruppe
            Property Bereich As String
            Property Neu As Boolean = True
            Property Edit As Boolean = True
            Property Delete As Boolean = True
        End Class

    End Class

End Namespace
