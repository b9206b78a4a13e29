' Presents one Satz within a parent VMSchlag as a selectable row of a collective booking, and
' keeps its BuchungsZuordnung in step with the selection. Setting Gewählt to True creates or
' reactivates the Zuordnung in the parent booking's Zuordnungen. False or Nothing removes a
' not-yet-inserted Zuordnung, or marks a stored one as deleted. Faktor, partial area and
' water-bearing state are read and written through that Zuordnung, and fall back to values from
' Daten while none exists. Selection and partial-area changes call ParentSchlag.WahlPrüfung and
' raise SatzGewählt, while the IDataErrorInfo indexer checks the partial area against the Satz's
' area.
Imports DatenVewaltung
Imports Datenmodel
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.SpruehProgramme
Imports Datenmodel.GrundDaten.Saetze
Imports Datenmodel.Buchen
Imports Datenmodel.GrundDaten.Flächenstilllegung
Imports Datenmodel.Stammdaten
Imports Datenmodel.Stamm.Kulturen
Imports Datenmodel.GrundDaten.Feldstuecke
Imports Datenmodel.Stuff
Imports System.ComponentModel
Imports System.Windows.Data
Imports Datenmodel.Gesetzedaten


Public Class VmBestellungSorte
    Inherits ViewModelMaster
    Implements IDataErrorInfo

    ''' <summary>
    ''' Raised with Daten on every selection change, and again after validation once the partial
    ''' area has been edited.
    ''' </summary>
    Public Event SatzGewählt(Satz As Datenmodel.GrundDaten.Saetze.Satz)
    Public Property Daten As Datenmodel.GrundDaten.Saetze.Satz
    Public Property ParentSchlag As VMSchlag
    Public Property Zuordnung As BuchungsZuordnung

    Public Property WasserFührend() As Boolean
        Get
            ' Id 13, which WasserFührungText labels as permanently water-bearing, reports True
            ' whatever the Zuordnung says; otherwise the Zuordnung's flag decides, and the result
            ' is False when there is none.
            If Daten.Wasserfuehrung.Id = 13 Then Return True
            If Zuordnung IsNot Nothing Then Return Zuordnung.Wasserfuehrend
            Return False
        End Get
        Set(ByVal value As Boolean)
            ' Without a Zuordnung the value is dropped, but the change is still announced.
            If Zuordnung IsNot Nothing Then Zuordnung.Wasserfuehrend = value
            OnPropertyChanged("WasserFührend")
        End Set
    End Property

    ''' <summary>
    ''' Passes Daten.PSInfo.Wartezeit through, or Nothing when no waiting period is recorded.
    ''' </summary>
    Public Property WartezeitEnde As Date?
        Get
            If Daten.PSInfo.Wartezeit.HasValue Then
                Return Daten.PSInfo.Wartezeit
            Else
                Return Nothing
            End If
        End Get
        Set(value As Date?)
        End Set
    End Property
    Public Property WarteZeitAbwarten As Boolean

    Friend Sub WZBewerten()
        ' The waiting-period flag is only set in Ernte, and only when the waiting period ends
        ' after the booking date.
        If ParentSchlag.Parent.Bereich = BuchungsBereich.Ernte Then
            If Daten.PSInfo.Wartezeit.HasValue AndAlso ParentSchlag.Parent.Datum.HasValue _
                AndAlso Daten.PSInfo.Wartezeit > ParentSchlag.Parent.Datum Then
                WarteZeitAbwarten = True
            Else
                ' Assigning Nothing to a Boolean stores False, so the flag is cleared whenever the
                ' waiting period does not end after the booking date, or when either date is
                ' missing.
                WarteZeitAbwarten = Nothing
            End If
        Else
            WarteZeitAbwarten = Nothing
        End If
        ' Raised in every case so bindings refresh even when the value did not change.
        OnPropertyChanged("WarteZeitAbwarten")
    End Sub

    Public ReadOnly Property WasserFührungart As Integer
        Get
            Return Daten.Wasserfuehrung.Id
        End Get
    End Property
    Public Property WasserFührungSichtbar As Boolean
    Public ReadOnly Property WasserFührungEditable As Boolean
        Get
            ' The field is editable when the row is selected, visible and of kind 1, and always
            ' for kind 12; kind 13 is never editable, which matches WasserFührend forcing True for
            ' it.
            Return (Gewählt AndAlso WasserFührungSichtbar AndAlso Daten.Wasserfuehrung.Id = 1) OrElse Daten.Wasserfuehrung.Id = 12
        End Get
    End Property

    Public ReadOnly Property WasserFührungText
        Get
            ' Only ids 1, 12 and 13 have a text (occasional, periodic, permanent); any other id
            ' yields Nothing.
            Select Case Daten.Wasserfuehrung.Id
                Case 1
                    Return "gelegentlich wasserführend"
                Case 12
                    Return "periodisch wasserführend"
                Case 13
                    Return "ständig wasserführend"
            End Select
            Return Nothing
        End Get
    End Property

    Private _KulturZeigen As Boolean = False
    Public Property KulturZeigen As Boolean
        Get
            Return _KulturZeigen
        End Get
        Set(value As Boolean)
            _KulturZeigen = value
            OnPropertyChanged("KulturZeigen")
        End Set
    End Property

    Public ReadOnly Property SortenName As String
        Get
            ' KW is appended in brackets when it is not blank, so Name "X" with KW "Y" gives "X
            ' (Y)".
            If Not String.IsNullOrWhiteSpace(Daten.KW) Then
                Return Daten.Name & " (" & Daten.KW & ")"
            Else
                Return Daten.Name
            End If
        End Get
    End Property

    Private _IstHerbizid As Boolean
    Public Property IstHerbizid As Boolean
        Get
            Return _IstHerbizid
        End Get
        Set(value As Boolean)
            ' Switches the allowed Faktor input range to 0–100 percent for herbicide rows and
            ' 10–500 otherwise. Faktor is re-announced because, without a Zuordnung, its getter
            ' uses this flag to choose between HerbizidFaktor and KronenFaktor.
            _IstHerbizid = value
            If _IstHerbizid Then
                MinValue = 0
                MaxValue = 100
            Else
                MinValue = 10
                MaxValue = 500
            End If
            OnPropertyChanged("MinValue")
            OnPropertyChanged("MaxValue")
            OnPropertyChanged("Faktor")
        End Set
    End Property

    Public Property MinValue As Double = 10
    Public Property MaxValue As Double = 500

    Private _TFGewählt As Boolean
    Public Property TFgewählt As Boolean
        Get
            Return _TFGewählt
        End Get
        Set(value As Boolean)
            _TFGewählt = value
            OnPropertyChanged("TFgewählt")
            ' WahlPrüfung is called with True here and from TFläche, but with False from Gewählt.
            If ParentSchlag IsNot Nothing Then ParentSchlag.WahlPrüfung(True)
        End Set
    End Property

    Public ReadOnly Property ShowFaktor As Boolean
        Get
            ' A spray program always hides the factor; otherwise it is shown for crops with
            ' category key "O" marked Dauerkultur, or for AltId 70.
            If HatProgramm Then Return False
            If Daten.Kultur.Kulturgruppe.KulturKategorie.Key = "O" AndAlso Daten.Kultur.Dauerkultur Then
                Return True
            ElseIf Daten.Kultur.AltId = 70 Then
                Return True
            End If
            Return False
        End Get
    End Property

    Private _HatProgramm As Boolean
    Public Property HatProgramm As Boolean
        Get
            Return _HatProgramm
        End Get
        Set(value As Boolean)
            _HatProgramm = value
            OnPropertyChanged("HatProgramm")
            ' ShowFaktor and SprühPrgView depend on HatProgramm, so they are announced as well.
            OnPropertyChanged("ShowFaktor")
            OnPropertyChanged("SprühPrgView")
        End Set
    End Property

    Private _Wählbar As Boolean
    Public Property Wählbar As Boolean
        Get
            Return _Wählbar
        End Get
        Set(value As Boolean)
            _Wählbar = value
            OnPropertyChanged("Wählbar")
        End Set
    End Property

    ''' <summary>
    ''' Holds the result of the last partial-area check in the indexer; it starts True, so an
    ''' unvalidated row counts as valid.
    ''' </summary>
    Private TFWertOK As Boolean = True
    Public ReadOnly Property TFvaliaed As Boolean
        Get
            Return TFWertOK
        End Get
    End Property

    Private Verändert As Boolean
    Public Property TFläche As String
        Get
            ' Shows 0 while there is no Zuordnung; the number is converted to String for the
            ' binding.
            Return If(Zuordnung Is Nothing, 0, Zuordnung.Teilflaeche)
        End Get
        Set(value As String)
            Verändert = True
            ' Needs an existing Zuordnung and a numeric string, because CDbl throws on other text;
            ' Verändert marks the edit for the indexer.
            Zuordnung.Teilflaeche = CDbl(value)
            If ParentSchlag IsNot Nothing Then ParentSchlag.WahlPrüfung(True)
        End Set
    End Property

    Public Property Höhe As Double

    Public Sub WahlOhneZuordnung()
        ' Writes the backing field directly, so no Zuordnung is created or removed and no
        ' notification is raised.
        _Gewählt = Nothing
        Wählbar = False
    End Sub

    Private _Gewählt As Boolean?
    Private _OldValue As Boolean?
    ''' <summary>
    ''' Marks a row whose next selection change clears the selection of the other rows in the same
    ''' Schlag.
    ''' </summary>
    Friend GesamtBuchung As Boolean
    Public Property Gewählt As Boolean?
        Get
            Return _Gewählt
        End Get
        Set(value As Boolean?)
            _Gewählt = value
            ' Runs only when the previous value was Nothing. Both flags are cleared before
            ' siblings are set, so the nested Gewählt setter calls cannot re-enter this loop.
            If Not _OldValue.HasValue Then
                If GesamtBuchung Then
                    GesamtBuchung = False
                    For Each SO In ParentSchlag.Sorten
                        SO.GesamtBuchung = False
                        If SO IsNot Me Then SO.Gewählt = False
                    Next
                End If
            End If
            _OldValue = value
            If ParentSchlag IsNot Nothing Then ParentSchlag.WahlPrüfung(False)
            ' Any explicit True or False makes the row selectable again, undoing
            ' WahlOhneZuordnung.
            If value.HasValue Then Wählbar = True
            RaiseEvent SatzGewählt(Daten)
            ' A Nothing value does not count as True here, so it falls through to the ElseIf
            ' branch.
            If _Gewählt Then
                If Zuordnung Is Nothing Then
                    ' A new Zuordnung links the parent booking, this Satz and the Schlag, and gets
                    ' an id before it joins the list. Its placeholder Faktor of 1 is then replaced
                    ' by the percentage divided by 100: for example, Daten.Faktor 0.8 gives
                    ' KronenFaktor 80 and a stored Faktor of 0.8.
                    Zuordnung = New BuchungsZuordnung(DModell.Buchungen.BuchungsZuordnungen) With {.Sammelbuchung = ParentSchlag.Parent.Daten,
                            .Faktor = 1, .Satz = Daten, .Schlag = ParentSchlag.Daten}
                    Zuordnung.CreateNewId()
                    ParentSchlag.Parent.Daten.Zuordnungen.Add(Zuordnung)
                    If IstHerbizid Then
                        Zuordnung.Faktor = HerbizidFaktor / 100
                    Else
                        Zuordnung.Faktor = KronenFaktor / 100
                    End If
                Else
                    ' An existing Zuordnung is shown again and re-added if it was removed. First,
                    ' a Taetigkeit matching the Stammdaten UUID for value 43 turns the row into a
                    ' herbicide row.
                    If ParentSchlag.Parent.Daten.Taetigkeit?.Id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Stammdaten, 43, Nothing) Then IstHerbizid = True
                    Zuordnung.Anzeigen = True
                    If Not ParentSchlag.Parent.Daten.Zuordnungen.Contains(Zuordnung) Then ParentSchlag.Parent.Daten.Zuordnungen.Add(Zuordnung)
                End If
                ' Only a selected, numeric partial area smaller than the Satz's area is kept; for
                ' example, an area of 2.5 with a partial area of 3 stores 0.
                If TFgewählt AndAlso IsNumeric(TFläche) AndAlso CDbl(TFläche) < Daten.Flaeche Then
                    Zuordnung.Teilflaeche = CDbl(TFläche)
                Else
                    Zuordnung.Teilflaeche = 0
                End If
            ElseIf Not _Gewählt.HasValue Then
                If Zuordnung IsNot Nothing Then
                    ' A Zuordnung not yet inserted is simply taken out of the list; a stored one
                    ' stays, flagged as deleted and with its partial area cleared.
                    If Zuordnung.Insert Then
                        ParentSchlag.Parent.Daten.Zuordnungen.Remove(Zuordnung)
                    Else
                        Zuordnung.geloescht = True
                        Zuordnung.Teilflaeche = 0
                    End If
                End If
            Else
                If Zuordnung IsNot Nothing Then
                    If Zuordnung.Insert Then
                        ParentSchlag.Parent.Daten.Zuordnungen.Remove(Zuordnung)
                    Else
                        Zuordnung.geloescht = True
                        Zuordnung.Teilflaeche = 0
                    End If
                End If
            End If
            OnPropertyChanged("Gewählt")
            ' WasserFührungEditable depends on Gewählt, so it is refreshed while the water-bearing
            ' field is visible.
            If WasserFührungSichtbar Then OnPropertyChanged("WasserFührungEditable")
        End Set
    End Property

    Public Sub AddZuodnung(ZO As BuchungsZuordnung)
        ' Adopts a supplied Zuordnung for the parent booking with Faktor 1 and a new id. The
        ' backing field is set directly so the Gewählt setter does not build a second Zuordnung.
        ZO.Sammelbuchung = ParentSchlag.Parent.Daten
        ZO.Faktor = 1
        ZO.CreateNewId()
        _Gewählt = True
        Zuordnung = ZO
        ParentSchlag.Parent.Daten.Zuordnungen.Add(Zuordnung)
        OnPropertyChanged("Gewählt")
    End Sub

    Public Property OrgrinalFaktor As Decimal

    Public Property HerbizidFaktor As Double
        Get
            ' Daten.OffenBoden expressed as a percentage; used as the default factor for herbicide
            ' rows.
            Return Daten.OffenBoden * 100
        End Get
        Set(value As Double)

        End Set
    End Property

    Public Property KronenFaktor As Double
        Get
            ' Daten.Faktor expressed as a percentage; used as the default factor for other rows.
            Return Daten.Faktor * 100
        End Get
        Set(value As Double)

        End Set
    End Property

    Private _SPPrg As SpruehProgramm
    Public Property SprühProgramm As SpruehProgramm
        Get
            Return _SPPrg
        End Get
        Set(value As SpruehProgramm)
            _SPPrg = value
            OnPropertyChanged("SprühProgramm")
            If value IsNot Nothing Then
                ' When the parent detail is a vmPS with a current program, the factor becomes the
                ' ratio of the two water amounts in percent, rounded to one decimal: 600 against
                ' 400 gives 150.0. It is only stored when a Zuordnung exists.
                Dim PSDetail = TryCast(ParentSchlag.Parent.Detail, vmPS)
                If PSDetail IsNot Nothing AndAlso PSDetail.AktuellesSprühprogramm IsNot Nothing Then
                    Faktor = Math.Round(value.Wassermenge / PSDetail.AktuellesSprühprogramm.Wassermenge * 100, 1)
                End If
            End If
        End Set
    End Property

    Public Property SprühPrgView As ListCollectionView

    Public Property Faktor As Double
        Get
            ' The Zuordnung stores a fraction, so 0.85 is shown as 85; without a Zuordnung, the
            ' default percentage from Daten is shown.
            If Zuordnung Is Nothing Then
                If IstHerbizid Then
                    Return HerbizidFaktor
                Else
                    Return KronenFaktor
                End If
            Else
                Return Zuordnung.Faktor * 100
            End If

        End Get
        Set(value As Double)
            ' Values are divided by 100 before storing; without a Zuordnung, nothing is stored and
            ' no change is raised.
            If Zuordnung IsNot Nothing Then
                Zuordnung.Faktor = value / 100
                OnPropertyChanged("Faktor")
            End If
        End Set
    End Property

    Private _ReihungPos As Integer?
    Public Property ReihungPos As Integer?
        Get
            Return _ReihungPos
        End Get
        Set(value As Integer?)
            _ReihungPos = value
            OnPropertyChanged("ReihungPos")
        End Set
    End Property

    ReadOnly Property [Error] As String Implements IDataErrorInfo.[Error]
        Get
            ' No object-level error is reported; only the per-column indexer validates.
            Return ""
        End Get
    End Property

    Default ReadOnly Property Item(columnName As String) As String Implements IDataErrorInfo.Item
        Get
            Dim Fehler As String = Nothing
            Select Case columnName
                ' While TFgewählt is set, the partial area is checked between 0 and Daten.Flaeche
                ' and the result goes to TFWertOK. Any other column returns Nothing, meaning no
                ' error.
                Case "TFläche", "TFgewählt"
                    If TFgewählt Then
                        TFWertOK = Prüfen.WertCheck(TFläche, Fehler, 0, False, False, Daten.Flaeche, Nothing)
                    Else
                        TFWertOK = True
                    End If
                    ' After an edit, SatzGewählt is raised again so listeners see the new partial
                    ' area.
                    If Verändert Then RaiseEvent SatzGewählt(Daten)
            End Select
            Return Fehler
        End Get
    End Property

End Class
