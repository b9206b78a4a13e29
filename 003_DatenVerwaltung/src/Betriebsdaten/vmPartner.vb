' Lists Betriebe in a filtered, name-sorted view inside a modal container window, and edits or
' deletes single entries. FilterModus chooses whether active, hidden or all records are shown.
' OnEdit either creates a new partner or edits a clone of an existing Betrieb in a dialog, and
' saves only when the dialog confirms. ItemCheck checks the contact fields of partners and
' requires at least one business function; DatenOK combines these results.
Imports System.Windows.Controls
Imports System.Windows.Data
Imports ASSWControls
Imports Datenmodel
Imports Datenmodel.GrundDaten.Betriebe
Imports Datenmodel.GrundDaten.Kontakte

Namespace Betriebsdaten
    Public Class vmPartner
        Inherits DatenViewMaster

        Public Property _FilterModus As FilterModi

        Public Property FilterModus As FilterModi
            Get
                Return _FilterModus
            End Get
            Set(value As FilterModi)
                _FilterModus = value
                ' The mode is handed to the filter before Filter is reassigned, because
                ' reassigning refreshes the view and the refresh must use the new mode.
                BetriebFilter.FilterModus = value
                BetriebsView.Filter = AddressOf BetriebFilter.Filter
            End Set
        End Property


        Public Overrides Sub Show()
            ' The base Show runs first. The list control is then placed in a new container window
            ' owned by the main window, and this model's Owner becomes that container. ShowDialog
            ' blocks until the window closes.
            MyBase.Show()
            Dim AF = New fwpContainerWindow
            AF.Owner = DModell.MainWindow
            Owner = AF
            AF.ChildContainer.Children.Add(GetControl)
            AF.ShowDialog()
        End Sub

        Public Overrides Function GetControl() As UserControl
            ' Each call resets the list to active entries and adds an ascending sort on Name.
            FilterModus = FilterModi.Aktiv
            BetriebsView.SortDescriptions.Add(New ComponentModel.SortDescription("Name", ComponentModel.ListSortDirection.Ascending))
            Dim AU = New ucPartnerListe
            AU.DataContext = Me
            Return AU
        End Function


        Private Class BetriebsFilter
            Public FilterModus As FilterModi

            Public Function Filter(item As Object) As Boolean
                Dim Daten As Betrieb = TryCast(item, Betrieb)
                If Daten Is Nothing Then Return False
                ' Records with an empty Guid are hidden in every mode.
                If Daten.Id = Guid.Empty Then Return False
                If FilterModus = FilterModi.Aktiv Then Return Daten.Anzeigen
                If FilterModus = FilterModi.Ausgeblendet Then Return Not Daten.Anzeigen
                ' Any mode other than Aktiv or Ausgeblendet shows all records.
                Return True
            End Function

        End Class
        Dim BetriebFilter As New BetriebsFilter

        Public Property AktuellerBetrieb As Betrieb

        Public Property HatFunktion As Boolean

        Public Sub New()
            ' The view wraps the model's Betrieb collection directly; FilterModus is only set once
            ' GetControl runs.
            BetriebsView = New ListCollectionView(DModell.Grunddaten.Betriebe.BetriebsListe.DataCollection)

        End Sub

        Public Property BetriebsView As ListCollectionView

        Public Property FormularTitel As String

        Public Sub OnEdit(Id As Guid?, Neu As Boolean)

            ' A new record is always marked as partner and gets a new Kontakt.
            If Neu Then
                Daten = New Betrieb(DModell.Grunddaten.Betriebe)
                Daten.Kontakt = New Kontakt(DModell.Grunddaten.Kontakte)
                Daten.IstPartner = True
            Else
                ' An Id that is not found ends the method without opening the dialog.
                AktuellerBetrieb = DModell.Grunddaten.Betriebe(Id)
                If AktuellerBetrieb Is Nothing Then Exit Sub
                ' The dialog edits a clone, so cancelling leaves the stored Betrieb unchanged.
                Daten = AktuellerBetrieb.Clone
            End If

            Daten.ViewModell = Me
            Daten.Kontakt.ViewModell = Me
            FormularTitel = If(Daten.IstPartner, "Partner", "Betrieb")
            Dim fwp = New fwpPartnerEdit
            fwp.DataContext = Me
            ' Speichern runs only when the dialog returns True; False or Nothing discards the
            ' edits.
            If fwp.ShowDialog Then
                Daten.Speichern()
            End If

        End Sub

        Public Sub OnDelete(Id As Guid)
            AktuellerBetrieb = DModell.Grunddaten.Betriebe(Id)
            If AktuellerBetrieb Is Nothing Then Exit Sub
            ' Deletion only sets the geloescht flag and saves at once, with no confirmation step.
            AktuellerBetrieb.geloescht = True
            AktuellerBetrieb.Speichern()
        End Sub


        Public Property Daten As Betrieb

        Public Function ItemCheck(columnName As String) As String
            Dim FehlerText As String = ""
            Select Case columnName
                Case "Name"
                    ' Name, Ort and PLZ are checked only for partners; the fixed values 2, 2 and 4
                    ' are passed to WertCheck.
                    If Daten.IstPartner Then bName = WertCheck(Daten.Kontakt.Name, FehlerText, 2, False, False, Nothing, 0, False)
                Case "Ort"
                    If Daten.IstPartner Then bOrt = WertCheck(Daten.Kontakt.Ort, FehlerText, 2, False, False, Nothing, 0, False)
                Case "PLZ"
                    If Daten.IstPartner Then bPLZ = WertCheck(Daten.Kontakt.PLZ, FehlerText, 4, False, False, Nothing, 0, False)
                Case "Lieferant", "Abnehmer", "Transporteur", "BetriebsmittelAbnehmer", "BetriebsmittelLieferant", "ProduktAbnehmer"
                    ' HatFunktion is True as soon as any one of the six function flags is set. For
                    ' example, a record with only ProduktAbnehmer checked still counts as having a
                    ' function.
                    If Not (Daten.Lieferant = False AndAlso Daten.Abnehmer = False AndAlso Daten.Transporteur = False AndAlso Daten.BetriebsmittelAbnehmer = False AndAlso Daten.BetriebsmittelLieferant = False) OrElse Daten.ProduktAbnehmer Then
                        HatFunktion = True
                    Else
                        HatFunktion = False
                    End If
                    OnPropertyChanged("HatFunktion")
            End Select
            OnPropertyChanged("DatenOK")
            Return FehlerText
        End Function


        Private bName, bOrt, bPLZ As Boolean

        Public ReadOnly Property DatenOK As Boolean
            Get
                If Daten.IstPartner Then
                    ' Partners also need valid Name, Ort and PLZ; any other Betrieb only needs a
                    ' function.
                    Return HatFunktion And bName And bOrt And bPLZ
                Else
                    Return HatFunktion
                End If

            End Get
        End Property

    End Class
End Namespace
