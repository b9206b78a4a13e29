' View model for one field (Schlag) in a booking screen owned by a VMBuchen. It holds the field's
' selection state, its sort rows (VmBestellungSorte) and the BuchungsZuordnung that links the
' field to the parent's Sammelbuchung. AlleGewählt, GesamtwahlEintragen, AddZuodnung, WahlPrüfung
' and Abwählen create, reuse, drop or flag that Zuordnung and update the sorts, and most of them
' then raise FlächenÄnderung and SchlagGewählt so listeners can recompute areas from EinsatzFläche
' or GewichtetFläche. Partial-area input comes through TFGewählt and TFläche and is validated
' through IDataErrorInfo into TFWertOK, which both area calculations read. The parent's Bereich
' decides what the Zusatz* properties show, and its Datum drives the waiting-period check.
Imports System.ComponentModel
Imports System.Windows.Data
Imports System.Windows.Media
Imports Datenmodel
Imports Datenmodel.Buchen
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.KulturGruppen
Imports Datenmodel.GrundDaten.Schlaege

Public Class VMSchlag
    Inherits ViewModelMaster
    Implements IDataErrorInfo



    ''' <summary>
    ''' Most members read Parent.Bereich, Parent.Daten, Parent.Datum or Parent.Detail, so the parent
    ''' must be set before Daten and the sorts are used.
    ''' </summary>
    Public Sub New(P As VMBuchen)
        Parent = P

    End Sub


    ''' <summary>
    ''' Raised with no arguments whenever the booked area may have changed. It also fires from the
    ''' IDataErrorInfo indexer, so every validation pass triggers it.
    ''' </summary>
    Public Event FlächenÄnderung()
    Public Event SchlagGewählt(Schlag As Schlag)

    Public Property Daten As Schlag
    Public Property Parent As VMBuchen

    Public Property IstNeuBuchung As Boolean = True

    ''' <summary>
    ''' Joins number, name and area, for example SchlagNr 12, Name Nord and Flaeche 3.5 give "12 |
    ''' Nord ( 3.5 )".
    ''' </summary>
    Public ReadOnly Property SchlagName() As String
        Get
            Return Daten.SchlagNr & " | " & Daten.Name & " ( " & Daten.Flaeche & " )"
        End Get
    End Property

    ''' <summary>
    ''' Filter for GeWählteView. One instance is shared through SoFilter, with KulturGruppen writing
    ''' its group list and SätzeFiltern writing its flag.
    ''' </summary>
    Public Class SortenFilter
        Public KuGruppen As List(Of KulturGruppe)
        Public Nurgewählte As Boolean
        Public Function Filter(item As Object) As Boolean
            Dim S As VmBestellungSorte = TryCast(item, VmBestellungSorte)
            If S Is Nothing Then Return False
            ' When only chosen rows are wanted, a row with a definite choice is shown exactly when
            ' it is chosen. A row whose Gewählt is Nothing falls through to the group check.
            If Nurgewählte AndAlso S.Gewählt.HasValue Then Return S.Gewählt.Value

            ' Without a group list, every row is hidden.
            If KuGruppen IsNot Nothing Then
                Return KuGruppen.Contains(S.Daten.Kultur.Kulturgruppe)
            Else
                Return False
            End If
        End Function


    End Class

    ''' <summary>
    ''' Changing its fields does not re-filter the view by itself; the view re-evaluates when
    ''' SätzeFiltern assigns the Filter predicate again.
    ''' </summary>
    Private SoFilter As New SortenFilter


    Public Property Zuordnung As BuchungsZuordnung

    Public Property Sorten As New ObjectModel.ObservableCollection(Of VmBestellungSorte)
    ''' <summary>
    ''' Property initializers run in declaration order, so this view wraps the Sorten instance that
    ''' exists at construction.
    ''' </summary>
    Public Property GeWählteView As ListCollectionView = New ListCollectionView(Sorten)


    ''' <summary>
    ''' Sorts the rows by ReihungPos and then restricts the view to chosen rows that pass the group
    ''' filter.
    ''' </summary>
    Public Sub ReihungsviewErzeugen()
        Sortieren()
        SätzeFiltern(True)

    End Sub


    Private _WZEnde As Date?

    ''' <summary>
    ''' Reads the waiting-period end straight from the field's PSInfo.
    ''' </summary>
    Public Property WartezeitEnde As Date?
        Get
            Return Daten.PSInfo.Wartezeit
        End Get
        Set(value As Date?)

        End Set
    End Property

    Public ReadOnly Property IstNmin As Boolean
        Get
            Return Parent.Bereich = BuchungsBereich.NminWert
        End Get
    End Property

    Public ReadOnly Property IstBewaesserung As Boolean
        Get
            Return Parent.Bereich = BuchungsBereich.Wassergabe
        End Get
    End Property

    ''' <summary>
    ''' Gives each booking area its own highlight colour. Any other area gets a transparent brush.
    ''' </summary>
    Public ReadOnly Property ZusatzWertFarbe As SolidColorBrush
        Get
            Select Case Parent.Bereich
                Case BuchungsBereich.Wassergabe
                    Return New SolidColorBrush(Colors.LightBlue)
                Case BuchungsBereich.NminWert
                    Return New SolidColorBrush(Colors.LightGoldenrodYellow)
                Case BuchungsBereich.Mechanisch
                    Return New SolidColorBrush(Colors.NavajoWhite)
                Case BuchungsBereich.Wirtschaftsdünger
                    Return New SolidColorBrush(Colors.Orange)
                Case Else
                    Return New SolidColorBrush(Colors.Transparent)
            End Select
        End Get
    End Property
    Public ReadOnly Property ZeigeZusatzwert As Boolean
        Get
            Select Case Parent.Bereich
                Case BuchungsBereich.Wassergabe
                    Return DModell.AktuelleSettings.ShowLetztmals AndAlso Daten.BewaesserungLetzmals.HasValue
                Case BuchungsBereich.NminWert
                    ' Nothing in this If converts to False, so a missing Nmin record hides the
                    ' value.
                    Return If(Daten.AktuellerNmin Is Nothing, Nothing, Daten.AktuellerNmin.NminWert.HasValue)
                Case BuchungsBereich.Mechanisch
                    ' When ShowLetztmals is off, the Case exits without a Return and the final
                    ' False is used. When it is on, either kind of last mechanical booking is
                    ' enough to show the value.
                    If DModell.AktuelleSettings.ShowLetztmals Then
                        Dim L As BuchungsZuordnung = Daten.LetzteMechanischeBuchung(False)
                        Dim lf As BuchungsZuordnung = Daten.LetzteMechanischeBuchung(True)
                        Return L IsNot Nothing OrElse lf IsNot Nothing
                    End If
                Case BuchungsBereich.Wirtschaftsdünger
                    ' A ban value other than zero, or a water-protection zone from 1 to 3, shows
                    ' the hint.
                    Return Daten.GuelleVerbot <> 0 OrElse (Daten.WSGZone > 0 AndAlso Daten.WSGZone < 4)
            End Select

            Return False
        End Get
    End Property

    ''' <summary>
    ''' Gives the date for the area-specific value. Wirtschaftsdünger and any other area fall
    ''' through to Nothing.
    ''' </summary>
    Public ReadOnly Property ZusatzWertDatum As Date?
        Get
            Select Case Parent.Bereich
                Case BuchungsBereich.Wassergabe
                    Return Daten.BewaesserungLetzmals
                Case BuchungsBereich.NminWert
                    Return If(Daten.AktuellerNmin Is Nothing, Nothing, New Date?(Daten.AktuellerNmin.Datum))
                Case BuchungsBereich.Mechanisch
                    Dim L As BuchungsZuordnung = Daten.LetzteMechanischeBuchung(False)
                    Return If(L Is Nothing, Nothing, New Date?(L.Datum))

            End Select

            Return Nothing

        End Get
    End Property

    ''' <summary>
    ''' Uses LetzteMechanischeBuchung(True), while ZusatzWert and ZusatzWertDatum use the False
    ''' variant.
    ''' </summary>
    Public ReadOnly Property ZusatzWertAuftrag As String
        Get
            If Parent.Bereich = BuchungsBereich.Mechanisch Then
                Dim L As BuchungsZuordnung = Daten.LetzteMechanischeBuchung(True)
                Return If(L Is Nothing, Nothing, L.Sammelbuchung.Taetigkeit?.Name)

            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Text shown next to the date; the units are appended even when the amount is missing.
    ''' </summary>
    Public ReadOnly Property ZusatzWert As String
        Get
            Select Case Parent.Bereich
                Case BuchungsBereich.Wassergabe
                    'Nicht mehr unterstützt
                    Return If(Daten.BewaseerungLetzteMenge, "") & "m³/ha"
                Case BuchungsBereich.NminWert
                    Return If(Daten.AktuellerNmin Is Nothing, Nothing, If(Daten.AktuellerNmin.NminWert, "") & "kg/ha")
                Case BuchungsBereich.Mechanisch
                    Dim L As BuchungsZuordnung = Daten.LetzteMechanischeBuchung(False)
                    Return If(L Is Nothing, Nothing, L.Sammelbuchung.Taetigkeit?.Name)
                Case BuchungsBereich.Wirtschaftsdünger
                    Dim F As String = Nothing

                    If Daten.WSGZone > 0 AndAlso Daten.WSGZone < 4 Then F = "WSG 2"
                    ' Zone 2 with a ban gives "Gülleverbot", while zone 0 with a ban gives "WSG /
                    ' Gülleverbot".
                    If Daten.GuelleVerbot <> 0 Then F = If(String.IsNullOrWhiteSpace(F), "WSG / Gülleverbot", "Gülleverbot")

                    Return F

            End Select

            Return Nothing
        End Get
    End Property

    Public ReadOnly Property ZusatzDung As Boolean
        Get
            Return Parent.Bereich = BuchungsBereich.Wirtschaftsdünger AndAlso Daten.GuelleVerbot <> 0
        End Get
    End Property

    ''' <summary>
    ''' Or and And do not short-circuit, so Parent.Bereich and Daten.DuenegeVerbot are always
    ''' evaluated.
    ''' </summary>
    Public ReadOnly Property DungVerbot As Boolean
        Get
            Return (Parent.Bereich = BuchungsBereich.Mineraldüngung Or Parent.Bereich = BuchungsBereich.Wirtschaftsdünger) And Daten.DuenegeVerbot
        End Get
    End Property


    Public Property WarteZeitAbwarten As Boolean


    ''' <summary>
    ''' A field without sorts judges the waiting period itself. Otherwise each sort row judges its
    ''' own.
    ''' </summary>
    Friend Sub WZBewerten()
        If HatKeineSorten Then
            ' The waiting period is only judged for Ernte, and only by the date part. It
            ' counts as pending only while it ends after the booking date. Example: ending on the
            ' 10th with a booking on the 10th gives False, and a booking on the 9th gives True.
            ' Nothing in this If becomes False.
            WarteZeitAbwarten = If((Parent.Bereich = BuchungsBereich.Ernte AndAlso Daten.PSInfo.Wartezeit.HasValue AndAlso Parent.Datum.HasValue), Daten.PSInfo.Wartezeit.Value.Date > Parent.Datum.Value.Date, Nothing)
            OnPropertyChanged("WarteZeitAbwarten")
        Else
            For Each S In Sorten
                S.WZBewerten()
            Next
        End If
    End Sub

    Public Sub Sortieren()
        GeWählteView.SortDescriptions.Clear()

        GeWählteView.SortDescriptions.Add(New SortDescription("ReihungPos", ListSortDirection.Ascending))

    End Sub

    ''' <summary>
    ''' Stored as Object and converted with CBool on every read.
    ''' </summary>
    Private _ZeigeSorten As Object = False

    Public Property ZeigeSorten As Boolean
        Get
            Return CBool(_ZeigeSorten)
        End Get
        Set(value As Boolean)
            _ZeigeSorten = value
            OnPropertyChanged("ZeigeSorten")
        End Set
    End Property

    Public ReadOnly Property HatKeineSorten As Boolean
        Get
            Return Sorten.Count = 0
        End Get
    End Property

    Private RPos As Integer?

    Public Property ReihenFolgePos As Integer?
        Get
            Return RPos
        End Get
        Set(value As Integer?)
            RPos = value
            OnPropertyChanged("ReihenFolgePos")
        End Set
    End Property

    Public Property BuchungID As Integer
    Public Property Multibetrieb As Boolean
    Public Property Bereich As Integer
    Public Property ADokIDs As List(Of Integer)

    ''' <summary>
    ''' Formats the fractional hours in Dauer as hours:minutes, for example 2.5 gives "2:30" and
    ''' 1.75 gives "1:45". The setter ignores the value.
    ''' </summary>
    Public Property ADokDauer As String
        Get
            If Zuordnung Is Nothing Then Return ""
            Dim Stu As Double = Math.Floor(Zuordnung.Dauer)
            ' Converting the product to Integer rounds, so the minutes come from the nearest whole
            ' number.
            Dim Min As Integer = (Zuordnung.Dauer Mod 1) * 60

            Return $"{Stu}:{Min:00}"

        End Get
        Set(value As String)
        End Set
    End Property

    Public ReadOnly Property AusAutodok As Boolean
        Get
            ' A missing Zuordnung makes the condition Nothing, which the If treats as False.
            If Zuordnung?.Sammelbuchung.AusAutodok Then Return True
            Return False

        End Get
    End Property
    Private _TFGewählt As Boolean
    Public Property TFGewählt As Boolean
        Get
            ' Forces True when the Zuordnung holds a partial area that differs from the whole
            ' field, but never forces False. A Zuordnung created for the whole field sets
            ' Teilflaeche to Flaeche, so it does not count as partial.
            If Zuordnung IsNot Nothing AndAlso Zuordnung.Teilflaeche > 0 AndAlso Not Zuordnung.Teilflaeche = Zuordnung.Schlag.Flaeche Then _TFGewählt = True
            Return _TFGewählt
        End Get
        Set(value As Boolean)
            _TFGewählt = value
            ' Clearing the choice resets validation and the stored partial area, which requires
            ' Zuordnung to be set.
            If Not _TFGewählt Then
                TFWertOK = True
                Zuordnung.Teilflaeche = 0

            End If
            OnPropertyChanged("TFGewählt")
            RaiseEvent FlächenÄnderung()

        End Set
    End Property

    Public Property TFläche As String
        Get
            ' A stored 0 or a missing Zuordnung shows as empty text, and any other value is
            ' converted to a string.
            Return If(Zuordnung IsNot Nothing AndAlso Zuordnung.Teilflaeche > 0, Zuordnung.Teilflaeche, "")
        End Get
        Set(value As String)
            ' Non-numeric input, including empty text, stores 0.
            If IsNumeric(value) Then
                Zuordnung.Teilflaeche = value
            Else
                Zuordnung.Teilflaeche = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Works out the booked area in three ways: a field without sorts, a whole-field selection with
    ''' sorts, and a selection of individual sorts. These branches read _TFGewählt directly, so the
    ''' getter's check against the Zuordnung is not applied here.
    ''' </summary>
    Public ReadOnly Property EinsatzFläche As Double
        Get
            ' AlleGewählt being Nothing counts as not chosen here, so nothing is booked.
            If HatKeineSorten Then
                If AlleGewählt Then
                    If Not _TFGewählt Then
                        Return Daten.Flaeche
                    ElseIf _TFGewählt And TFWertOK Then
                        Return If(IsNumeric(TFläche), TFläche, 0)
                    End If
                End If

            ElseIf GesamtschlagGewählt Then
                ' Compared with the branch for a field without sorts, an empty partial-area text
                ' here falls back to the whole field.
                If AlleGewählt Then
                    If Not _TFGewählt Then
                        Return Daten.Flaeche
                    ElseIf _TFGewählt And TFWertOK AndAlso IsNumeric(TFläche) Then
                        Return TFläche
                    ElseIf _TFGewählt AndAlso String.IsNullOrWhiteSpace(TFläche) Then
                        Return Daten.Flaeche

                    End If
                End If


            Else

                ' Adds each chosen sort's full area or its valid partial area, for example 3 ha
                ' whole plus 5 ha with a valid part of 2 ha gives 5. A partial area that is not
                ' valid adds nothing.
                Dim FlächeGesamt As Double = 0

                For Each S In Sorten
                    If S.Gewählt.GetValueOrDefault Then
                        If Not S.TFgewählt Then
                            FlächeGesamt += S.Daten.Flaeche
                        Else
                            If S.TFvaliaed Then FlächeGesamt += S.TFläche
                        End If
                    End If
                Next

                Return FlächeGesamt

            End If


            ' Cases not handled above return Nothing, which converts to 0.
            Return Nothing
        End Get

    End Property

    ''' <summary>
    ''' Same case split as EinsatzFläche, except that sort rows are weighted. Each row uses its
    ''' Faktor, or OffenBoden for strip spraying, for example 4 ha with OffenBoden 0.5 adds 2.
    ''' Field-level results are not weighted.
    ''' </summary>
    Public Function GewichtetFläche(IstStreifenspritzung As Boolean) As Double
        If HatKeineSorten Then
            If AlleGewählt Then
                If Not _TFGewählt Then
                    Return Daten.Flaeche
                ElseIf _TFGewählt And TFWertOK Then
                    Return If(IsNumeric(TFläche), TFläche, 0)
                End If
            End If

        ElseIf GesamtschlagGewählt Then
            If AlleGewählt Then
                If Not _TFGewählt Then
                    Return Daten.Flaeche
                ElseIf _TFGewählt And TFWertOK AndAlso IsNumeric(TFläche) Then
                    Return TFläche
                ElseIf _TFGewählt AndAlso String.IsNullOrWhiteSpace(TFläche) Then
                    Return Daten.Flaeche

                End If
            End If


        Else

            Dim FlächeGesamt As Double = 0

            For Each S In Sorten
                Dim Faktor As Double = S.Daten.Faktor
                If IstStreifenspritzung Then Faktor = S.Daten.OffenBoden
                If S.Gewählt.GetValueOrDefault Then
                    If Not S.TFgewählt Then
                        FlächeGesamt += S.Daten.Flaeche * Faktor
                    Else
                        If S.TFvaliaed Then FlächeGesamt += S.TFläche * Faktor

                    End If
                End If
            Next
            Return FlächeGesamt
        End If

        Return Nothing
    End Function

    Private _Wählbar As Boolean

    ''' <summary>
    ''' Der Schlage kann zur Buchung gewählt werden
    ''' </summary>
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
    ''' Setzt die Zuordnung und trägt den Schlag gesamt ein
    ''' </summary>
    Public Sub GesamtwahlEintragen(ZuOrdnung As BuchungsZuordnung)

        ' The Zuordnung is taken as given, with no check for an existing one.
        Me.Zuordnung = ZuOrdnung

        ' Without sorts, the AlleGewählt setter runs and raises both events itself, so they fire
        ' twice on this path.
        If HatKeineSorten Then
            'Immer gewählt 
            AlleGewählt = True
        Else

            ' Writes the backing field, so the setter's creation or removal of a Zuordnung is
            ' skipped.
            _AlleGewählt = True
            GesamtschlagGewählt = True

            For Each S In Sorten
                S.WahlOhneZuordnung()
            Next
        End If
        RaiseEvent FlächenÄnderung()
        RaiseEvent SchlagGewählt(Daten)

    End Sub

    '''<summary>Abwählen</summary>
    Public Sub Abwählen()
        ' Unlike the AlleGewählt setter, this only flags the Zuordnung as deleted, even when
        ' Insert is set, and raises no area events.
        _AlleGewählt = False
        If Zuordnung IsNot Nothing Then Zuordnung.geloescht = True

        If Sorten IsNot Nothing Then
            For Each S In Sorten
                S.Gewählt = False
            Next
        End If
        OnPropertyChanged("AlleGewählt")

    End Sub

    ''' <summary>
    ''' Three-state selection. Setting it from the indeterminate state while sorts exist selects the
    ''' whole field; True selects the visible sorts; False or Nothing deselects.
    ''' </summary>
    Public Property AlleGewählt As Boolean?
        Get
            Return _AlleGewählt
        End Get
        Set(value As Boolean?)
            ' Each sort is set to Nothing with GesamtBuchung, and a single field-level Zuordnung
            ' covers the whole area. An existing one is shown again and re-added if it is missing
            ' from the Sammelbuchung.
            If _AlleGewählt Is Nothing AndAlso Sorten.Count > 0 Then
                'Auswählen: Sorten erzeugen, Zuordnung eintragen, Nmin-Buchung auf Schlagebene (Keine sorten)
                For Each S In Sorten
                    S.Gewählt = Nothing
                    S.GesamtBuchung = True
                Next
                _AlleGewählt = True
                GesamtschlagGewählt = True

                If Zuordnung Is Nothing Then
                    Zuordnung = New BuchungsZuordnung(DModell.Buchungen.BuchungsZuordnungen) With {.Sammelbuchung = Parent.Daten, .Faktor = 1, .Schlag = Daten, .Teilflaeche = Daten.Flaeche}
                    Zuordnung.CreateNewId()

                    Parent.Daten.Zuordnungen.Add(Zuordnung)
                Else
                    Zuordnung.Anzeigen = True
                    If Not Parent.Daten.Zuordnungen.Contains(Zuordnung) Then Parent.Daten.Zuordnungen.Add(Zuordnung)
                End If


            Else

                ' A Nothing value converts to False in the If below and takes the deselect path.
                GesamtschlagGewählt = False
                _AlleGewählt = value


                If value Then
                    'Ausgewählt: Last alle Sorten wählen (Die die sichtbar sind ?) , Kummulierte Zuordnungen entfernen
                    Dim Tfl As Double = 0
                    ' Only rows that pass the current view filter are chosen, and their areas are
                    ' summed.
                    For Each S As VmBestellungSorte In GeWählteView
                        S.Gewählt = value
                        Tfl += S.Daten.Flaeche
                    Next
                    'Nur aua wählbaren Sorten (Als Alle gewählt)

                    If Not (HatKeineSorten OrElse ((Tfl = Daten.Flaeche AndAlso Not Daten.SatzListe.Count = 1) AndAlso Not IstAusListe)) Then
                        ' The field-level Zuordnung is kept only when there are no sorts, or when
                        ' the visible areas add up to the whole field, SatzListe does not hold
                        ' exactly one entry and the Zuordnung was not added through AddZuodnung.
                        ' Example: a 10 ha field with visible 4 and 6 ha rows in a two-entry
                        ' SatzListe stays True. Only 4 ha visible makes it indeterminate and drops
                        ' the Zuordnung.
                        _AlleGewählt = Nothing

                        ' A Zuordnung with Insert set is removed from the Sammelbuchung's list.
                        ' Any other is kept but flagged geloescht with Teilflaeche 0. The same
                        ' rule is used at the other two removal points.
                        If Zuordnung IsNot Nothing Then
                            If Zuordnung.Insert Then
                                Parent.Daten.Zuordnungen.Remove(Zuordnung)
                            Else
                                Zuordnung.geloescht = True
                                Zuordnung.Teilflaeche = 0
                            End If

                        End If
                    End If

                Else
                    'Abwählen: Sorten "free", Kummulierte Zuordnungen entfernen, Nmin-Buchungen Löschen
                    For Each S In Sorten
                        S.Gewählt = False
                    Next

                    If Zuordnung IsNot Nothing Then
                        If Zuordnung.Insert Then
                            Parent.Daten.Zuordnungen.Remove(Zuordnung)
                        Else
                            Zuordnung.geloescht = True
                            Zuordnung.Teilflaeche = 0
                        End If
                    End If

                End If
            End If

            ' A field without sorts books through one Zuordnung with no Teilflaeche, or re-shows
            ' the existing one. The indeterminate branch above never runs for such a field.
            If HatKeineSorten Then
                If value Then
                    'Sortenwähl: Sorten erzeugen, Zuordnung eintragen, Nmin-Buchung auf Schlagebene (Keine sorten)
                    If Zuordnung Is Nothing Then
                        Zuordnung = New BuchungsZuordnung(DModell.Buchungen.BuchungsZuordnungen) With {.Sammelbuchung = Parent.Daten, .Faktor = 1, .Schlag = Daten}
                        Zuordnung.CreateNewId()

                        Parent.Daten.Zuordnungen.Add(Zuordnung)
                    Else
                        Zuordnung.Anzeigen = True

                    End If
                Else
                    'Sortenwähl: Sorten "free", Zuordnung löchen löschen
                    If Zuordnung IsNot Nothing Then
                        If Zuordnung.Insert Then
                            Parent.Daten.Zuordnungen.Remove(Zuordnung)
                        Else
                            Zuordnung.geloescht = True
                            Zuordnung.Teilflaeche = 0
                        End If


                    End If

                End If
            End If


            ' Re-judges waiting periods after every change, then notifies the binding and
            ' listeners.
            WZBewerten()

            OnPropertyChanged("AlleGewählt")
            RaiseEvent FlächenÄnderung()
            RaiseEvent SchlagGewählt(Daten)

        End Set


    End Property

    ''' <summary>
    ''' Alle Sätze gewählt
    ''' </summary>
    Private _AlleGewählt As Boolean? = False
    ''' <summary>
    ''' True only after a whole-field selection, through the indeterminate branch or
    ''' GesamtwahlEintragen. It decides which branch of the area calculations applies.
    ''' </summary>
    Private GesamtschlagGewählt As Boolean
    ''' <summary>
    ''' Set only by AddZuodnung. It stops a later True selection with sorts from keeping the
    ''' field-level Zuordnung.
    ''' </summary>
    Private IstAusListe As Boolean

    ''' <summary>
    ''' Adopts a Zuordnung built elsewhere, gives it a new id, ties it to the parent's Sammelbuchung
    ''' and marks the field as chosen, without raising area events.
    ''' </summary>
    Public Sub AddZuodnung(ZO As BuchungsZuordnung)
        IstAusListe = True
        ZO.Sammelbuchung = Parent.Daten
        ZO.CreateNewId()
        _AlleGewählt = True
        Zuordnung = ZO
        Parent.Daten.Zuordnungen.Add(Zuordnung)

        OnPropertyChanged("AlleGewählt")

    End Sub
    ''' <summary>
    ''' Derives AlleGewählt from the sort rows. EG takes the first row's choice, and AG becomes its
    ''' opposite as soon as a later row differs, so a mix gives Nothing and all False gives False.
    ''' With all True and several rows, the value is left unchanged.
    ''' </summary>
    Public Sub WahlPrüfung(Eintragen As Boolean)
        Dim EG As Boolean
        Dim AG As Boolean
        Dim z As Integer

        For Each S As VmBestellungSorte In Sorten
            ' While the whole field is selected and Eintragen is True, True is assigned again to
            ' each row that is already chosen.
            If GesamtschlagGewählt AndAlso Eintragen = True AndAlso S.Gewählt.GetValueOrDefault Then S.Gewählt = True
            z += 1
            If z = 1 Then
                If S.Gewählt.HasValue Then EG = S.Gewählt.Value
                If S.Gewählt.HasValue Then AG = S.Gewählt.Value
            Else
                ' A row whose Gewählt is Nothing makes X Nothing, which counts as no difference.
                Dim X As Boolean? = EG = S.Gewählt
                X = Not X
                If X.GetValueOrDefault Then AG = Not EG
            End If
            ' The last chosen row in the loop sets the parent detail's Satzkultur.
            If S.Gewählt.GetValueOrDefault Then Parent.Detail.Satzkultur = S.Daten.Kultur

        Next

        ' A single chosen row is turned into a mismatch, so it yields Nothing rather than True.
        If Sorten.Count = 1 AndAlso EG AndAlso AG Then EG = False

        ' gewählt und nicht gewählt gleichzeitig welches ?

        If EG <> AG Then
            _AlleGewählt = Nothing
        Else
            If EG = False Then _AlleGewählt = EG
        End If

        ' Any per-row evaluation ends the whole-field state.
        GesamtschlagGewählt = False

        OnPropertyChanged("AlleGewählt")
        RaiseEvent FlächenÄnderung()
        RaiseEvent SchlagGewählt(Daten)

    End Sub


    ''' <summary>
    ''' Written by the validation indexer and by clearing TFGewählt, and read by both area
    ''' calculations.
    ''' </summary>
    Public Property TFWertOK As Boolean = True


    Public ReadOnly Property [Error]() As String Implements IDataErrorInfo.Error

        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' WPF queries this when validating bound properties. For the partial-area columns it stores
    ''' the WertCheck outcome in TFWertOK, using 0 and the field area among the arguments, and
    ''' returns whatever message ends up in result.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal columnName As String) As String Implements IDataErrorInfo.Item

        Get
            Dim result As String = Nothing

            Select Case columnName
                Case "TFläche", "TFGewählt"
                    If Me.TFGewählt Then
                        TFWertOK = Prüfen.WertCheck(TFläche, result, 0, False, False, Daten.Flaeche, Nothing)
                    Else
                        TFWertOK = True
                    End If
                    ' Because validation can flip TFWertOK, the area is announced again on every
                    ' query.
                    RaiseEvent FlächenÄnderung()
                    RaiseEvent SchlagGewählt(Daten)


            End Select

            Return result
        End Get
    End Property
    ''' <summary>
    ''' Setting Filter makes the view re-evaluate all rows with the shared SortenFilter.
    ''' </summary>
    Public Sub SätzeFiltern(NurGew As Boolean)
        SoFilter.Nurgewählte = NurGew
        GeWählteView.Filter = New Predicate(Of Object)(AddressOf SoFilter.Filter)

    End Sub
    ''' <summary>
    ''' Counts chosen rows that pass the current filter; a Nothing choice counts as not chosen.
    ''' </summary>
    Public Function AnzahlGewählteSätze() As Integer
        Return DirectCast(GeWählteView, IEnumerable).Cast(Of Object).Select(Function(S) CType(S, VmBestellungSorte)) _
        .Where(Function(S) If(S.Gewählt, New Boolean?(False)).GetValueOrDefault).Count
    End Function

    ''' <summary>
    ''' Reads and writes the group list inside the shared SortenFilter, so a new list takes effect
    ''' at the next SätzeFiltern.
    ''' </summary>
    Public Property KulturGruppen As List(Of KulturGruppe)
        Get
            Return SoFilter.KuGruppen
        End Get
        Set(value As List(Of KulturGruppe))
            SoFilter.KuGruppen = value
        End Set
    End Property

End Class
