' Filters the shared list of collective bookings for a diary view by booking area, status, age and
' employee, and shows the plots of the selected booking on a map. The constructor builds one
' AnzeigeBereich per area and wires its AuswahlWechsel event so that the key is added to or
' removed from the shared KalenderFilter. It also builds a sorted employee view with an extra
' "Alle" entry. Every change of area, status or employee, and every MapObjectChanged event,
' assigns the filter delegate to KalenderView again so that the view filters anew. OnAddSchlagView
' must create the map control before a booking is selected or a track is shown. The same file also
' holds small filter and timeline helpers for crops, allocations and plots.
Imports System.Windows.Data
Imports Datenmodel
Imports Datenmodel.Buchen
Imports Datenmodel.GrundDaten.Schlaege
Imports MapViewer

Public Class VmTagebuchansicht
    Inherits ViewModelMaster
    ''' <summary>
    ''' Holds the current filter criteria. The handlers below change it in place, and its Filter
    ''' method is the predicate of KalenderView.
    ''' </summary>
    Private KFilter As New KalenderFilter
    ''' <summary>
    ''' Declared WithEvents so that the MapObjectChanged handler below is bound to the shared
    ''' booking list.
    ''' </summary>
    Private WithEvents SBListe As Sammelbuchungen = DModell.Buchungen.Sammelbuchungen
    Public Property BereichsListe As New List(Of AnzeigeBereich)
    Public Sub New(P As SchlagBuchungen)
        Parent = P
        ' Sorts the newest bookings first by FirstDate.
        KalenderView.SortDescriptions.Add(New System.ComponentModel.SortDescription("FirstDate", System.ComponentModel.ListSortDirection.Descending))
        ' Every area listed here starts selected and enters the filter. Areas not listed, such as
        ' Kommentar, never pass KalenderFilter.
        Dim BereichsKeys As New List(Of BuchungsBereich) From {BuchungsBereich.Mechanisch, BuchungsBereich.Ernte, BuchungsBereich.Pflanzenschutz,
            BuchungsBereich.SonstigeKosten, BuchungsBereich.Wirtschaftsdünger, BuchungsBereich.Mineraldüngung, BuchungsBereich.Weide,
            BuchungsBereich.Kontrolle, BuchungsBereich.Bestellung, BuchungsBereich.Wassergabe, BuchungsBereich.ArtenReichtum,
            BuchungsBereich.NminWert
        }
        For Each BereichsKey In BereichsKeys
            CreateBereich(BereichsKey)
        Next
        Dim MitarbeiterListe As New ObjectModel.ObservableCollection(Of GrundDaten.Mitarbeitende.Mitarbeiter)
        For Each Mit As GrundDaten.Mitarbeitende.Mitarbeiter In DModell.Grunddaten.Mitarbeiter.MitarbeiterListe.Values
            MitarbeiterListe.Add(Mit)
        Next
        ' Pseudo-employee that stands for no employee restriction. The AktuellerMitarbeiter setter
        ' recognises it by its name.
        _AktuellerMitarbeiter = New GrundDaten.Mitarbeitende.Mitarbeiter(Nothing) With {.Name = "Alle"}
        MitarbeiterListe.Add(AktuellerMitarbeiter)
        MitarbeiterView = New ListCollectionView(MitarbeiterListe)
        Dim MFilter As New MitarbeiterFilter
        ' The employee list shows only employees whose Anzeigen flag is True.
        MitarbeiterView.Filter = AddressOf MFilter.Filter
        MitarbeiterView.SortDescriptions.Add(New System.ComponentModel.SortDescription("Name", System.ComponentModel.ListSortDirection.Ascending))
        ' Applies the filter once at start: all listed areas, the default Status value and no
        ' employee restriction.
        FiltereKalenderansicht()
    End Sub

    ''' <summary>
    ''' Adds the area both to the list the view shows and to the filter, which matches the area
    ''' starting out as selected.
    ''' </summary>
    Private Sub CreateBereich(key As BuchungsBereich)
        Dim Bereich As New AnzeigeBereich(key)
        AddHandler Bereich.AuswahlWechsel, AddressOf BereichWechsel
        BereichsListe.Add(Bereich)
        KFilter.BereichListe.Add(key)
    End Sub

    ''' <summary>
    ''' List.Add does not check for duplicates and Remove deletes only one occurrence, so a key
    ''' stays in the filter while any occurrence of it remains.
    ''' </summary>
    Private Sub BereichWechsel(key As BuchungsBereich, value As Boolean)
        If value Then
            KFilter.BereichListe.Add(key)
        Else
            KFilter.BereichListe.Remove(key)
        End If
        FiltereKalenderansicht()
    End Sub
    ''' <summary>
    ''' Assigns the filter again so that the diary view is re-evaluated after a booking's map object
    ''' changes.
    ''' </summary>
    Private Sub SBListe_MapObjectChanged(ID As Guid) Handles SBListe.MapObjectChanged
        FiltereKalenderansicht()
    End Sub
    Public Property Parent As SchlagBuchungen
    ''' <summary>
    ''' The view is built over the shared booking collection of the data model, so bookings added
    ''' there show up here if they pass the filter.
    ''' </summary>
    Public Property KalenderView As New ListCollectionView(DModell.Buchungen.Sammelbuchungen.SammelbuchungsListe.DataCollection)
    ''' <summary>
    ''' Assigning Filter on a ListCollectionView makes it filter again. This is how every change to
    ''' KFilter takes effect.
    ''' </summary>
    Private Sub FiltereKalenderansicht()
        KalenderView.Filter = AddressOf KFilter.Filter
    End Sub

    Private WithEvents MapView As ucMapForm
    Private _AktuelleSammelBuchung As Sammelbuchung

    Private _FirstRun As Boolean = True
    ''' <summary>
    ''' Sets the status criterion. See KalenderFilter.Filter for how the status values are compared.
    ''' </summary>
    Public Sub AnzeigeModus(Modus As BuchungsStatus)
        KFilter.Status = Modus
        FiltereKalenderansicht()
    End Sub
    ''' <summary>
    ''' Creates the map control only once. Later calls leave it in the first panel it was added to.
    ''' </summary>
    Public Sub OnAddSchlagView(Panel As Windows.Controls.Panel)
        If MapView Is Nothing Then
            MapView = New ucMapForm
            Panel.Children.Clear()
            Panel.Children.Add(MapView)
        End If
    End Sub
    ''' <summary>
    ''' The setter relies on MapView already existing. It clears the drawn routes, collects each
    ''' distinct plot of the booking's allocations (allocations on plots A, A and B give A and B),
    ''' and draws them. Nothing yields an empty list.
    ''' </summary>
    Public Property AktuelleSammelBuchung As Sammelbuchung
        Get
            Return _AktuelleSammelBuchung
        End Get
        Set(value As Sammelbuchung)
            MapView.ClearRouten(True)
            _AktuelleSammelBuchung = value
            Dim Schläge As New List(Of Schlag)
            If _AktuelleSammelBuchung IsNot Nothing Then
                For Each BZ As BuchungsZuordnung In _AktuelleSammelBuchung.Zuordnungen
                    If Not Schläge.Contains(BZ.Schlag) Then Schläge.Add(BZ.Schlag)
                Next
            End If
            MapView.AddAlleSchläge(Schläge, False, True)
        End Set
    End Property
    ''' <summary>
    ''' Grazing bookings are edited on the original object through vmWeide. All other areas pass the
    ''' result of Clone to the parent's booking editor.
    ''' </summary>
    Public Sub OnBuchungEdit()
        If _AktuelleSammelBuchung IsNot Nothing Then
            ' ArtenReichtum bookings have no editor here and are left unchanged.
            If AktuelleSammelBuchung.Bereich = BuchungsBereich.ArtenReichtum Then

            ElseIf AktuelleSammelBuchung.Bereich = BuchungsBereich.Weide Then
                Dim WeideVm As New vmWeide(Parent)
                WeideVm.EditBeweidung(AktuelleSammelBuchung, Nothing)
            Else
                Parent.Buchen.OnBuchungEdit(AktuelleSammelBuchung.Clone(Nothing), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            End If
        End If
    End Sub
    ''' <summary>
    ''' The whole collective booking is deleted only if Prüfen.Rückfrage returns True.
    ''' </summary>
    Public Sub OnBuchungDelete()
        If Prüfen.Rückfrage(Nothing) Then
            AktuelleSammelBuchung.GesammtbuchungLoeschen()
        End If
    End Sub

    Public Sub OnShowSpur()
        If _AktuelleSammelBuchung IsNot Nothing Then
            Dim Route As New List(Of Punkt)
            ' Points are sorted by Zeitpunkt so the route is drawn in the order the track was
            ' recorded.
            For Each TP As TrackingPunkt In AktuelleSammelBuchung.TrackingSequenz.PunktListe.OrderBy(Function(P) P.Zeitpunkt)
                Route.Add(New Punkt(TP.Xpos, TP.YPos))
            Next
            MapView.DrawRoute(Route, Nothing, Nothing, False, Nothing, False)
        End If
    End Sub

    Private _AktuellerMitarbeiter As GrundDaten.Mitarbeitende.Mitarbeiter
    Public Property AktuellerMitarbeiter As GrundDaten.Mitarbeitende.Mitarbeiter
        Get
            Return _AktuellerMitarbeiter
        End Get
        Set(value As GrundDaten.Mitarbeitende.Mitarbeiter)
            _AktuellerMitarbeiter = value
            ' Any employee named "Alle" clears the employee criterion, not only the pseudo-entry
            ' built in the constructor.
            If _AktuellerMitarbeiter.Name = "Alle" Then
                KFilter.Mitarbeiter = Nothing
            Else
                KFilter.Mitarbeiter = value
            End If
            FiltereKalenderansicht()
        End Set
    End Property

    Public Property MitarbeiterView As ListCollectionView
    ''' <summary>
    ''' A booking passes only if all of these hold: it is a Sammelbuchung, it is not deleted, it is
    ''' recent enough, it matches the employee when one is set, its area is selected, and it fits
    ''' the status rule.
    ''' </summary>
    Private Class KalenderFilter
        Public BereichListe As New List(Of BuchungsBereich)
        ''' <summary>
        ''' Age window in days. DateDiff counts day boundaries, so a booking whose FirstDate lies
        ''' 599 days back passes and one 600 days back does not.
        ''' </summary>
        Public Tage As Integer = 600
        Public Status As BuchungsStatus
        Public Mitarbeiter As GrundDaten.Mitarbeitende.Mitarbeiter
        Public Function Filter(item As Object) As Boolean
            Dim SB As Sammelbuchung = TryCast(item, Sammelbuchung)
            If SB IsNot Nothing AndAlso Not SB.geloescht Then
                If DateDiff(DateInterval.Day, SB.FirstDate, Now) < Tage Then
                    If Mitarbeiter IsNot Nothing Then
                        ' Employees are compared by reference.
                        If SB.Mitarbeiter IsNot Mitarbeiter Then Return False
                    End If
                    If BereichListe.Contains(SB.Bereich) Then
                        ' Alles passes every status. A value below 3 needs an exact match, so
                        ' Status 1 passes only status 1. Any other value passes every booking
                        ' whose status is above 2.
                        If Status = BuchungsStatus.Alles Then
                            Return True
                        ElseIf Status < 3 Then
                            Return SB.Status = Status
                        Else
                            Return SB.Status > 2
                        End If

                    End If
                End If
            End If
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Shows only employees whose Anzeigen flag is set.
    ''' </summary>
    Private Class MitarbeiterFilter
        Public Function Filter(item As Object) As Boolean
            Dim MIt As GrundDaten.Mitarbeitende.Mitarbeiter = TryCast(item, GrundDaten.Mitarbeitende.Mitarbeiter)
            If MIt IsNot Nothing AndAlso MIt.Anzeigen Then
                Return True
            End If
            Return False
        End Function
    End Class

    ''' <summary>
    ''' One selectable area entry. The constructor sets the field directly, so the initial selection
    ''' raises no event. The setter raises AuswahlWechsel on every assignment, even when the value
    ''' is unchanged.
    ''' </summary>
    Public Class AnzeigeBereich
        Sub New(key As BuchungsBereich)
            Bereich = key
            _Gewaehlt = True
        End Sub
        Public Event AuswahlWechsel(key As BuchungsBereich, value As Boolean)
        Public Property Bereich As BuchungsBereich
        Private _Gewaehlt As Boolean
        Public Property Gewaehlt As Boolean
            Get
                Return _Gewaehlt
            End Get
            Set(value As Boolean)
                _Gewaehlt = value
                RaiseEvent AuswahlWechsel(Bereich, value)
            End Set
        End Property
    End Class
End Class

''' <summary>
''' Wraps a crop with a show flag. Each assignment raises AusWahlWechsel with this instance first,
''' then PropertyChanged.
''' </summary>
Public Class FilterKultur
    Inherits ViewModelMaster
    Public Sub New(K As GrundDaten.Kulturen.Kultur)
        Kultur = K
    End Sub
    Public Event AusWahlWechsel(value As FilterKultur)
    Private _Anzeigen As Boolean = True
    Public Property Anzeigen As Boolean
        Get
            Return _Anzeigen
        End Get
        Set(value As Boolean)
            _Anzeigen = value
            RaiseEvent AusWahlWechsel(Me)
            OnPropertyChanged("Anzeigen")
        End Set
    End Property


    Public Property Kultur As GrundDaten.Kulturen.Kultur

End Class

Public Class FilterSatzBuchungen
    ''' <summary>
    ''' Compared by reference. While this field is Nothing, only allocations without a Satz pass.
    ''' </summary>
    Public Satz As GrundDaten.Saetze.Satz

    ''' <summary>
    ''' Passes only proposed or planned allocations that are not deleted and not grazing
    ''' bookings. An allocation without a Satz matches every Satz.
    ''' </summary>
    Public Function Filter(item As Object) As Boolean
        Dim BZ As BuchungsZuordnung = TryCast(item, BuchungsZuordnung)
        ' Both the allocation and its collective booking must be undeleted.
        If BZ IsNot Nothing AndAlso Not BZ.geloescht AndAlso Not BZ.Sammelbuchung.geloescht Then
            If BZ.Sammelbuchung.Status = Datenmodel.Buchen.BuchungsStatus.VorschlagAutodoku OrElse BZ.Sammelbuchung.Status = Datenmodel.Buchen.BuchungsStatus.Planung Then
                If BZ.Sammelbuchung.Bereich <> BuchungsBereich.Weide Then
                    Return If(BZ.Satz Is Nothing OrElse BZ.Satz Is Satz, True, False)
                End If
            End If
        End If
        Return False
    End Function
End Class

''' <summary>
''' A plot's timeline row holds one VmVirtualSatz per Satz. If the plot has none, it holds a single
''' virtual Satz built from the plot's main crop and area.
''' </summary>
Public Class TimeLineSchlag

    Inherits ViewModelMaster
    Public Sub New(Slg As Schlag, SBuchung As SchlagBuchungen)
        Schlag = Slg
        Einrichten(SBuchung, Nothing)
    End Sub
    Public Sub New(Slg As Schlag, SBuchung As SchlagBuchungen, P As VmZeitStrahl)
        Schlag = Slg
        Einrichten(SBuchung, P)

    End Sub
    Public Property Schlag As Schlag
    Public Property SatzListe As New List(Of VmVirtualSatz)
    Public Property SatzView As New ListCollectionView(SatzListe)

    Public FilterAktiv As Boolean
    ''' <summary>
    ''' Passes the request on to every virtual Satz of the plot.
    ''' </summary>
    Public Sub OnBuchungenFiltern()
        For Each vs In SatzListe
            vs.OnBuchungenFiltern()
        Next
    End Sub
    ''' <summary>
    ''' A single Sorte takes precedence over SortenListe. If SortenListe is Nothing, the comparison
    ''' yields Nothing, which counts as False, so every item passes.
    ''' </summary>
    Friend Class SatzFilter
        Public Sorte As Betriebsmittel.Sorten.Sorte
        Public SortenListe As List(Of Betriebsmittel.Sorten.Sorte)
        Public Function Filter(item As Object) As Boolean
            Dim VS As VmVirtualSatz = TryCast(item, VmVirtualSatz)
            If Sorte IsNot Nothing Then
                Return VS.Satz.Sorte Is Sorte
            Else
                If SortenListe?.Count > 0 Then
                    Return SortenListe.Contains(VS.Satz.Sorte)
                Else
                    Return True
                End If
            End If

        End Function
    End Class

    ''' <summary>
    ''' The last constructor argument is True only for the Satz built here, which is not added to
    ''' the plot's SatzListe.
    ''' </summary>
    Private Sub Einrichten(SBuchung As SchlagBuchungen, Parent As VmZeitStrahl)
        Dim HatSätze As Boolean
        If Schlag.SatzListe IsNot Nothing AndAlso Schlag.SatzListe.Count > 0 Then HatSätze = True
        Dim VS As VmVirtualSatz = Nothing
        If Not HatSätze Then
            Dim Satz As New GrundDaten.Saetze.Satz(Nothing)
            Satz.Kultur = Schlag.Hauptkultur
            Satz.Flaeche = Schlag.Flaeche
            VS = New VmVirtualSatz(Schlag, Satz, SBuchung, Parent, True)
            VS.Satz = Satz
            SatzListe.Add(VS)
        Else
            For Each Satz As GrundDaten.Saetze.Satz In Schlag.SatzListe
                VS = New VmVirtualSatz(Schlag, Satz, SBuchung, Parent, False)
                SatzListe.Add(VS)
            Next
        End If

    End Sub
    Friend SortenFilter As New SatzFilter
    ''' <summary>
    ''' The caller sets Sorte or SortenListe on SortenFilter first. Assigning the delegate then
    ''' makes the view filter again.
    ''' </summary>
    Public Sub OnSortenFiltern()
        SatzView.Filter = AddressOf SortenFilter.Filter
        FilterAktiv = True
    End Sub

End Class
