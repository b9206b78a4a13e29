' Builds a price-entry view over the stored bookings for one selectable period. The period is
' either a calendar year or a harvest year, and both are encoded as a single integer key in
' ModusListe. Setting AktuellerModus rebuilds two lists: contractor services grouped by activity
' and crop group, and materials. Both lists are shown through sorted views in a modal window. The
' two entry handlers write the price the user picked back into every booking collected for the
' selected row and save each booking.
Imports System.Windows.Controls
Imports System.Windows.Data
Imports Datenmodel

Namespace PreisEintragen
Public Class PreiseEintragen
    Inherits DatenViewMaster

    Public Sub New()

        ' Ends up holding each distinct Erntejahr of all fields, in ascending order; grouping
        ' removes duplicates so each year is listed once.
        Dim JarList As New List(Of Int32)

        For Each S In DModell.Grunddaten.Schlaege.SchlagListe.Values.OrderBy(Function(Sch) Sch.Erntejahr).GroupBy(Function(Sch) Sch.Erntejahr, Function(Erntejahr, a) New With {Erntejahr, .Group = a})
            JarList.Add(S.Erntejahr)
        Next

        ' Walks from the current year back three years, so at most eight modes can be offered,
        ' newest first.
        For Jahr = Now.Year To Now.Year - 3 Step -1
            If JarList.Contains(Jahr) Then
                ' A calendar-year key is the plain year, which is always below 10000; the fill
                ' methods use this to tell it apart from harvest-year keys.
                ModusListe.Add(Jahr, "Kalenderjahr " & Jahr)
            End If

            If JarList.Contains(Jahr - 1) Then
                ' A harvest-year key packs both years into one number, e.g. for Jahr 24 the key is
                ' 23*10000+24 = 230024; Mod 10000 later gives back 24.
                ModusListe.Add((Jahr - 1) * 10000 + Jahr, String.Format("Erntejahr {0}/{1}", Jahr - 1, Jahr Mod 100))

                ' Only the first (most recent) harvest-year mode becomes the default. Assigning it
                ' runs both fill methods from inside the constructor. If only calendar modes
                ' exist, the lists stay empty until a mode is chosen.
                If AktuellerModus = 0 Then
                    AktuellerModus = (Jahr - 1) * 10000 + Jahr
                End If
            End If
        Next

    End Sub
    Public Overrides Function GetControl() As UserControl

        ' A new control is created on each call and bound to this instance, so the control's
        ' bindings read ModusListe, the lists and the views defined here.
        Dim Ctrl = New ucPreiseErfassen
        Ctrl.DataContext = Me
        Return Ctrl
    End Function
    Public Overrides Sub Show()
        MyBase.Show()
        ' The container window is owned by the main window and becomes this object's Owner.
        ' ShowDialog blocks until the user closes it.
        Dim Win As New fwpContainerWindow

        Win.Owner = DModell.MainWindow
        MyBase.Owner = Win
        Win.ChildContainer.Children.Add(GetControl)
        Win.Title = "Preise nacherfassen"
        Win.ShowDialog()

    End Sub


    ''' <summary>
    ''' Key is the mode code described in the constructor; the value is the display text.
    ''' </summary>
    Public Property ModusListe As New Dictionary(Of Int32, String)

    Public Property AktuellerModus As Int32
        Get
            Return _AktuellerModus
        End Get
        Set
            ' Every assignment rebuilds both lists, even when the value is unchanged.
            _AktuellerModus = Value
            ListeFüllen()
            LeistungsListeFüllen()
        End Set
    End Property
    Private _AktuellerModus As Int32

    Private Sub LeistungsListeFüllen()
        Dim ZurodnungsListe As New Dictionary(Of GrundDaten.Arbeitsgaenge.Arbeitsgang, Dictionary(Of GrundDaten.KulturGruppen.KulturGruppe, LeitungsZuordnung))
        ' Contractor bookings are identified by reference to the first machine combination flagged
        ' Dienstleister; only bookings using exactly that instance are collected.
        Dim DL = DModell.Grunddaten.MaschinenKombinationen.MaschinenKombiListe.Values.FirstOrDefault(Function(MK) MK.Dienstleister)

        If AktuellerModus > 10000 Then

            ' Harvest mode reaches bookings through the fields whose Erntejahr equals the key Mod
            ' 10000. A booking linked to several such fields is reached more than once, hence the
            ' Contains checks below.
            For Each S In DModell.Grunddaten.Schlaege.SchlagListe.Values.Where(Function(Sch) Sch.Anzeigen AndAlso Sch.Erntejahr = AktuellerModus Mod 10000)
                For Each Z In S.BuchungsZuordnungen.Values
                    If Z.Sammelbuchung.Anzeigen AndAlso Z.Sammelbuchung.MaschinenKombi Is DL Then

                        ' The crop group comes from the main crop of the booking's first assigned
                        ' field only.
                        Dim KG = Z.Sammelbuchung.Zuordnungen(0).Schlag.Hauptkultur.Kulturgruppe
                        Dim LSt = Z.Sammelbuchung.Taetigkeit

                        If Not ZurodnungsListe.ContainsKey(LSt) Then ZurodnungsListe.Add(LSt, New Dictionary(Of GrundDaten.KulturGruppen.KulturGruppe, LeitungsZuordnung))
                        Dim DLZ As LeitungsZuordnung
                        If Not ZurodnungsListe(LSt).ContainsKey(KG) Then
                            DLZ = New LeitungsZuordnung With {.Leistung = Z.Sammelbuchung.Taetigkeit, .KulturGruppe = KG}
                            ZurodnungsListe(LSt).Add(KG, DLZ)
                        Else
                            DLZ = ZurodnungsListe(LSt)(KG)
                        End If
                        If Not DLZ.Buchungen.Contains(Z.Sammelbuchung) Then DLZ.Buchungen.Add(Z.Sammelbuchung)
                    End If
                Next
            Next
        Else
            ' Calendar mode filters bookings directly by the year of their FirstDate.
            For Each B In DModell.Buchungen.Sammelbuchungen.SammelbuchungsListe.Values.Where(Function(Bu) Bu.Anzeigen AndAlso Bu.FirstDate.Year = AktuellerModus)
                If B.MaschinenKombi Is DL Then
                    Dim KG = B.Zuordnungen(0).Schlag.Hauptkultur.Kulturgruppe
                    Dim LSt = B.Taetigkeit

                    If Not ZurodnungsListe.ContainsKey(LSt) Then ZurodnungsListe.Add(LSt, New Dictionary(Of GrundDaten.KulturGruppen.KulturGruppe, LeitungsZuordnung))
                    Dim DLZ As LeitungsZuordnung
                    If Not ZurodnungsListe(LSt).ContainsKey(KG) Then
                        DLZ = New LeitungsZuordnung With {.Leistung = B.Taetigkeit, .KulturGruppe = KG}
                        ZurodnungsListe(LSt).Add(KG, DLZ)
                    Else
                        DLZ = ZurodnungsListe(LSt)(KG)
                    End If
                    If Not DLZ.Buchungen.Contains(B) Then DLZ.Buchungen.Add(B)
                End If
            Next
        End If

        ' The existing collection is cleared and refilled rather than replaced, because
        ' LeistungsView wraps this exact instance.
        LeistungListe.Clear()
        For Each LSL In ZurodnungsListe.Values
            For Each LZ In LSL.Values

                LeistungListe.Add(New vmDienstleistungPreis With {.Buchungen = LZ.Buchungen,
                                                                  .Leistung = LZ.Leistung,
                                                                  .KuturGruppe = LZ.KulturGruppe
                                  })
            Next
        Next

        ' Sort descriptions are reset on each refill so they do not pile up across mode changes.
        LeistungsView.SortDescriptions.Clear()
        LeistungsView.SortDescriptions.Add(New ComponentModel.SortDescription With {.PropertyName = "Leistung.Name", .Direction = ComponentModel.ListSortDirection.Ascending})
        LeistungsView.SortDescriptions.Add(New ComponentModel.SortDescription With {.PropertyName = "KulturGruppe.Name", .Direction = ComponentModel.ListSortDirection.Ascending})
    End Sub

    ''' <summary>
    ''' Temporary bucket that collects the bookings for one activity and crop group pair while the
    ''' list is built.
    ''' </summary>
    Public Class LeitungsZuordnung
        Public Leistung As GrundDaten.Arbeitsgaenge.Arbeitsgang
        Public Buchungen As New List(Of Buchen.Sammelbuchung)
        Public KulturGruppe As GrundDaten.KulturGruppen.KulturGruppe
    End Class

    Public Property AktuelleLeistung As vmDienstleistungPreis
    Public Property LeistungListe As New ObjectModel.ObservableCollection(Of vmDienstleistungPreis)
    ''' <summary>
    ''' Property initializers run before the constructor body, so both views already exist when the
    ''' constructor's AktuellerModus assignment fills the lists.
    ''' </summary>
    Public Property LeistungsView As New ListCollectionView(LeistungListe)

    ''' <summary>
    ''' Copies the entered price into KostenLU of every booking in the selected row, saves each one,
    ''' then lets the row re-evaluate its prices.
    ''' </summary>
    Public Sub OnLeistungspreisEintragen()
        For Each B In AktuelleLeistung.Buchungen
            B.KostenLU = AktuelleLeistung.Preis
            B.Speichern(True, True, Nothing)

        Next
        AktuelleLeistung.PreiseBewerten()

    End Sub

    Private Sub ListeFüllen()
        ' One bucket per material instance; each bucket gathers every visible booking that has a
        ' visible detail using that material.
        Dim Zurodnung As New Dictionary(Of Datenmodel.Betriebsmittel.BetriebsmittelElementMaster, MittelZuordnungen)

        If AktuellerModus > 10000 Then
            For Each S In DModell.Grunddaten.Schlaege.SchlagListe.Values.Where(Function(Sch) Sch.Anzeigen AndAlso Sch.Erntejahr = AktuellerModus Mod 10000)
                For Each Z In S.BuchungsZuordnungen.Values
                    If Z.Sammelbuchung.Anzeigen Then
                        ' Only details that are visible and carry a material count; details
                        ' without a material are skipped.
                        For Each Dtl In Z.Sammelbuchung.Details
                            If Dtl.Anzeigen AndAlso Dtl.Mittel IsNot Nothing Then
                                Dim MZ As MittelZuordnungen

                                If Zurodnung.ContainsKey(Dtl.Mittel) Then
                                    MZ = Zurodnung(Dtl.Mittel)
                                Else
                                    MZ = New MittelZuordnungen With {.Mittel = Dtl.Mittel}
                                    Zurodnung.Add(MZ.Mittel, MZ)
                                End If
                                If Not MZ.Buchungen.Contains(Z.Sammelbuchung) Then MZ.Buchungen.Add(Z.Sammelbuchung)

                            End If
                        Next
                    End If
                Next
            Next
        Else
            For Each B In DModell.Buchungen.Sammelbuchungen.SammelbuchungsListe.Values.Where(Function(Bu) Bu.Anzeigen AndAlso Bu.FirstDate.Year = AktuellerModus)
                For Each Dtl In B.Details
                    If Dtl.Anzeigen AndAlso Dtl.Mittel IsNot Nothing Then
                        Dim MZ As MittelZuordnungen

                        If Zurodnung.ContainsKey(Dtl.Mittel) Then
                            MZ = Zurodnung(Dtl.Mittel)
                        Else
                            MZ = New MittelZuordnungen With {.Mittel = Dtl.Mittel}
                            Zurodnung.Add(MZ.Mittel, MZ)
                        End If
                        If Not MZ.Buchungen.Contains(B) Then MZ.Buchungen.Add(B)

                    End If
                Next
            Next
        End If
        MittelListe.Clear()
        For Each MZ In Zurodnung.Values
            ' Materials named "[entfällt]" or of type Undefiniert are kept out of the displayed
            ' list, though they were still collected above.
            If MZ.Mittel.Name <> "[entfällt]" AndAlso MZ.Mittel.MittelTyp <> Datenmodel.MittelTypen.Undefiniert Then MittelListe.Add(New vmBetriebsmittelPreis With {.Mittel = MZ.Mittel, .Buchungen = MZ.Buchungen})
        Next


        MittelView.SortDescriptions.Clear()
        MittelView.GroupDescriptions.Clear()
        ' Sorting by MittelTyp first keeps the items of each group together for the grouping on
        ' the same property added below.
        MittelView.SortDescriptions.Add(New ComponentModel.SortDescription With {.PropertyName = "Mittel.MittelTyp", .Direction = ComponentModel.ListSortDirection.Ascending})
        MittelView.SortDescriptions.Add(New ComponentModel.SortDescription With {.PropertyName = "Mittel.Name", .Direction = ComponentModel.ListSortDirection.Ascending})
        MittelView.GroupDescriptions.Add(New PropertyGroupDescription With {.PropertyName = "Mittel.MittelTyp"})

    End Sub
    Public Property MittelListe As New ObjectModel.ObservableCollection(Of vmBetriebsmittelPreis)
    Public Property MittelView As New ListCollectionView(MittelListe)

    Public Class MittelZuordnungen
        Public Mittel As Datenmodel.Betriebsmittel.BetriebsmittelElementMaster
        Public Buchungen As New List(Of Buchen.Sammelbuchung)
    End Class
    Public Property AktuellesMittel As vmBetriebsmittelPreis

    ''' <summary>
    ''' Does nothing when no material row is selected.
    ''' </summary>
    Public Sub OnPreisEintragen()

        If AktuellesMittel IsNot Nothing Then
            For Each B In AktuellesMittel.Buchungen
                For Each Dtl In B.Details
                    ' Compares by reference, so only details pointing to the same material
                    ' instance get the new price. Other details in the same booking keep their
                    ' price.
                    If Dtl.Mittel Is AktuellesMittel.Mittel Then
                        Dtl.Preis = AktuellesMittel.Preis
                        Dtl.Speichern(True, True, Nothing)
                    End If
                Next
            Next
            AktuellesMittel.PreiseBewerten()
        End If

    End Sub


End Class
End Namespace
