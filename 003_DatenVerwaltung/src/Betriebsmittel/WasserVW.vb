' Manages the list of water sources. WasserView shows the shared water list through a
' WasserQuellenFilter, whose mode follows FilterModus. The filter is reapplied whenever the data
' model raises MapObjectChanged. OnItemEdit edits a new or cloned Wasser in a fwpWasser dialog
' with a VMWasser and saves it only when the dialog returns True. OnMittelDelete deletes the
' selected source after a confirmation.
Imports Datenmodel.Betriebsmittel
Namespace Betriebsmittel
Public Class WasserVW
    Inherits VMBetriebsmittelMaster

    Private _FilterModus As FilterModi
    Public Overrides Property FilterModus As FilterModi
        Get
            Return _FilterModus
        End Get
        Set(value As FilterModi)
            ' The mode is copied into the filter object before the filter is reassigned, so the
            ' refresh uses the new mode.
            _FilterModus = value
            WasserFilter.FilterModus = value
            FiltereWasser()
        End Set
    End Property

    Private WasserFilter As New WasserQuellenFilter

    ''' <summary>
    ''' Holds the shared Wasserherkunft so the Handles clause below receives its MapObjectChanged
    ''' events.
    ''' </summary>
    Private WithEvents _WasserListe As Datenmodel.Betriebsmittel.Wasserherkunft = DModell.Betriebsmittel.Wasser

    Private Sub _WasserListe_PropertyChanged(id As Guid) Handles _WasserListe.MapObjectChanged
        FiltereWasser()
    End Sub

    ''' <summary>
    ''' Setting Filter, even to the same method, makes the view re-run the predicate over all items.
    ''' </summary>
    Public Sub FiltereWasser()
        WasserView.Filter = AddressOf WasserFilter.Filter
    End Sub

    Public Property WasserView As New System.Windows.Data.ListCollectionView(DModell.Betriebsmittel.Wasser.WasserListe.DataCollection)

    Private _AktuellesWasser As Datenmodel.Betriebsmittel.Wasser
    Public Property AktuellesWasser As Datenmodel.Betriebsmittel.Wasser
        Get
            Return _AktuellesWasser
        End Get
        Set(value As Datenmodel.Betriebsmittel.Wasser)
            ' Also passed to the base class's AktuellesMittel, so the shared Betriebsmittel logic
            ' works on the same source.
            _AktuellesWasser = value
            AktuellesMittel = value

        End Set
    End Property

    Public Sub New()

        ' MittelListe is filled once, from the water sources present when the view model is
        ' created.
        MittelListe.AddRange(DModell.Betriebsmittel.Wasser.WasserListe.Values)
        Verwaltungtext = "Wasserherkunftverwaltung"
        AusbringwerteLaden()
    End Sub

    Public Overrides Sub OnBestandFortschreiben()
        ZeigeErweitertesNeu = False
    End Sub

    ''' <summary>
    ''' A new record gets m³ as both dosing and price unit. An existing one is edited as a clone, so
    ''' cancelling the dialog leaves the stored object untouched. An unknown Id exits before any
    ''' dialog opens.
    ''' </summary>
    Public Overrides Sub OnItemEdit(Id As Guid?, Neu As Boolean)

        Dim Vm As New VMWasser
        If Neu Then
            Vm.Daten = New Wasser(DModell.Betriebsmittel.Wasser)
            Vm.Daten.DosierEH = DModell.Stammdaten.DosierEH.getEinheit("m³")
            Vm.Daten.PreisEH = DModell.Stammdaten.DosierEH.getEinheit("m³")
        Else
            AktuellesWasser = DModell.Betriebsmittel.Wasser.GetElement(Id)
            If AktuellesWasser Is Nothing Then Exit Sub
            Vm.Daten = AktuellesWasser.Clone

        End If

        ' Links the record back to its view model before the dialog binds to it.
        Vm.Daten.ViewModell = Vm
        Dim FW As New fwpWasser
        FW.DataContext = Vm
        If FW.ShowDialog = True Then
            Vm.Daten.Speichern(True, True)
        End If

    End Sub

    Public Sub OnMittelDelete()
        ' Does nothing when no source is selected or the confirmation is declined.
        If AktuellesWasser Is Nothing OrElse Not Prüfen.Rückfrage(AktuellesWasser, "") Then Exit Sub
        AktuellesWasser.Delete()
    End Sub

    Public Overrides Sub MittelBestand(Menge As Double, BM As BetriebsmittelElementMaster)

    End Sub

    Public Overrides Sub BestandswerteClear()

    End Sub

    ''' <summary>
    ''' Non-Wasser items are always hidden. Alle shows every source, Aktiv shows those with Anzeigen
    ''' set, and any other mode shows only deleted ones.
    ''' </summary>
    Private Class WasserQuellenFilter

        Public Property FilterModus As FilterModi

        Public Function Filter(item As Object) As Boolean
            Dim oWasser As Datenmodel.Betriebsmittel.Wasser = TryCast(item, Datenmodel.Betriebsmittel.Wasser)
            If oWasser IsNot Nothing Then
                If FilterModus = FilterModi.Alle Then
                    Return True
                ElseIf FilterModus = FilterModi.Aktiv Then
                    Return oWasser.Anzeigen
                Else
                    Return oWasser.geloescht
                End If
            End If

            Return False

        End Function
    End Class

End Class
End Namespace
