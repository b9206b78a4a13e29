' Backs a list of soil samples: a sorted ListCollectionView over the shared sample collection,
' filtered by the display mode in FilterModus through a nested predicate object. Edit, delete,
' bulk-delete and import actions work on the model and save through Speichern. The view is
' refiltered after bulk deletes and whenever the model reports a changed object.
Imports System.Windows
Imports System.Windows.Data
Imports Datenmodel

Namespace Boden
Public Class vmProbenErfassen
    Inherits DatenViewMaster

    Public Property AktuelleProbe As GrundDaten.BodenProben.BUWert
    Public Property ProbenView As ListCollectionView

    Sub New()

        ProbenView = New ListCollectionView(DModell.Grunddaten.BodenProben.BodenProbenListe.DataCollection)
        ProbenFilt = New ProbenFilter
        ProbenListe = DModell.Grunddaten.BodenProben

        ' This is set only after ProbenView and ProbenFilt exist, because the setter writes into
        ' the filter object and installs the predicate on the view.
        FilterModus = FilterModi.Aktiv

        ' Newest date comes first; ties are ordered by sample number, then by name.
        ProbenView.SortDescriptions.Add(New ComponentModel.SortDescription("Datum", ComponentModel.ListSortDirection.Descending))
        ProbenView.SortDescriptions.Add(New ComponentModel.SortDescription("ProbenNr", ComponentModel.ListSortDirection.Ascending))
        ProbenView.SortDescriptions.Add(New ComponentModel.SortDescription("Name", ComponentModel.ListSortDirection.Ascending))


    End Sub

    Public Overrides Function GetControl() As System.Windows.Controls.UserControl
        Dim uc As New ucProbenErfassen
        uc.DataContext = Me
        Return uc
    End Function
    ''' <summary>
    ''' Die Substanz die das Filtern übernimmt
    ''' </summary>
    Private Class ProbenFilter
        Public FilterModus As FilterModi

        ''' <summary>
        ''' Only BUWert items can pass. Alle shows all of them, Aktiv shows those with Anzeigen set,
        ''' and any other mode shows those with Anzeigen cleared.
        ''' </summary>
        Public Function Filter(item As Object) As Boolean
            Dim WS As GrundDaten.BodenProben.BUWert

            WS = TryCast(item, GrundDaten.BodenProben.BUWert)

            If WS IsNot Nothing Then

                Select Case FilterModus


                    Case FilterModi.Alle : Return True
                    Case FilterModi.Aktiv : Return WS.Anzeigen
                    Case Else : Return Not WS.Anzeigen
                End Select

            Else
                If TryCast(item, GrundDaten.BodenProben.BUWert) IsNot Nothing Then
                    Return TryCast(item, GrundDaten.BodenProben.BUWert).Anzeigen
                End If
            End If

            Return False
        End Function
    End Class

    Private ProbenFilt As ProbenFilter
    Private _FilterModus As FilterModi
    Public Property FilterModus As FilterModi
        Get
            Return _FilterModus
        End Get
        Set(value As FilterModi)
            _FilterModus = value
            ProbenFilt.FilterModus = value

            FiltereProben()

        End Set
    End Property


    Friend ParentWindow As Window
    Private Sub FiltereProben()
        ' Assigning a new predicate makes the view re-evaluate every item, which is why this also
        ' runs after saves and list changes.
        ProbenView.Filter = New Predicate(Of Object)(AddressOf ProbenFilt.Filter)
    End Sub

    Private WithEvents ProbenListe As GrundDaten.BodenProben

    ''' <summary>
    ''' Holds the date of the last confirmed edit so the next new sample starts with it; it stays
    ''' empty until a dialog is confirmed.
    ''' </summary>
    Private LastEditedDate As Date?
    Public Sub OnProbeEdit(Neu As Boolean)
        Dim vm As New vmBodenProdeEdit

        If Neu Then
            vm.Daten = New GrundDaten.BodenProben.BUWert(DModell.Grunddaten.BodenProben)
            vm.Handerfassung = True
            vm.Datum = LastEditedDate
        Else
            If AktuelleProbe Is Nothing Then Exit Sub
            ' Editing a clone leaves the listed sample untouched if the dialog is cancelled.
            vm.Daten = AktuelleProbe.Clone(Nothing)
        End If

        vm.Daten.ViewModell = vm

        Dim win As New fwpBodenProbeEdit
        win.DataContext = vm


        If win.ShowDialog Then
            LastEditedDate = vm.Datum
            vm.Daten.Speichern(True, True, Nothing)
        End If

    End Sub

    Public Sub OnProbeDelete()
        If AktuelleProbe IsNot Nothing Then
            If Prüfen.Rückfrage(AktuelleProbe, "") Then
                ' Deletion sets a flag that is then saved; the sample is not removed from the list
                ' here.
                AktuelleProbe.geloescht = True
                AktuelleProbe.Speichern(True, True, Nothing)
            End If
        End If
    End Sub
    Public Sub OnProbeSammelDelete(Proben As List(Of GrundDaten.BodenProben.BUWert))
        If Prüfen.Rückfrage(Nothing, "") Then
            Dim Querys As New List(Of Datenbank.Query)
            For Each Pr In Proben
                Pr.geloescht = True
                ' Queries for all samples are collected after a single confirmation and run as one
                ' batch. The view is then refiltered.
                Querys.AddRange(Pr.Speichern(False, True, Nothing))
            Next
            DModell.Query(Querys, False, False)
            FiltereProben()
        End If
    End Sub
    Public Sub OnImport()
        Dim IPOBj As New ImExport.Bodenproben.BodenProbenErkennen
        IPOBj.DateiLesen(False)
    End Sub

    ''' <summary>
    ''' Any change reported by the sample list refilters the view, so flag changes show up.
    ''' </summary>
    Private Sub ProbenListe_MapObjectChanged(ID As Guid) Handles ProbenListe.MapObjectChanged
        FiltereProben()
    End Sub
End Class

End Namespace
