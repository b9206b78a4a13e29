' View model for assigning soil samples to the fields of one harvest year. The constructor builds
' a vmProbenZO wrapper around a clone of each visible field of the current farm for that year. It
' exposes filtered and sorted collection views of samples and fields. The add, remove, bulk-assign
' and bulk-delete actions each set SpeichernAbfragen and re-rate the affected field through
' Bewerten. Choosing a culture or a sort order rewires SchlagView's filter or sort descriptions.
' Speichern gathers queries only from changed fields, runs them as one batch, then reloads.
Imports Datenmodel
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.Kulturen
Imports VB = Microsoft.VisualBasic
Namespace Boden

    Public Class vmProbenZuordnen
        Inherits Datenmodel.DatenViewMaster
        Property KulturListe As New List(Of Datenmodel.GrundDaten.Kulturen.Kultur)
        Private _AktuelleKultur As Datenmodel.GrundDaten.Kulturen.Kultur
        Private SFilter As New SchlagFilter
        ''' <summary>
        ''' Assigning a culture hands it to the shared SchlagFilter and sets SchlagView.Filter
        ''' again, which makes the view re-evaluate every field against the new culture.
        ''' </summary>
        Property AktuelleKultur As Datenmodel.GrundDaten.Kulturen.Kultur
            Get
                Return _AktuelleKultur
            End Get
            Set(ByVal value As Datenmodel.GrundDaten.Kulturen.Kultur)
                _AktuelleKultur = value
                SFilter.Kultur = value
                SchlagView.Filter = AddressOf SFilter.Filter
            End Set
        End Property

        ''' <summary>
        ''' Needs a selected sample. After the dialog is confirmed, it walks SchlagView rather than
        ''' SchlagListe, so only fields passing the current culture filter are considered.
        ''' </summary>
        Public Sub OnSammelZuordnung()

            If AktuelleProbe Is Nothing Then
                MsgBox("Keine Probe gewählt!", MsgBoxStyle.Information, "ProFlura")
            Else
                SpeichernAbfragen = True
                Dim fw As New fwpSammelzuordnung
                fw.DataContext = Me
                If fw.ShowDialog Then
                    For Each vms As vmProbenZO In SchlagView
                        ' Only fields under 1 area unit with no assignment at all qualify. A field
                        ' of 0.8 with no samples gets the current sample at weight 1; a field of
                        ' 1.0, or one that already has an assignment, is skipped.
                        If vms.Schlag.Flaeche < 1 AndAlso vms.Zuordnungen.Count = 0 Then
                            Dim z As New Datenmodel.GrundDaten.BodenuntersuchungsZuordnungen.BUZuodnung(Me.DModell.Grunddaten.ProbenZuodrnung) With {.Gewichtung = 1, .Probe = AktuelleProbe, .Schlag = vms.Schlag}
                            vms.Schlag.BodenUntersuchungsZuordnungen.Add(z)
                            Dim vmz = New vmZuodrnung With {.Zuodrnung = z}
                            ' The handler makes any later change of this assignment's weight
                            ' re-rate its field.
                            AddHandler vmz.NeueGewichtung, AddressOf vms.Bewerten
                            vms.Zuordnungen.Add(vmz)
                            vms.Bewerten()
                        End If
                    Next

                End If
            End If
        End Sub

        ''' <summary>
        ''' Used by ProbenView to hide any item that is not a BUWert, and any BUWert whose Anzeigen
        ''' is false.
        ''' </summary>
        Private Class ProbenFilter
            Public Function Filter(ByVal item As Object) As Boolean
                Dim bu = TryCast(item, Datenmodel.GrundDaten.BodenProben.BUWert)
                If bu IsNot Nothing Then
                    Return bu.Anzeigen
                Else
                    Return False
                End If
            End Function
        End Class

        ''' <summary>
        ''' A culture whose Name is Nothing acts as the "all cultures" entry and lets every field
        ''' through. Any other culture matches by reference against the field's Hauptkultur, not by
        ''' name.
        ''' </summary>
        Private Class SchlagFilter
            Public Kultur As Datenmodel.GrundDaten.Kulturen.Kultur

            Public Function Filter(ByVal item As Object) As Boolean
                Dim Schl = TryCast(item, vmProbenZO)
                If Schl Is Nothing Then Return False

                If Kultur.Name = Nothing Then
                    Return True
                Else
                    Return Schl.Schlag.Hauptkultur Is Kultur
                End If
            End Function
        End Class

        ''' <summary>
        ''' Every assignment of each listed field is flagged geloescht. Assignments without an Id
        ''' are also taken out of the list, while those with an Id stay in it, flagged. Afterwards
        ''' the field's sample list is refiltered and the field re-rated.
        ''' </summary>
        Public Sub OnSammelDelete(ByVal SL As List(Of vmProbenZO))

            SpeichernAbfragen = True
            For Each vschl As vmProbenZO In SL
                If vschl.Schlag.BodenUntersuchungsZuordnungen IsNot Nothing Then
                    Dim zc = vschl.Schlag.BodenUntersuchungsZuordnungen.Count
                    If zc > 0 Then
                        ' The loop runs backwards so that RemoveAt does not shift the indexes
                        ' still to be visited.
                        For i = zc - 1 To 0 Step -1
                            Dim zu = vschl.Schlag.BodenUntersuchungsZuordnungen(i)
                            zu.geloescht = True
                            Dim id = vschl.Schlag.BodenUntersuchungsZuordnungen(i).Id
                            If id Is Nothing Then
                                vschl.Schlag.BodenUntersuchungsZuordnungen.RemoveAt(i)
                            End If
                        Next
                    End If
                    vschl.FiltereProben()
                    vschl.Bewerten()
                End If
            Next

        End Sub

        ''' <summary>
        ''' Follows the same rule for the single selected assignment: it is removed from the field
        ''' when it has no Id and is only flagged otherwise. AktuellerSchlag and its
        ''' AktuelleZuordnung must be set.
        ''' </summary>
        Public Sub OnRemoveProbe()
            SpeichernAbfragen = True
            If AktuellerSchlag.AktuelleZuordnung.Zuodrnung.Id Is Nothing Then
                AktuellerSchlag.Schlag.BodenUntersuchungsZuordnungen.Remove(AktuellerSchlag.AktuelleZuordnung.Zuodrnung)
                AktuellerSchlag.AktuelleZuordnung.Zuodrnung.geloescht = True
            Else
                AktuellerSchlag.AktuelleZuordnung.Zuodrnung.geloescht = True
            End If
            AktuellerSchlag.Bewerten()
            AktuellerSchlag.FiltereProben()
        End Sub

        Public Sub OnAddProbe()
            OnProbeAdd(AktuelleProbe, AktuellerSchlag)
        End Sub

        Public Sub OnAddProbeDragDrop(ByVal Probe As Datenmodel.GrundDaten.BodenProben.BUWert, ByVal Schlag As vmProbenZO)
            OnProbeAdd(Probe, Schlag)
        End Sub

        ''' <summary>
        ''' Shared by the button and drag-and-drop paths. Matching is by sample Id. If a matching
        ''' assignment was deleted, it is revived and gets a fresh wrapper. If it is still active,
        ''' nothing is added and the field is only re-rated. With no match, a new assignment of
        ''' weight 1 is created. A null field does nothing beyond setting SpeichernAbfragen.
        ''' </summary>
        Private Sub OnProbeAdd(ByVal AProbe As Datenmodel.GrundDaten.BodenProben.BUWert, ByVal ASchlag As vmProbenZO)
            SpeichernAbfragen = True
            If ASchlag IsNot Nothing Then
                For Each z In ASchlag.Zuordnungen
                    If z.Zuodrnung.Probe IsNot Nothing AndAlso z.Zuodrnung.Probe.Id = AProbe.Id Then
                        If z.Zuodrnung.geloescht Then
                            z.Zuodrnung.geloescht = False
                            Dim vmz = New vmZuodrnung With {.Zuodrnung = z.Zuodrnung}
                            AddHandler vmz.NeueGewichtung, AddressOf ASchlag.Bewerten
                            ASchlag.Zuordnungen.Add(vmz)
                        End If
                        ASchlag.Bewerten()
                        Return
                    End If
                Next
                Dim zuo As New Datenmodel.GrundDaten.BodenuntersuchungsZuordnungen.BUZuodnung(Me.DModell.Grunddaten.ProbenZuodrnung) With {.Gewichtung = 1, .Probe = AProbe, .Schlag = ASchlag.Schlag}
                ASchlag.Schlag.BodenUntersuchungsZuordnungen.Add(zuo)
                Dim vmzo = New vmZuodrnung With {.Zuodrnung = zuo}
                AddHandler vmzo.NeueGewichtung, AddressOf ASchlag.Bewerten
                ASchlag.Zuordnungen.Add(vmzo)
                ASchlag.Bewerten()
            End If
        End Sub

        Property SortierListe As New List(Of Item)
        Private _AktuelleSortierung As Item
        ''' <summary>
        ''' Existing sort descriptions are cleared first, so an Id outside 0 to 3 leaves the field
        ''' view unsorted. Ids 0 to 3 sort ascending by number, name, area and main culture name.
        ''' </summary>
        Property AktuelleSortierung As Item
            Get
                Return _AktuelleSortierung
            End Get
            Set(ByVal value As Item)
                _AktuelleSortierung = value
                SchlagView.SortDescriptions.Clear()
                Select Case value.Id
                    Case 0
                        SchlagView.SortDescriptions.Add(New System.ComponentModel.SortDescription("Schlag.SchlagNr", System.ComponentModel.ListSortDirection.Ascending))
                    Case 1
                        SchlagView.SortDescriptions.Add(New System.ComponentModel.SortDescription("Schlag.Name", System.ComponentModel.ListSortDirection.Ascending))
                    Case 2
                        SchlagView.SortDescriptions.Add(New System.ComponentModel.SortDescription("Schlag.Flaeche", System.ComponentModel.ListSortDirection.Ascending))
                    Case 3
                        SchlagView.SortDescriptions.Add(New System.ComponentModel.SortDescription("Schlag.Hauptkultur.Name", System.ComponentModel.ListSortDirection.Ascending))
                End Select
            End Set
        End Property

        ''' <summary>
        ''' The view wraps the sample list's data collection directly, so filtering and sorting here
        ''' leave the underlying collection untouched.
        ''' </summary>
        Property ProbenView As New System.Windows.Data.ListCollectionView(DModell.Grunddaten.BodenProben.BodenProbenListe.DataCollection)
        Property Jahr As Integer
        Property SchlagListe As New ObjectModel.ObservableCollection(Of vmProbenZO)
        Property SchlagView As New System.Windows.Data.ListCollectionView(SchlagListe)

        Property AktuelleProbe As Datenmodel.GrundDaten.BodenProben.BUWert
        Property AktuellerSchlag As vmProbenZO

        ''' <summary>
        ''' Fields are cloned, so every edit in this screen changes copies until Speichern writes
        ''' them.
        ''' </summary>
        Sub New(ByVal Jahr As Integer)
            Me.Jahr = Jahr

            Dim pf As New ProbenFilter
            ProbenView.Filter = AddressOf pf.Filter

            For Each s In DModell.Grunddaten.Schlaege.SchlagListe.Values
                If s.Anzeigen AndAlso s.Erntejahr = Jahr AndAlso s.Betrieb Is DModell.AktuellerBetrieb Then
                    Dim vms = New vmProbenZO
                    vms.Schlag = s.Clone(Nothing)
                    For Each z In vms.Schlag.BodenUntersuchungsZuordnungen
                        Dim vmz = New vmZuodrnung With {.Zuodrnung = z}
                        vms.Zuordnungen.Add(vmz)
                        AddHandler vmz.NeueGewichtung, AddressOf vms.Bewerten
                    Next
                    vms.Bewerten()
                    SchlagListe.Add(vms)
                    ' Cleared after the wrappers are built and the field is rated, so a freshly
                    ' loaded field counts as unchanged and Speichern skips it.
                    vms.Verändert = False
                End If
            Next

            ' Applies the same field selection as above, grouped by main culture and ordered by
            ' culture name, which yields one entry per distinct culture.
            Dim Kulsl = (From s In DModell.Grunddaten.Schlaege.SchlagListe.Values
                         Where s.Anzeigen AndAlso s.Erntejahr = Jahr AndAlso s.Betrieb Is DModell.AktuellerBetrieb
                         Group s By Hauptkultur = s.Hauptkultur Into K = Group
                         Order By Hauptkultur.Name)
            ' The nameless placeholder comes first in KulturListe. Setting it through the property
            ' also installs the field filter before any other culture is chosen.
            AktuelleKultur = New Datenmodel.GrundDaten.Kulturen.Kultur(Nothing)
            KulturListe.Add(AktuelleKultur)
            For Each K In Kulsl
                KulturListe.Add(K.Hauptkultur)
            Next

            ' Going through the property applies the field-number sort right away.
            AktuelleSortierung = New Item With {.Id = 0, .Name = "Schlagnummer"}
            SortierListe.Add(AktuelleSortierung)
            SortierListe.Add(New Item With {.Id = 1, .Name = "Name"})
            SortierListe.Add(New Item With {.Id = 2, .Name = "Fläche"})
            SortierListe.Add(New Item With {.Id = 3, .Name = "Kultur"})

            ' Samples are shown newest first, with samples of the same date ordered by name.
            ProbenView.SortDescriptions.Add(New System.ComponentModel.SortDescription("Datum", System.ComponentModel.ListSortDirection.Descending))
            ProbenView.SortDescriptions.Add(New System.ComponentModel.SortDescription("Name", System.ComponentModel.ListSortDirection.Ascending))
        End Sub
        ''' <summary>
        ''' Each call creates a new control bound to this same view model.
        ''' </summary>
        Public Overrides Function GetControl() As System.Windows.Controls.UserControl
            Dim uc As New ucProbenZuordnen
            uc.DataContext = Me
            Return uc
        End Function

        ''' <summary>
        ''' Only fields marked Verändert contribute queries. All of them run in a single
        ''' DModell.Query call before the base save with its label. Close then reloads the data.
        ''' </summary>
        Public Overrides Sub Speichern()
            Dim ql As New List(Of Datenmodel.Datenbank.Query)
            For Each vs In SchlagListe
                If vs.Verändert Then
                    ql.AddRange(vs.Schlag.Speichern(False, True, Nothing))
                End If
            Next
            DModell.Query(ql, False, False)
            MyBase.Speichern("Bodenprobenzuordnung")
            Close()
        End Sub

        Public Sub Close()
            ReloadData()
        End Sub

        ''' <summary>
        ''' Counts all fields, ignoring the culture filter, that meet the same criterion as
        ''' OnSammelZuordnung. With 11 such fields it returns true; with 10 it returns false.
        ''' </summary>
        Public ReadOnly Property ShowSammelzuordnung As Boolean
            Get
                Return (From S In SchlagListe Where S.Schlag.Flaeche < 1 AndAlso S.Zuordnungen.Count = 0).Count > 10
            End Get
        End Property

    End Class

End Namespace
