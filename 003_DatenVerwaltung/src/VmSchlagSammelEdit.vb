' Shows a modal batch editor for the current farm's visible plots of the current year whose
' NutzNummer is 0. GetControl wraps the result of each plot's Clone in a VmSEditSchlag, so edits
' touch those objects rather than the model's entries. Show hosts the control in a container
' window. Speichere gathers save queries only from entries flagged as changed, runs them together,
' then closes the window and reloads through Close.
Imports System.ComponentModel
Imports System.Windows.Controls
Imports System.Windows.Data
Imports Datenmodel
Imports DatenVerwaltung.Schlaege.Vm

Public Class VmSchlagSammelEdit
    Inherits DatenViewMaster


#Region "Member"
    Private fLeer As fwpContainerWindow
#End Region

#Region "Properties"

    Public ReadOnly Property SchlagListe As New List(Of VmSEditSchlag)
    ''' <summary>
    ''' The view wraps SchlagListe itself, so the entries GetControl adds appear in it, sorted by
    ''' Daten.SchlagNr once GetControl adds that sort.
    ''' </summary>
    Public Property SchlagView As New ListCollectionView(SchlagListe)
#End Region


#Region "Functions"


    Public Overrides Function GetControl() As UserControl
        Dim ctr As New ucSchlagSammelEdit
        ctr.DataContext = Me
        Dim lSchlaege =
            From S As Datenmodel.GrundDaten.Schlaege.Schlag
            In DModell.Grunddaten.Schlaege.SchlagListe.Values
            Where S.Erntejahr = DModell.AktuellesJahr AndAlso S.Betrieb Is DModell.AktuellerBetrieb AndAlso S.Anzeigen AndAlso S.NutzNummer = 0

        Dim kt = DModell.Grunddaten.Kulturen.KulturListe.Values
        Dim AngezeigteKulturen = From Ku In kt Where Ku.Anzeigen
        Dim KView As New ListCollectionView(AngezeigteKulturen.ToList)
        KView.SortDescriptions.Add(New SortDescription("Gruppe.KulturKategorie.Key", ListSortDirection.Ascending))
        KView.SortDescriptions.Add(New SortDescription(NameOf(Datenmodel.GrundDaten.Kulturen.Kultur.Name), ListSortDirection.Ascending))

        For Each S In lSchlaege
            ' Each plot gets a copy, so a cancelled edit leaves the model's entry unchanged.
            SchlagListe.Add(New VmSEditSchlag(S.Clone, Me))
        Next

        SpeichernAbfragen = False
        SchlagView.SortDescriptions.Add(New SortDescription(NameOf(VmSEditSchlag.Daten) & "." & NameOf(Datenmodel.GrundDaten.Schlaege.Schlag.SchlagNr), ListSortDirection.Ascending))
        Return ctr
    End Function

    Public Overrides Sub Show()
        MyBase.Show()
        fLeer = New fwpContainerWindow
        fLeer.Owner = DModell.MainWindow
        fLeer.Title = "Sammelbearbeitung Schläge"
        Owner = fLeer
        fLeer.Content = GetControl()
        ' ShowDialog blocks until fLeer is closed, normally through Speichere or Close.
        fLeer.ShowDialog()
    End Sub

    Public Sub Speichere()
        Dim q As New List(Of Datenbank.Query)
        For Each Sammelschlag In SchlagListe
            If Sammelschlag.Geaendert Then
                ' Unchanged entries contribute no queries. When nothing changed, the database call
                ' below is skipped entirely.
                q.AddRange(Sammelschlag.Daten.Speichern(False, True, Nothing))
            End If
        Next
        If q.Count > 0 Then
            DModell.Query(q)
        End If
        SpeichernAbfragen = False
        Me.Close()
        MyBase.Speichern("Sammelerfassung")
    End Sub

    ''' <summary>
    ''' fLeer is set to Nothing after closing, so a second call only reloads. ReloadData also runs
    ''' when no window was opened.
    ''' </summary>
    Public Sub Close()
        If fLeer IsNot Nothing Then
            fLeer.Close()
            fLeer = Nothing
        End If
        ReloadData()
    End Sub
#End Region

End Class
