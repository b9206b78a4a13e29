' Drives a header view for one selected Schlag and an optional Satz within it, and filters a
' bookings list and a requirements list to match. Choosing a Schlag clears the Satz, passes the
' selection to both filter objects, rebuilds the parcel view and reapplies the filters. The two
' ListCollectionViews come in from outside through BuchungsView and BedarfsView, and filtering
' only takes effect once they are set. The display mode and the grouping choice are read from
' DModell.AktuelleSettings, and the mode is also written back there.
Imports System.ComponentModel
Imports Datenmodel
Imports Datenmodel.Buchen
Imports System.Windows.Data
Imports System.Windows.Media

Public Class SchlagHeader
    Inherits ViewModelMaster


    Private _Gruppieren As Boolean

    ''' <summary>
    ''' The setter regroups BuchungsView at once through Gruppierung. Bindings must use the name
    ''' Gruppiern exactly as spelled.
    ''' </summary>
    Public Property Gruppiern() As Boolean
        Get
            Return _Gruppieren

        End Get
        Set(ByVal value As Boolean)
            _Gruppieren = value
            Gruppierung()


        End Set
    End Property
    ''' <summary>
    ''' The setter saves the mode to the settings and pushes it into the booking filter and the
    ''' diary view. It then refilters, and raises HeaderColor because that value is derived from
    ''' this mode.
    ''' </summary>
    Public Property BuchungsTypenAnzeige() As BuchungsStatus
        Get
            Return DModell.AktuelleSettings.AnzeigeModus

        End Get
        Set(ByVal value As BuchungsStatus)
            DModell.AktuelleSettings.AnzeigeModus = value
            DModell.AktuelleSettings.Speichern()
            BuchungFilter.Status = value
            SchlagBuchungen.TagebuchAnsicht.AnzeigeModus(value)
            FiltereBuchungen()
            OnPropertyChanged("HeaderColor")
            OnPropertyChanged("BuchungsTypenAnzeige")
        End Set
    End Property
    ''' <summary>
    ''' Maps the current display mode to a colour; for example, Planung gives Green. Any value not
    ''' listed falls through to Yellow.
    ''' </summary>
    Public ReadOnly Property HeaderColor() As Color
        Get
            Select Case BuchungsTypenAnzeige
                Case BuchungsStatus.Alles
                    Return Colors.LightBlue
                Case BuchungsStatus.Auftrag
                    Return Colors.Blue
                Case BuchungsStatus.Gebucht
                    Return Colors.LightGoldenrodYellow
                Case BuchungsStatus.Planung
                    Return Colors.Green
                Case Else
                    Return Colors.Yellow
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Declared WithEvents so that the handlers at the end can forward change notifications from
    ''' the selected Schlag.
    ''' </summary>
    Private WithEvents _AktuellerSchlag As GrundDaten.Schlaege.Schlag
    Public Property AktuellerSchlag() As GrundDaten.Schlaege.Schlag
        Get
            Return _AktuellerSchlag
        End Get
        Set(ByVal value As GrundDaten.Schlaege.Schlag)
            _AktuellerSchlag = value
            ' The old Satz is cleared in the field and in both filters before refiltering, so a
            ' Satz from the previous Schlag cannot narrow the new lists. The backing field is set
            ' directly, so the AktuellerSatz notification is raised further down.
            _AktuellerSatz = Nothing
            BuchungFilter.Satz = Nothing
            BuchungFilter.Schlag = value

            DüBedFilter.Schlag = value
            DüBedFilter.Satz = Nothing
            If _AktuellerSchlag?.FlurstueckZuordnungen IsNot Nothing Then
                FSView = New ListCollectionView(_AktuellerSchlag.FlurstueckZuordnungen)
                ' Only parcel assignments whose Anzeigen flag is set appear in FSView.
                FSView.Filter = AddressOf FsZoFilter.Filter
                OnPropertyChanged("FSView")
            End If
            FiltereBuchungen()
            OnPropertyChanged("AktuellerSchlag")
            OnPropertyChanged("AktuellerSatz")
            OnPropertyChanged("PSInfo")
            OnPropertyChanged("DuengeInfo")
            OnPropertyChanged("ZeigeFlurStuecke")
        End Set
    End Property
    Public Class FlurstückFilter
        ''' <summary>
        ''' Rejects any item that is not a SchlagFlurstueckZuordnung, and any whose Anzeigen is
        ''' false.
        ''' </summary>
        Public Function Filter(ByVal item As Object) As Boolean
            Dim FZ = TryCast(item, GrundDaten.SchlagFlurstueckeZuOrdnungen.SchlagFlurstueckZuordnung)
            Return FZ IsNot Nothing AndAlso FZ.Anzeigen
        End Function
    End Class
    Public Property FSView As ListCollectionView
    Private WithEvents _AktuellerSatz As GrundDaten.Saetze.Satz
    Public Property AktuellerSatz() As GrundDaten.Saetze.Satz
        Get
            Return _AktuellerSatz
        End Get
        Set(ByVal value As GrundDaten.Saetze.Satz)
            _AktuellerSatz = value
            BuchungFilter.Satz = value


            DüBedFilter.Satz = value
            FiltereBuchungen()
            OnPropertyChanged("AktuellerSatz")
            OnPropertyChanged("PSInfo")
            OnPropertyChanged("DuengeInfo")


        End Set

    End Property
    ''' <summary>
    ''' Prefers the Satz's information and falls back to the Schlag's; returns Nothing when neither
    ''' is selected.
    ''' </summary>
    Public ReadOnly Property PSInfo() As GrundDaten.PSInformationen
        Get
            If AktuellerSatz Is Nothing Then
                If AktuellerSchlag Is Nothing Then Return Nothing
                Return AktuellerSchlag.PSInfo
            End If
            Return AktuellerSatz.PSInfo

        End Get
    End Property
    Public ReadOnly Property DuengeInfo() As GrundDaten.DuengeInformationen
        Get
            If AktuellerSatz Is Nothing Then
                If AktuellerSchlag Is Nothing Then Return Nothing
                Return AktuellerSchlag.DuengeInfo
            End If
            Return _AktuellerSatz.DuengeInfo
        End Get
    End Property
    Private _BuchungsView As ListCollectionView
    Private FsZoFilter As New FlurstückFilter
    ''' <summary>
    ''' Each new view gets a descending Datum sort. The stored grouping setting is then reapplied
    ''' through Gruppiern, which now has a view to group.
    ''' </summary>
    Public Property BuchungsView() As ListCollectionView
        Get
            Return _BuchungsView
        End Get
        Set(ByVal value As ListCollectionView)
            _BuchungsView = value
            If value IsNot Nothing Then
                _BuchungsView.SortDescriptions.Clear()
                _BuchungsView.SortDescriptions.Add(New SortDescription("Datum", ListSortDirection.Descending))
                Gruppiern = DModell.AktuelleSettings.AnzeigeGruppieren
            End If
            OnPropertyChanged("BuchungsView")

        End Set
    End Property

    ''' <summary>
    ''' True only when parcels are enabled in the settings and the selected Schlag has at least one
    ''' assignment.
    ''' </summary>
    Public ReadOnly Property ZeigeFlurStuecke() As Boolean
        Get
            If DModell.AktuelleSettings.FlurStueckeVerwenden Then
                If AktuellerSchlag?.FlurstueckZuordnungen IsNot Nothing Then
                    Return AktuellerSchlag.FlurstueckZuordnungen.Count > 0
                Else
                    Return False
                End If
            End If
            Return False
        End Get
    End Property
    Private _BedarfsView As ListCollectionView
    Private BuchungFilter As New BuchungsFilter
    Private DüBedFilter As New BedarfsFilter
    Public Property BedarfsView() As ListCollectionView
        Get
            Return _BedarfsView
        End Get
        Set(ByVal value As ListCollectionView)
            _BedarfsView = value
            If value IsNot Nothing Then
                _BedarfsView.SortDescriptions.Clear()
                _BedarfsView.SortDescriptions.Add(New SortDescription("Datum", ListSortDirection.Descending))
            End If
            OnPropertyChanged("BedarfsView")
        End Set
    End Property

    ''' <summary>
    ''' Holds the current Schlag, Satz and Status; AktuellerSchlag, AktuellerSatz and
    ''' BuchungsTypenAnzeige update these fields before refiltering.
    ''' </summary>
    Public Class BuchungsFilter
        Public Schlag As GrundDaten.Schlaege.Schlag
        Public Satz As GrundDaten.Saetze.Satz
        Public Status As BuchungsStatus = BuchungsStatus.Alles
        Public Function Filter(ByVal item As Object) As Boolean
            Dim B = TryCast(item, Buchen.BuchungsZuordnung)
            ' The function result starts as False. Deleted bookings, bookings whose Sammelbuchung
            ' is deleted, and every booking while no Schlag is selected are therefore excluded.
            If B IsNot Nothing AndAlso Not B.geloescht AndAlso Not B.Sammelbuchung.geloescht AndAlso Schlag IsNot Nothing Then
                If B.Schlag.Id = Schlag.Id Then
                    ' With no Satz selected, all bookings of the Schlag pass. With a Satz
                    ' selected, bookings without a Satz still pass, as do those whose Satz Id
                    ' matches.
                    If Satz Is Nothing Then
                        Filter = True
                    Else
                        If B.Satz Is Nothing Then

                            Filter = True

                        ElseIf B.Satz.Id = Satz.Id Then
                            Filter = True
                        End If
                    End If
                    If Filter Then
                        ' Status Alles passes everything that got this far. A Status below 3
                        ' requires the Sammelbuchung status to be equal to it. Any other Status
                        ' accepts every Sammelbuchung status above 2.
                        If Status <> BuchungsStatus.Alles Then
                            If Status < 3 Then
                                Filter = B.Sammelbuchung.Status = Status


                            Else
                                Filter = B.Sammelbuchung.Status > 2
                            End If
                        End If
                    End If
                End If
            End If
        End Function


    End Class
    Private Sub Gruppierung()
        ' Does nothing until a view exists. Groups are always cleared first, so switching grouping
        ' off removes the old grouping.
        If _BuchungsView Is Nothing Then Exit Sub
        _BuchungsView.GroupDescriptions.Clear()
        If _Gruppieren Then
            _BuchungsView.GroupDescriptions.Add(New PropertyGroupDescription("Sammelbuchung.Bereich"))
        End If
    End Sub
    Public Sub New(ByVal SBuchungen As SchlagBuchungen)
        SchlagBuchungen = SBuchungen
    End Sub
    ''' <summary>
    ''' Assigning the Filter property makes the view re-evaluate its items. Reassigning the same
    ''' method after the filter fields change therefore works as a refresh.
    ''' </summary>
    Private Sub FiltereBuchungen()
        If BuchungsView IsNot Nothing Then
            BuchungsView.Filter = AddressOf BuchungFilter.Filter
        End If
        FiltereBedarf()
    End Sub

    ''' <summary>
    ''' Friend, so other code in the assembly can refresh the requirements list without touching the
    ''' bookings.
    ''' </summary>
    Friend Sub FiltereBedarf()
        If BedarfsView IsNot Nothing Then
            BedarfsView.Filter = AddressOf DüBedFilter.Filter
        End If
    End Sub
    Private SchlagBuchungen As SchlagBuchungen
    Public Class BedarfsFilter
        Public Schlag As GrundDaten.Schlaege.Schlag
        Public Satz As GrundDaten.Saetze.Satz
        ''' <summary>
        ''' The result is False unless the item is a DuengeBedarf with Anzeigen set. Without a
        ''' selected Satz every such item passes; otherwise its Satz must be the same object, since
        ''' the check compares references rather than Ids.
        ''' </summary>
        Public Function Filter(ByVal Item As Object) As Boolean
            Dim b = TryCast(Item, GrundDaten.DungBedarfswerte.DuengeBedarf)
            If b IsNot Nothing AndAlso b.Anzeigen Then
                If Satz Is Nothing Then Return True
                If b.Satz Is Satz Then Return True
            End If
        End Function
    End Class
    ''' <summary>
    ''' Handles both selected objects, and only DuengeInfo is forwarded under its own name. A change
    ''' in either the Schlag or the Satz therefore refreshes the derived DuengeInfo binding.
    ''' </summary>
    Private Sub _AktuellerSchlag_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _AktuellerSatz.PropertyChanged, _AktuellerSchlag.PropertyChanged
        Select Case e.PropertyName
            Case "DuengeInfo"
                OnPropertyChanged(e.PropertyName)
        End Select
    End Sub

    ''' <summary>
    ''' An InfoChanged from either the Schlag or the Satz raises PSInfo, because that property can
    ''' come from either object.
    ''' </summary>
    Private Sub _AktuellerSchlag_InfoChanged() Handles _AktuellerSchlag.InfoChanged
        OnPropertyChanged("PSInfo")
    End Sub

    Private Sub _AktuellerSatz_InfoChanged() Handles _AktuellerSatz.InfoChanged
        OnPropertyChanged("PSInfo")
    End Sub

End Class
