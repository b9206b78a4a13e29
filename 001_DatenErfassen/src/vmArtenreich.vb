' Records which species were found on a field (Schlag), split into two or three sections, and
' saves the result as a booking. EditArtenreichtum either builds a new Sammelbuchung with one
' ArtenGLDetail per section or takes the sections of an existing one. It fills each section's
' VMArten list from the master species values, ticks the stored IDs and shows fwpArtenreichtum
' bound to this object. On OK the ticked IDs go back into each ValueArray and the booking is
' saved. FarbWert narrows every section list to one species group.
Imports System.Windows.Data
Imports Datenmodel
Imports Datenmodel.Stammdaten

Public Class VmArtenreich
    Inherits ViewModelMaster

    Private Parent As SchlagBuchungen


    Sub New(p As SchlagBuchungen)
        Parent = p
    End Sub


    ''' <summary>
    ''' One section of the survey, pairing a detail record with its own species list, a filtered
    ''' view over that list and a count of ticked species.
    ''' </summary>
    Public Class VMAbschnitte
        Inherits ViewModelMaster

        Public Property ArtenDaten As Datenmodel.Buchen.ArtenGLDetail
        Public Property ArtenListe As New List(Of VMArten)
        Public Property ArtenView As New ListCollectionView(ArtenListe)

        Friend ArtFiltr As New ArtenFilter
        ''' <summary>
        ''' Wraps the master value and subscribes to its Auswerten event, so every later change of
        ''' Gewaehlt recounts ArtenZahl for this section.
        ''' </summary>
        Public Sub AddArt(art As ArtenreichtumsWerte.ArtenreichtumsWert)
            Dim A As New VMArten
            A.Art = art
            AddHandler A.Auswerten, AddressOf ArtenAuswerten
            ArtenListe.Add(A)
        End Sub
        Public Sub FilterArten()
            ArtenView.Filter = AddressOf ArtFiltr.Filter
        End Sub

        Public Property ArtenZahl As Integer

        ''' <summary>
        ''' Recounts from scratch instead of adding or subtracting, so setting Gewaehlt to the same
        ''' value twice cannot skew the total; for example, three ticked entries give 3.
        ''' </summary>
        Public Sub ArtenAuswerten()
            ArtenZahl = 0
            For Each A In ArtenListe
                If A.Gewaehlt Then
                    ArtenZahl += 1
                End If
            Next
            OnPropertyChanged("ArtenZahl")
        End Sub
    End Class

    ''' <summary>
    ''' Row of the species list. Setting Gewaehlt always raises Auswerten, even when the value is
    ''' unchanged.
    ''' </summary>
    Public Class VMArten
        Public Event Auswerten()
        Public Property Art As ArtenreichtumsWerte.ArtenreichtumsWert
        Property Gewaehlt As Boolean
            Get
                Return _Gewaehlt
            End Get
            Set(value As Boolean)
                _Gewaehlt = value
                RaiseEvent Auswerten()
            End Set
        End Property
        Private _Gewaehlt As Boolean
    End Class

    Friend Class ArtenFilter
        Public Gruppe As Integer
        ''' <summary>
        ''' Group 0 means no restriction. Any other value keeps only species whose Gruppe matches,
        ''' and items that are not VMArten are hidden.
        ''' </summary>
        Public Function Filter(item As Object) As Boolean
            Dim V As VMArten = TryCast(item, VMArten)
            If V IsNot Nothing Then
                If Gruppe = 0 Then
                    Return True
                Else
                    Return V.Art.Gruppe = Gruppe
                End If
            Else
                Return False
            End If
        End Function

    End Class

    ''' <summary>
    ''' Employee list for the dialog; its filter is replaced at the start of every EditArtenreichtum
    ''' call.
    ''' </summary>
    Public Property MitarbeiterView As New ListCollectionView(DModell.Grunddaten.Mitarbeiter.MitarbeiterListe.DataCollection)




    Public Function EditArtenreichtum(Buchung As Buchen.Sammelbuchung, Schlag As GrundDaten.Schlaege.Schlag) As Boolean

        Dim Flt As New VMBuchen.MitarbeiterFilter
        MitarbeiterView.Filter = AddressOf Flt.Filter

        ' With no existing booking a new one is built. This needs a field whose main crop category
        ' key is F; otherwise the method returns False.
        If Buchung Is Nothing Then

            If Schlag Is Nothing Then
                MsgBox("Bitte Schlag festlegen", MsgBoxStyle.Critical, "ProFlura")
                Return False
            End If
            If Schlag.Hauptkultur.Kulturgruppe.KulturKategorie.Key <> "F" Then
                MsgBox("Nur Dauergrünland", MsgBoxStyle.Critical, "ProFlura")
                Return False
            End If

            ' The assignment dated today links the new booking to the field, and the link is set
            ' in both directions.
            SBuchungsDaten = New Buchen.Sammelbuchung(DModell.Buchungen.Sammelbuchungen)
            SBuchungsDaten.Bereich = Buchen.BuchungsBereich.ArtenReichtum
            ZuordnungsDaten = New Buchen.BuchungsZuordnung(DModell.Buchungen.BuchungsZuordnungen)
            ZuordnungsDaten.Datum = Now.Date
            ZuordnungsDaten.Schlag = Schlag
            SBuchungsDaten.Zuordnungen.Add(ZuordnungsDaten)
            ZuordnungsDaten.Sammelbuchung = SBuchungsDaten
            SBuchungsDaten.BuchungsHerkunft = Buchen.Buchungsherkuenfte.Loakale

            Abschnitt1.ArtenDaten = New Buchen.ArtenGLDetail(Buchen.ArtenGLDetails.Instance(DModell))
            Abschnitt1.ArtenDaten.ValueArray = ""
            Abschnitt1.ArtenDaten.Sammelbuchung = SBuchungsDaten
            Abschnitt1.ArtenDaten.Abschnitt = 1
            SBuchungsDaten.Details.Add(Abschnitt1.ArtenDaten)
            AbschnittsListe.Add(Abschnitt1)

            Abschnitt2.ArtenDaten = New Buchen.ArtenGLDetail(Buchen.ArtenGLDetails.Instance(DModell))
            Abschnitt2.ArtenDaten.ValueArray = ""
            Abschnitt2.ArtenDaten.Sammelbuchung = SBuchungsDaten
            Abschnitt2.ArtenDaten.Abschnitt = 2
            SBuchungsDaten.Details.Add(Abschnitt2.ArtenDaten)
            AbschnittsListe.Add(Abschnitt2)


            ' A third section exists only for fields with an area of 1 or more, so 0.8 gives two
            ' sections and 1.0 gives three. Otherwise Abschnitt3 stays Nothing, which is why later
            ' code checks it.
            If Schlag.Flaeche >= 1 Then
                Abschnitt3 = New VMAbschnitte
                Abschnitt3.ArtenDaten = New Buchen.ArtenGLDetail(Buchen.ArtenGLDetails.Instance(DModell))
                Abschnitt3.ArtenDaten.ValueArray = ""
                Abschnitt3.ArtenDaten.Sammelbuchung = SBuchungsDaten
                Abschnitt3.ArtenDaten.Abschnitt = 3
                SBuchungsDaten.Details.Add(Abschnitt3.ArtenDaten)
                AbschnittsListe.Add(Abschnitt3)

            End If

            IstNeubuchung = True
        Else
            ' For an existing booking, sections are rebuilt from its details by their Abschnitt
            ' number. Details of other types or numbers are ignored, and the first assignment
            ' becomes ZuordnungsDaten.
            SBuchungsDaten = Buchung.Clone
            ZuordnungsDaten = SBuchungsDaten.Zuordnungen(0)

            For Each D In SBuchungsDaten.Details
                Dim A As Buchen.ArtenGLDetail = TryCast(D, Buchen.ArtenGLDetail)
                If A IsNot Nothing Then
                    If A.Abschnitt = 1 Then
                        Abschnitt1.ArtenDaten = A
                        AbschnittsListe.Add(Abschnitt1)
                    ElseIf A.Abschnitt = 2 Then
                        Abschnitt2.ArtenDaten = A
                        AbschnittsListe.Add(Abschnitt2)
                    ElseIf A.Abschnitt = 3 Then
                        Abschnitt3 = New VMAbschnitte
                        Abschnitt3.ArtenDaten = A
                        AbschnittsListe.Add(Abschnitt3)
                    End If
                End If
            Next
        End If


        ' Artenwerte
        Dim LandListe As New List(Of Integer) From {
            6,
            8, 16
        }
        ' If the farm's BLand is 6, 8 or 16, species with that same Land value are offered; for
        ' any other BLand, species with Land 14 are offered. Each section gets its own VMArten for
        ' the same master value, so ticks stay independent between sections.
        Dim iLand As Integer = DModell.AktuellerBetrieb.BLand

        For Each A As ArtenreichtumsWerte.ArtenreichtumsWert In DModell.Stammdaten.ArtenReichtumsWerte.MapObject.Values
            If LandListe.Contains(iLand) Then
                If A.Land = iLand Then
                    Abschnitt1.AddArt(A)
                    Abschnitt2.AddArt(A)
                    If Abschnitt3 IsNot Nothing Then Abschnitt3.AddArt(A)
                End If
            Else
                If A.Land = 14 Then
                    Abschnitt1.AddArt(A)
                    Abschnitt2.AddArt(A)
                    If Abschnitt3 IsNot Nothing Then Abschnitt3.AddArt(A)
                End If
            End If
        Next

        For Each A In AbschnittsListe
            ' Stored IDs are separated by spaces, and non-numeric pieces are skipped. Each number
            ' ticks the matching species, so "3 17" ticks IDs 3 and 17; an ID not among the
            ' offered species is dropped.
            Dim S = A.ArtenDaten.ValueArray.Split(" ")

            For Each B In S
                If IsNumeric(B) Then
                    Dim VM As VMArten = (From C In A.ArtenListe Where C.Art.Id = CDbl(B)).FirstOrDefault
                    If VM IsNot Nothing Then VM.Gewaehlt = True
                End If
            Next

            ' This explicit recount makes sure ArtenZahl is announced even when no ID was ticked
            ' and no Auswerten event fired.
            A.ArtenAuswerten()
        Next


        Dim DV As New fwpArtenreichtum
        DV.DataContext = Me
        DV.Owner = DModell.MainWindow
        ' On OK each section's ticked IDs are joined in list order and the trailing space is
        ' trimmed, so IDs 3 and 17 become "3 17". This is the same format read above; the booking
        ' is then saved.
        If DV.ShowDialog Then
            For Each A In AbschnittsListe
                Dim SB As New Text.StringBuilder
                For Each AA In A.ArtenListe
                    If AA.Gewaehlt Then
                        SB.AppendFormat("{0} ", AA.Art.Id)
                    End If
                Next
                A.ArtenDaten.ValueArray = SB.ToString.Trim
            Next


            SBuchungsDaten.Speichern(True, True)
            Return True
        Else
            Return True
        End If

    End Function

    Public Property IstNeubuchung As Boolean
    Public Property AbschnittsListe As New List(Of VMAbschnitte)

    Public Property SBuchungsDaten As Buchen.Sammelbuchung
    Public Property ZuordnungsDaten As Buchen.BuchungsZuordnung

    ''' <summary>
    ''' Sections 1 and 2 are created with the object. Section 3 is created only when a field or an
    ''' existing booking needs it.
    ''' </summary>
    Dim Abschnitt1 As New VMAbschnitte, Abschnitt2 As New VMAbschnitte
    Dim Abschnitt3 As VMAbschnitte

    ''' <summary>
    ''' Setting a group pushes it into every section's filter and reassigns each view's Filter,
    ''' which makes the views re-evaluate their items; group 0 shows all species.
    ''' </summary>
    Property FarbWert As ArtenGruppe
        Get
            Return _FarbWert
        End Get
        Set(value As ArtenGruppe)
            _FarbWert = value
            For Each A In AbschnittsListe
                A.ArtFiltr.Gruppe = value
                A.FilterArten()
            Next
            OnPropertyChanged(NameOf(FarbWert))
        End Set
    End Property
    Dim _FarbWert As ArtenGruppe
End Class
