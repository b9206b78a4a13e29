' Builds, for the current operation and the current calendar year, groups of fields (a use-0
' field, its second and third use and its follow-up field of next year) and lets the user choose
' which member of each group gets AutoDokAktiv. Show opens a modal container window whose content
' comes from GetControl, which first fills SchlagFolgeListe through Einrichten and sorts
' SchlagFolgeView. Speichern writes the chosen flags of changed groups back to the fields, runs
' their queries as one batch and then calls Close, which closes the window and reloads. The window
' field, the group list and the view over it are shared by these methods.
Imports Datenmodel
Imports System.Windows.Controls
Imports System.Windows.Data

Namespace AutoDoku
    Public Class VmAutoDokSchlagVW
        Inherits DatenViewMaster
        ''' <summary>
        ''' Set by Show and cleared by Close, so calling Close again only reloads the data.
        ''' </summary>
        Private fLeer As fwpContainerWindow
        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' Einrichten must run before the sort is added, because the sort acts on the groups it
        ''' puts into SchlagFolgeListe.
        ''' </summary>
        Public Overrides Function GetControl() As UserControl
            Einrichten()
            SchlagFolgeView.SortDescriptions.Add(New System.ComponentModel.SortDescription("ErsterSchlag.SchlagNr", System.ComponentModel.ListSortDirection.Ascending))
            Dim UC As New ucADAktiv
            UC.DataContext = Me
            Return UC
        End Function

        Public Overrides Sub Show()
            MyBase.Show()

            fLeer = New fwpContainerWindow()
            fLeer.Content = GetControl()
            ' The main window owns the dialog, and the dialog is handed to the base class as owner
            ' before ShowDialog blocks until the window is closed.
            fLeer.Owner = DModell.MainWindow
            MyBase.Owner = fLeer
            fLeer.ShowDialog()

        End Sub
        ''' <summary>
        ''' Only groups whose Verändert is True are written, and within a group only the members
        ''' that exist.
        ''' </summary>
        Public Overrides Sub Speichern()
            Dim Save As New List(Of Datenbank.Query)
            For Each SF In SchlagFolgeListe
                If SF.Verändert Then
                    If SF.ErsterSchlag IsNot Nothing Then
                        If (Not SF.ErsterSchlag?.AutoDokAktiv = SF.EAktiv) OrElse (SF.EAktiv AndAlso Not SF.ErsterSchlag?.AutoDokAktiv.HasValue) Then
                            SF.ErsterSchlag.AutoDokAktiv = SF.EAktiv
                        Else
                            SF.ErsterSchlag.AutoDokAktiv = SF.EAktiv
                        End If
                        ' Each member's queries are collected here rather than run, so all changes
                        ' go to DModell.Query in one call.
                        Save.AddRange(SF.ErsterSchlag.Speichern(False, True, Nothing))
                    End If
                    If SF.ZweiteNutzung IsNot Nothing Then
                        If (Not SF.ZweiteNutzung?.AutoDokAktiv = SF.ZAktiv) OrElse (SF.ZAktiv AndAlso Not SF.ZweiteNutzung?.AutoDokAktiv.HasValue) Then
                            SF.ZweiteNutzung.AutoDokAktiv = SF.ZAktiv
                        Else
                            SF.ZweiteNutzung.AutoDokAktiv = SF.ZAktiv
                        End If
                        Save.AddRange(SF.ZweiteNutzung.Speichern(False, True, Nothing))
                    End If
                    If SF.DritteNutzung IsNot Nothing Then
                        If (Not SF.DritteNutzung?.AutoDokAktiv = SF.DAktiv) OrElse (SF.DAktiv AndAlso Not SF.DritteNutzung?.AutoDokAktiv.HasValue) Then
                            SF.DritteNutzung.AutoDokAktiv = SF.DAktiv
                        Else
                            SF.DritteNutzung.AutoDokAktiv = SF.DAktiv
                        End If
                        Save.AddRange(SF.DritteNutzung.Speichern(False, True, Nothing))
                    End If
                    If SF.FolgeJahrSchlag IsNot Nothing Then
                        If (Not SF.FolgeJahrSchlag?.AutoDokAktiv = SF.FAktiv) OrElse (SF.FAktiv AndAlso Not SF.FolgeJahrSchlag?.AutoDokAktiv.HasValue) Then
                            SF.FolgeJahrSchlag.AutoDokAktiv = SF.FAktiv
                        Else
                            SF.FolgeJahrSchlag.AutoDokAktiv = SF.FAktiv
                        End If
                        Save.AddRange(SF.FolgeJahrSchlag.Speichern(False, True, Nothing))
                    End If
                End If
            Next

            ' With no changed group the list is empty but the call, the base save and Close still
            ' run.
            DModell.Query(Save, False, False)
            MyBase.Speichern("Autodok Schläge")
            Close()
        End Sub
        Public Sub Close()
            If fLeer IsNot Nothing Then
                fLeer.Close()
                fLeer = Nothing
            End If
            ' Runs whether or not a window was open.
            ReloadData()
        End Sub
        ''' <summary>
        ''' Each query below keeps only shown fields of DModell.AktuellerBetrieb, and Grp numbers
        ''' new groups in creation order: two use-0 fields become groups 1 and 2, and an unmatched
        ''' follow-up field then becomes group 3.
        ''' </summary>
        Private Sub Einrichten()
            Dim Grp As Integer

            ' When Hauptkultur is Nothing the comparison gives Nothing, which the Where treats as
            ' false, so such fields start no group here.
            Dim erstSchläge = From S In DModell.Grunddaten.Schlaege.SchlagListe.Values Where S.Anzeigen AndAlso S.Betrieb Is DModell.AktuellerBetrieb AndAlso S.Erntejahr = Now.Year AndAlso S.NutzNummer = 0 AndAlso S.Hauptkultur?.Dauerkultur = False
            For Each E In erstSchläge
                Grp += 1
                SchlagFolgeListe.Add(New VmADSchlagFolge With {.ErsterSchlag = E, .Gruppe = Grp})
            Next
            Dim schlags = From S In DModell.Grunddaten.Schlaege.SchlagListe.Values Where S.Anzeigen AndAlso S.Betrieb Is DModell.AktuellerBetrieb AndAlso S.Erntejahr = Now.Year AndAlso S.NutzNummer = 2
            For Each e In schlags
                Dim F1 As Boolean = False
                For Each SF In SchlagFolgeListe
                    ' A group without ErsterSchlag never matches, since comparing Nothing yields
                    ' Nothing and the If treats that as false.
                    If SF.ErsterSchlag?.Id = e.Vorschlag?.Id Then
                        SF.ZweiteNutzung = e
                        F1 = True
                        Exit For
                    End If
                Next
                If F1 = False Then
                    ' If there is no matching group, this takes the predecessor when it is a use-0
                    ' field of the year. The permanent-crop filter is not applied.
                    Dim neueSchlage = From S In DModell.Grunddaten.Schlaege.SchlagListe.Values Where S.Anzeigen AndAlso S.Betrieb Is DModell.AktuellerBetrieb AndAlso S.Erntejahr = Now.Year AndAlso S.NutzNummer = 0 AndAlso S Is e.Vorschlag
                    Dim neuerSchlag = neueSchlage.FirstOrDefault
                    If neuerSchlag IsNot Nothing Then
                        Grp += 1
                        SchlagFolgeListe.Add(New VmADSchlagFolge With {.ErsterSchlag = neuerSchlag, .ZweiteNutzung = e, .Gruppe = Grp})
                    Else
                        ' The second use stands alone, without ErsterSchlag and without a Gruppe
                        ' number.
                        SchlagFolgeListe.Add(New VmADSchlagFolge With {.ZweiteNutzung = e})
                    End If
                End If
            Next
            ' A third use joins the first group whose LastSchlag has the Id of its Vorschlag; a
            ' third use with no such group is not added to the list at all.
            Dim dritteSchläge = From S In DModell.Grunddaten.Schlaege.SchlagListe.Values Where S.Anzeigen AndAlso S.Betrieb Is DModell.AktuellerBetrieb AndAlso S.Erntejahr = Now.Year AndAlso S.NutzNummer = 3
            For Each D In dritteSchläge
                For Each SF In SchlagFolgeListe
                    If SF.LastSchlag.Id = D.Vorschlag?.Id Then
                        SF.DritteNutzung = D
                        Exit For
                    End If
                Next
            Next
            ' Follow-up fields are taken from the next calendar year and matched on Vornummer
            ' instead of Vorschlag.
            Dim folgeSchlage = From S In DModell.Grunddaten.Schlaege.SchlagListe.Values Where S.Anzeigen AndAlso S.Betrieb Is DModell.AktuellerBetrieb AndAlso S.Erntejahr = Now.Year + 1 AndAlso S.NutzNummer = 0 AndAlso S.Hauptkultur?.Dauerkultur = False

            For Each Fs In folgeSchlage
                Dim F1 As Boolean = False
                For Each SF In SchlagFolgeListe
                    ' Groups whose LastSchlag or its Id is Nothing are skipped.
                    If SF.LastSchlag?.Id IsNot Nothing AndAlso SF.LastSchlag.Id = Fs.Vornummer Then
                        SF.FolgeJahrSchlag = Fs
                        F1 = True
                        Exit For
                    End If
                Next
                If F1 = False Then
                    Grp += 1
                    ' An unmatched follow-up field gets its own numbered group with only
                    ' FolgeJahrSchlag set.
                    SchlagFolgeListe.Add(New VmADSchlagFolge With {.FolgeJahrSchlag = Fs, .Gruppe = Grp})
                End If
            Next

            ' The stored flags are checked in the order first, second, third use, follow-up field;
            ' the first member with AutoDokAktiv True gets its flag set and the others cleared,
            ' and a group with none gets KeineAktiv.
            For Each SF In SchlagFolgeListe
                If SF.ErsterSchlag?.AutoDokAktiv Then
                    SF.ZAktiv = False
                    SF.DAktiv = False
                    SF.FAktiv = False
                    SF.EAktiv = True
                ElseIf SF.ZweiteNutzung?.AutoDokAktiv Then
                    SF.EAktiv = False
                    SF.DAktiv = False
                    SF.FAktiv = False
                    SF.ZAktiv = True
                ElseIf SF.DritteNutzung?.AutoDokAktiv Then
                    SF.EAktiv = False
                    SF.ZAktiv = False
                    SF.FAktiv = False
                    SF.DAktiv = True
                ElseIf SF.FolgeJahrSchlag?.AutoDokAktiv Then
                    SF.EAktiv = False
                    SF.ZAktiv = False
                    SF.DAktiv = False
                    SF.FAktiv = True
                Else
                    SF.KeineAktiv = True
                End If
                ' Reset after the flags above, so Speichern writes only groups whose Verändert is
                ' set again after loading.
                SF.Verändert = False
            Next
        End Sub
        Public Property SchlagFolgeListe As New List(Of VmADSchlagFolge)
        ''' <summary>
        ''' Created with the object over the same list instance that Einrichten later fills.
        ''' </summary>
        Public Property SchlagFolgeView As New ListCollectionView(SchlagFolgeListe)
        ''' <summary>
        ''' Sets EAktiv on every group, including groups that have no ErsterSchlag.
        ''' </summary>
        Public Sub OnAlleErsteAktiv()
            For Each sf In SchlagFolgeListe
                sf.EAktiv = True
            Next
        End Sub
    End Class
End Namespace
