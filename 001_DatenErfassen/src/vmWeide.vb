' A view model for recording a pasture booking: a Sammelbuchung with one BuchungsZuordnung, which
' carries the plot and start date, and one WeideDetail per animal entry. The constructor builds a
' plot view filtered by business, harvest year and culture group. EditBeweidung then creates or
' clones the booking, opens the fwpBeweidung dialog with this object as DataContext, and saves on
' OK. OnTierEdit and OnTierDelete change the detail list shown through TierView. ZuordnungsDaten
' must be set before the date and plot properties are read, because both delegate to it.
Imports Datenmodel
Imports System.ComponentModel
Imports Datenmodel.Buchen
Imports System.Windows.Data
Public Class vmWeide
    Inherits ViewModelMaster
    Implements IDataErrorInfo



    ''' <summary>
    ''' Holds the criteria for SchlagView. The criteria are mutable fields, so the view has to be
    ''' refreshed after they change.
    ''' </summary>
    Private Class SchlagFilter

        Public Betrieb As GrundDaten.Betriebe.Betrieb
        Public Jahr As Integer
        Public KulturGruppe As GrundDaten.KulturGruppen.KulturGruppe

        Public Function Filter(item As Object) As Boolean
            Dim tmpSchlag = TryCast(item, GrundDaten.Schlaege.Schlag)
            ' Only visible plots of the filter's business and harvest year pass. The business is
            ' compared by reference, not by value.
            If Not tmpSchlag Is Nothing AndAlso tmpSchlag.Anzeigen AndAlso tmpSchlag.Erntejahr = Jahr AndAlso tmpSchlag.Betrieb Is Betrieb Then
                'Abfrage ob Gruppe Weide-Tierart
                If KulturGruppe.ECGruppe = -999 Then
                    Return tmpSchlag.Hauptkultur.Weide
                Else
                    Return tmpSchlag.Hauptkultur.Kulturgruppe Is KulturGruppe AndAlso tmpSchlag.Hauptkultur.Weide = False
                End If
            End If
            Return False
        End Function

    End Class

    Private SFilter As New SchlagFilter
    Private Parent As SchlagBuchungen
    ''' <summary>
    ''' Pseudo group "Weiden". It is the initial selection and the first entry of
    ''' KulturGruppenListe, so the plot list starts out showing pasture plots.
    ''' </summary>
    Dim _AktuelleKulturGruppe As Object = New GrundDaten.KulturGruppen.KulturGruppe(Nothing) With {
                .Name = "Weiden",
                .ECGruppe = -999
            }

    Property AktuelleKulturgruppe As Object
        Get
            Return _AktuelleKulturGruppe
        End Get
        Set(value As Object)
            _AktuelleKulturGruppe = value

            SFilter.KulturGruppe = value
            ' The filter object is updated in place, and SchlägeFiltern reassigns the delegate so
            ' the view re-evaluates every plot.
            SchlägeFiltern()

        End Set
    End Property
    Sub New(p As SchlagBuchungen)
        Parent = p

        ' Collects the distinct culture groups of visible, non-pasture plots for the current
        ' business and year, skipping category key "X". This fills the group selector with groups
        ' that actually have plots.
        Dim tmpSchlageKulturGruppe = From K In DModell.Grunddaten.Schlaege.SchlagListe.Values Where
                                  K.Betrieb Is DModell.AktuellerBetrieb AndAlso K.Erntejahr = p.AktuellesJahr AndAlso K.Anzeigen AndAlso K.Hauptkultur.Weide = False AndAlso K.Hauptkultur.Kulturgruppe.KulturKategorie.Key <> "X" Group By Kulturgruppe = K.Hauptkultur.Kulturgruppe Into KGruppe = Group
        KulturGruppenListe.Add(_AktuelleKulturGruppe)
        For Each khk In tmpSchlageKulturGruppe
            KulturGruppenListe.Add(khk.Kulturgruppe)
        Next

        SFilter.Betrieb = DModell.AktuellerBetrieb
        SFilter.Jahr = p.AktuellesJahr
        SFilter.KulturGruppe = _AktuelleKulturGruppe

        SchlägeFiltern()

    End Sub

    Private Sub SchlägeFiltern()
        ' Assigning Filter makes the ListCollectionView refresh, even when the same delegate is
        ' assigned again.
        SchlagView.Filter = AddressOf SFilter.Filter

    End Sub

    Private WeideFilter As New WeidegangFilter

    Private Class WeidegangFilter

        ''' <summary>
        ''' Passes only WeideDetail items whose Anzeigen is set, so Tierzahl counts only displayed
        ''' entries.
        ''' </summary>
        Public Function Filter(item As Object) As Boolean
            Dim tmpDetail = TryCast(item, WeideDetail)
            If Not tmpDetail Is Nothing AndAlso tmpDetail.Anzeigen Then
                Return True
            End If
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Reads and writes through ZuordnungsDaten, so it fails if no Zuordnung has been assigned yet.
    ''' </summary>
    Property AktuellerSchlag() As GrundDaten.Schlaege.Schlag
        Get
            Return ZuordnungsDaten.Schlag
        End Get
        Set(ByVal value As GrundDaten.Schlaege.Schlag)
            ZuordnungsDaten.Schlag = value
        End Set
    End Property

    Public Property SBuchungsDaten As Sammelbuchung

    Public Property ZuordnungsDaten As BuchungsZuordnung

    Public Property KulturGruppenListe As New List(Of GrundDaten.KulturGruppen.KulturGruppe)
    Public Property SchlagView As New ListCollectionView(DModell.Grunddaten.Schlaege.SchlagListe.DataCollection)

    ''' <summary>
    ''' Validity flags are set only as a side effect when the binding engine queries Item for the
    ''' matching column.
    ''' </summary>
    Private bBeginn As Boolean
    Private bEnde As Boolean
    Private bAnzahl As Boolean
    Private bSchlag As Boolean

    Public ReadOnly Property DatenOK As Boolean
        Get
            ' All four checks must have passed for a new booking. When editing an existing
            ' booking, data is always reported as OK.
            Return If(bBeginn AndAlso bEnde AndAlso bAnzahl AndAlso bSchlag, True, False) OrElse Not IstNeubuchung
        End Get
    End Property

    Public Property AktuelleTierart As WeideDetail

    Default ReadOnly Property Item(ByVal columnName As String) As String Implements IDataErrorInfo.Item
        Get
            Dim meldung As String = ""

            ' Each queried column updates its flag and returns the message from Prüfen. Any other
            ' column returns an empty message.
            Select Case columnName

                Case "WeideBeginn"
                    bBeginn = Prüfen.WertCheck(WeideBeginn, meldung, 0)

                Case "WeideEnde"
                    bEnde = Prüfen.WertCheck(WeideEnde, meldung, 0)

                Case "AktuellerSchlag"
                    bSchlag = Prüfen.ObjektCheck(AktuellerSchlag, meldung)

                Case "Tierzahl"
                    bAnzahl = Prüfen.WertCheck(Tierzahl, meldung, 0, True)

            End Select

            ' Every validation query raises DatenOK, so bindings on it follow the latest flag
            ' state.
            OnPropertyChanged("DatenOK")

            Return meldung
        End Get
    End Property

    Public ReadOnly Property Tierzahl As Integer
        Get
            ' Counts the filtered view, not the underlying Details list.
            Return TierView.Count
        End Get
    End Property

    ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property TierView As ListCollectionView

    Public Property WeideEnde() As Date?
        Get
            ' When no end is stored but a day count exists, the end is derived inclusively from
            ' the start date. For example, a start on the 1st with WeideTage 5 gives the 5th.
            Dim f = _WeideEnde Is Nothing AndAlso WeideTage > 0
            If f AndAlso ZuordnungsDaten.Datum.Ticks > 0 Then
                _WeideEnde = DateAdd(DateInterval.Day, WeideTage.Value - 1, ZuordnungsDaten.Datum.Date)
            End If
            Return _WeideEnde
        End Get
        Set(value As Date?)
            _WeideEnde = value
            WeidedauerRechnen()
        End Set
    End Property
    Private _WeideEnde As Date?

    Public Property WeideBeginn() As Date?
        Get
            ' A zero Ticks value means "no date" and is exposed as Nothing.
            If ZuordnungsDaten.Datum.Ticks > 0 Then
                Return ZuordnungsDaten.Datum
            Else
                Return Nothing
            End If
        End Get
        Set(value As Date?)
            ZuordnungsDaten.Datum = value
            WeidedauerRechnen()
        End Set
    End Property

    Private Sub WeidedauerRechnen()
        If WeideBeginn IsNot Nothing AndAlso WeideEnde IsNot Nothing AndAlso WeideEnde >= WeideBeginn Then
            ' Counts days inclusively, so a pasture from the 1st to the 3rd gives DateDiff 2 + 1 =
            ' 3. A missing date or an end before the start clears WeideTage.
            WeideTage = DateDiff(DateInterval.Day, WeideBeginn.Value.Date, WeideEnde.Value.Date) + 1
        Else
            WeideTage = Nothing
        End If
        OnPropertyChanged("WeideTage")
    End Sub


    Public Property WeideTage As Integer?
    Public Property IstNeubuchung As Boolean

    Public Sub OnTierEdit(Neu As Boolean)
        Dim VMT As New VmWeidetier(Parent)

        If Neu Then
            VMT.WeideDaten = New WeideDetail(WeideDetails.Instance(Nothing))
            VMT.WeideDaten.Sammelbuchung = SBuchungsDaten
            VMT.IstNeubuchung = True
            VMT.WeideDaten.CreateNewId()
        Else
            ' Edits a clone, so cancelling the dialog leaves the stored entry untouched.
            VMT.WeideDaten = DirectCast(AktuelleTierart.Clone(Nothing), WeideDetail)
        End If

        Dim fwp As New fwpWeidetier
        fwp.DataContext = VMT
        Dim b = fwp.ShowDialog()
        If b.GetValueOrDefault = True Then
            ' For an edit, the original entry with the same Id is removed and the edited copy is
            ' added in its place.
            If Not VMT.IstNeubuchung Then
                SBuchungsDaten.Details.Remove(SBuchungsDaten.Details.FirstOrDefault(Function(T) T.Id = VMT.WeideDaten.Id))
            End If
            SBuchungsDaten.Details.Add(VMT.WeideDaten)
            OnPropertyChanged("Tierzahl")
        End If
    End Sub

    Public Sub OnTierDelete()

        If AktuelleTierart IsNot Nothing Then
            If Prüfen.Rückfrage(Nothing) Then
                ' Entries flagged Insert are removed from the list outright. Others are only
                ' marked geloescht and kept in Details.
                If AktuelleTierart.Insert Then
                    SBuchungsDaten.Details.Remove(AktuelleTierart)
                Else
                    AktuelleTierart.geloescht = True
                End If
                ' Reapplying the filter refreshes TierView so the changed entry is re-evaluated.
                TierfilterAnwenden()
                OnPropertyChanged("Tierzahl")
            End If
        End If
    End Sub

    ''' <summary>
    ''' bearbeitet eine Beweidungs-Erfassung
    ''' </summary>
    Public Sub EditBeweidung(Buchung As Datenmodel.Buchen.Sammelbuchung, Optional RefSchlag As GrundDaten.Schlaege.Schlag = Nothing)
        Dim MitarbeiterFilter As New VMBuchen.MitarbeiterFilter
        MitarbeiterView.Filter = AddressOf MitarbeiterFilter.Filter

        If Buchung Is Nothing Then
            SBuchungsDaten = New Datenmodel.Buchen.Sammelbuchung(DModell.Buchungen.Sammelbuchungen)
            SBuchungsDaten.Bereich = BuchungsBereich.Weide
            ' The activity is looked up through the Arbeitsgang key mapped from value 303.
            SBuchungsDaten.Taetigkeit = DModell.Grunddaten.Arbeitsgaenge.GetElement(Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.Arbeitsgang, 303, Nothing).Value)
            ' Zuordnung erzeugen
            ZuordnungsDaten = New Datenmodel.Buchen.BuchungsZuordnung(DModell.Buchungen.BuchungsZuordnungen)
            SBuchungsDaten.Zuordnungen.Add(ZuordnungsDaten)
            ZuordnungsDaten.Sammelbuchung = SBuchungsDaten

            SBuchungsDaten.BuchungsHerkunft = Buchen.Buchungsherkuenfte.Loakale
            IstNeubuchung = True
            ' A reference plot is preselected only if its main crop is a pasture.
            If RefSchlag IsNot Nothing AndAlso RefSchlag.Hauptkultur.Weide Then
                AktuellerSchlag = RefSchlag

            End If
        Else 'Bearbeitung

            ' Works on a clone, so closing the dialog without OK discards all changes.
            SBuchungsDaten = DirectCast(Buchung.Clone(Nothing), Sammelbuchung)

            ' Assumes the existing booking has at least one detail and one Zuordnung. The day
            ' count is taken from the first detail.
            WeideTage = CType(SBuchungsDaten.Details(0), WeideDetail).Tage
            ZuordnungsDaten = SBuchungsDaten.Zuordnungen(0)
        End If


        TierView = New ListCollectionView(SBuchungsDaten.Details)
        TierfilterAnwenden()
        Dim fwp As New fwpBeweidung With {
                .Owner = DModell.MainWindow,
                .DataContext = Me
            }
        ' Runs after WeideTage is loaded. The WeideEnde getter can derive the end from that count,
        ' and the count is then recalculated from both dates.
        WeidedauerRechnen()
        Dim b = fwp.ShowDialog()

        If b.GetValueOrDefault = True Then

            ' Every detail gets the same shared day count before saving.
            For Each item As BuchungsDetailElementMaster In SBuchungsDaten.Details
                Dim Detail = TryCast(item, WeideDetail)
                Detail.Tage = WeideTage
            Next

            SBuchungsDaten.Speichern(True, True, Nothing)

        End If

    End Sub

    Public Property MitarbeiterView As New ListCollectionView(DModell.Grunddaten.Mitarbeiter.MitarbeiterListe.DataCollection)
    ''' <summary>
    ''' Called after TierView is created in EditBeweidung and after deletions, so the view
    ''' re-filters its entries.
    ''' </summary>
    Private Sub TierfilterAnwenden()
        TierView.Filter = AddressOf WeideFilter.Filter
    End Sub

End Class
