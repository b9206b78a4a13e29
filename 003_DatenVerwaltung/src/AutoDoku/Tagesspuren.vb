Imports System.Windows.Controls
Imports Datenmodel
Imports Datenmodel.Buchen

Namespace AutoDoku.FT
    ''' <summary>
    ''' Shows the tracks that the tracking devices recorded on one day on the map (ucTagesspuren).
    ''' </summary>
    Public Class VmTagesspuren
        Inherits DatenViewMaster

        ''' <summary>
        ''' Created only in GetControl; until then SpurenZeichnen returns at once, so setting Datum
        ''' before the control exists only stores the value and draws nothing.
        ''' </summary>
        Private MapView As MapViewer.ucMapForm
        Private Fenster As fwpContainerWindow

        Private _Datum As Date = Today
        ''' <summary>The day shown; a change redraws the tracks.</summary>
        Public Property Datum As Date
            Get
                Return _Datum
            End Get
            Set(value As Date)
                ' The setter does not compare old and new values, so assigning the same day still
                ' raises the notification and clears and redraws every track.
                _Datum = value
                OnPropertyChanged(NameOf(Datum))
                SpurenZeichnen()
            End Set
        End Property

        Public Property AnzahlSpuren As Integer

        Public Overrides Function GetControl() As UserControl
            MapView = New MapViewer.ucMapForm
            Dim uc As New ucTagesspuren With {.DataContext = Me}
            uc.panContent.Children.Add(MapView)
            ' Draws only after MapView is assigned, because SpurenZeichnen returns early while
            ' MapView is Nothing.
            SpurenZeichnen()
            Return uc
        End Function

        Public Overrides Sub Show()
            MyBase.Show()
            Fenster = New fwpContainerWindow With {.Title = "Tagesspuren", .Owner = DModell.MainWindow}
            ' Owner is set to the new window before its content is built; ShowDialog then blocks
            ' until the window closes.
            Owner = Fenster
            Fenster.Content = GetControl()
            Fenster.ShowDialog()
        End Sub

        ''' <summary>The sequences that began on the chosen day, each with its points.</summary>
        Public Function SequenzenDesTages() As List(Of TrackingSequenzen.TrackingSequenz)
            ' Deleted sequences and those without a start are dropped, and only the date part of
            ' the start is compared, so a sequence that starts late on the chosen day and runs
            ' past midnight is listed only under its start day. Sorting by start makes the route
            ' numbers follow time.
            Return DModell.Buchungen.TrackingSequenzen.SequenzListe.Values.Where(Function(S) Not S.geloescht AndAlso S.Beginn.HasValue AndAlso S.Beginn.Value.Date = Datum.Date).OrderBy(Function(S) S.Beginn).ToList
        End Function

        Private Sub SpurenZeichnen()
            If MapView Is Nothing Then Exit Sub
            ' Removes the routes of the previously shown day before the new ones are drawn.
            MapView.ClearRouten(True)
            Dim Nummer As Integer = 0
            For Each S In SequenzenDesTages()
                ' Loads the points before PunktListe is read.
                S.readPunkte()
                Dim Punkte = S.PunktListe.OrderBy(Function(P) P.Zeitpunkt).Select(Function(P) New Punkt(P.Xpos, P.YPos)).ToList
                ' A sequence with fewer than two points gets no number, so the numbering stays
                ' gapless: sequences with 5, 1 and 4 points are drawn as routes 1 and 2, and
                ' AnzahlSpuren becomes 2.
                If Punkte.Count < 2 Then Continue For
                Nummer += 1
                ' The last argument is True only for the first route drawn.
                MapView.DrawRoute(Punkte, Nummer, System.Windows.Media.Colors.Blue, Nummer = 1)
            Next
            AnzahlSpuren = Nummer
            ' AnzahlSpuren is an auto-property without notification, so the change is announced
            ' here.
            OnPropertyChanged(NameOf(AnzahlSpuren))
        End Sub
    End Class
End Namespace

Namespace InOutPut
    ''' <summary>
    ''' Shows the last recorded position of each tracking device on the map.
    ''' </summary>
    Public Class VmAktuellePosition
        Inherits DatenViewMaster

        Public Overrides Function GetControl() As UserControl
            Dim MapView As New MapViewer.ucMapForm
            Dim uc As New ucTagesspuren With {.DataContext = Me}
            uc.panContent.Children.Add(MapView)
            ' Sequences without a device are left out; each remaining device yields at most one
            ' marker.
            For Each Gruppe In DModell.Buchungen.TrackingSequenzen.SequenzListe.Values.Where(Function(S) Not S.geloescht AndAlso S.Device IsNot Nothing).GroupBy(Function(S) S.Device)
                ' With a descending sort a Nothing start comes last, so a sequence without start
                ' is picked only when no sequence of the device has one.
                Dim Letzte = Gruppe.OrderByDescending(Function(S) S.Beginn).First
                Letzte.readPunkte()
                ' A latest sequence with no points gives no marker, and older sequences of the
                ' same device are not tried instead.
                If Letzte.PunktListe.Count = 0 Then Continue For
                Dim P = Letzte.PunktListe.OrderBy(Function(x) x.Zeitpunkt).Last
                MapView.AddMarker(New Punkt(P.Xpos, P.YPos), Gruppe.Key.Name)
            Next
            Return uc
        End Function

        Public Overrides Sub Show()
            MyBase.Show()
            Dim Fenster As New fwpContainerWindow With {.Title = "Aktuelle Position", .Owner = DModell.MainWindow}
            Owner = Fenster
            Fenster.Content = GetControl()
            Fenster.ShowDialog()
        End Sub
    End Class
End Namespace
