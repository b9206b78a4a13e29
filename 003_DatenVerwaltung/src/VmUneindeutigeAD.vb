' Lists terminals on which a beacon machine fits more than one fixed machine combination.
' CheckKombis rebuilds UnklareKombinationen from the machines, terminals and combinations in
' DModell. It then announces HatUnklare, which is derived from the list's count. Each entry is an
' UnklareKombis that groups the terminal, the beacon machine and the combinations that remain
' ambiguous.
Imports Datenmodel
Imports Datenmodel.GrundDaten.Maschinen
Imports Datenmodel.GrundDaten.Terminals
Imports Datenmodel.GrundDaten.MaschinenKombinationen

Public Class VmUneindeutigeAD
    Inherits DatenVerwaltung.ViewModellMaster

    Public Sub New()
        UnklareKombinationen = New ObjectModel.ObservableCollection(Of UnklareKombis)


    End Sub

    Public Property UnklareKombinationen As ObjectModel.ObservableCollection(Of UnklareKombis)


#Region "Methoden"
    Public Sub CheckKombis()
        UnklareKombinationen.Clear()
        ' Only displayed machines whose Beacon is longer than 8 characters are checked; a missing
        ' Beacon makes the condition Nothing, which excludes the machine.
        Dim AllerAD As List(Of Maschine) = (From dat In DModell.Grunddaten.Maschinen.MaschinenListe.Values Where dat.Anzeigen AndAlso dat.Beacon?.Length > 8).ToList
        If AllerAD.Count = 0 Then Return
        For Each box In DModell.Grunddaten.Terminal.TerminalListe.Values
            If box.Anzeigen AndAlso box.Maschine IsNot Nothing Then
                Try
                    ' Dynamic combinations are skipped; only fixed combinations that contain the
                    ' terminal's machine are considered.
                    Dim MapälligeKombis As List(Of MaschinenKombi) = (From dat In DModell.Grunddaten.MaschinenKombinationen.MaschinenKombiListe.Values Where Not dat.IstDynamisch AndAlso dat.ContainsMaschine(box.Maschine)).ToList
                    If MapälligeKombis.Count > 0 Then
                        For Each uAD In AllerAD
                            Dim PasstAuchKombis = (From dat In MapälligeKombis Where dat.ContainsMaschine(uAD)).ToList
                            If PasstAuchKombis.Count > 1 Then

                                ' Walks backwards so RemoveAt does not shift entries still to be
                                ' visited. A combination is dropped as soon as it holds any
                                ' machine other than uAD with a non-null Beacon.
                                For ic = PasstAuchKombis.Count - 1 To 0 Step -1
                                    Dim Kombi = PasstAuchKombis(ic)
                                    For Each [ME] In Kombi.MaschinenEinsatzListe
                                        If [ME].Maschine.Beacon IsNot Nothing AndAlso [ME].Maschine IsNot uAD Then
                                            PasstAuchKombis.RemoveAt(ic)
                                            Exit For
                                        End If
                                    Next

                                Next
                                ' Two or more remaining combinations make this terminal and
                                ' machine pair ambiguous.
                                If PasstAuchKombis.Count > 1 Then
                                    Dim nKom As New UnklareKombis
                                    nKom.Box = box
                                    nKom.MaschinenListe.Add(uAD)
                                    ' Gives a 1-based running number in the order entries are
                                    ' added.
                                    nKom.Counter = UnklareKombinationen.Count + 1
                                    UnklareKombinationen.Add(nKom)
                                    For Each k In PasstAuchKombis

                                        nKom.KombiListe.Add(k)


                                    Next
                                End If

                            End If
                        Next
                    End If
                Catch ex As Exception
                    ' An error for one terminal is shown and the loop continues with the next
                    ' terminal.
                    MsgBox(ex.ToString)
                End Try
            End If
        Next
        OnPropertyChanged("HatUnklare")
    End Sub

    Public ReadOnly Property HatUnklare As Boolean
        Get
            Return UnklareKombinationen.Count > 0
        End Get
    End Property
#End Region


#Region "Sub Klassen"
    ''' <summary>
    ''' One result row: the terminal, the machine, and the combinations it cannot be told apart by.
    ''' </summary>
    Public Class UnklareKombis
        Public Property Counter As Integer
        Public Property KombiListe As New ObjectModel.ObservableCollection(Of MaschinenKombi)
        Public Property MaschinenListe As New ObjectModel.ObservableCollection(Of Maschine)
        Public Property Box As Terminal
    End Class

#End Region


End Class
