' Lists, filters and edits the materials of the Biogas area through a name-sorted
' ListCollectionView over the shared WDListe collection. Show opens a modal container window
' holding the control from GetControl. GetControl sets the title, the logo and the residue flag
' from IstGaerrest, so IstGaerrest must be set before Show. The nested MaterialienFilter supplies
' the view's per-item predicate. Creating and editing run through a vmMaterialEdit dialog, and
' deleting marks entries instead of removing them.
Imports System.Windows.Controls
Imports System.Windows.Data
Imports Datenmodel
Imports DatenVerwaltung.Biogas
Imports DatenVerwaltung.Betriebsmittel
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.Betriebe
Imports Datenmodel.Stammdaten

Namespace Biogas
   Public Class vmMaterialVerwaltung : Inherits Datenmodel.DatenViewMaster
    Public Property AktuellerWD As Datenmodel.Betriebsmittel.WirtschaftsDuenger
    Private _FilterModus As FilterModi
    ''' <summary>
    ''' With Neu a fresh entry gets type 99 and m³ as dosing and price unit; otherwise the dialog
    ''' edits the object returned by AktuellerWD.Clone, not AktuellerWD itself. Saving happens only
    ''' when ShowDialog returns True, so False or Nothing from closing the window discards the
    ''' edits.
    ''' </summary>
    Public Sub OnItemEdit(Neu As Boolean, IstGärrest As Boolean)
        Dim VM As New vmMaterialEdit(IstGärrest)
        If Neu Then
            VM.Daten = New Datenmodel.Betriebsmittel.WirtschaftsDuenger(DModell.Betriebsmittel.Wirtschftsduenger) With {.WirtschaftsduengerTyp = DModell.Stammdaten.WirtschaftsduengerTyp.GetElement(99)}
            VM.Daten.DosierEH = DModell.Stammdaten.DosierEH.getEinheit("m³")
            VM.Daten.PreisEH = DModell.Stammdaten.PreisEH.getEinheit("m³")
            If IstGaerrest Then
                VM.Daten.ReferenzTyp = DModell.Stammdaten.ReferenzTyp.GetElement("gäfl")
            End If
        Else
            VM.Daten = AktuellerWD.Clone(Nothing)
        End If
        VM.Daten.ViewModell = VM
        Dim Frm As New fwpMaterialEdit
        Frm.DataContext = VM
        If Frm.ShowDialog = True Then
            VM.Daten.Speichern(True, True, Nothing)
        End If

    End Sub


    ''' <summary>
    ''' Soft delete: the entry is flagged geloescht and saved but stays in the collection, which
    ''' lets the Ausgeblendet filter mode still list it.
    ''' </summary>
    Public Sub OnItemDelete()
        If AktuellerWD IsNot Nothing AndAlso Prüfen.Rückfrage(Nothing, "") Then
            AktuellerWD.geloescht = True
            AktuellerWD.Speichern(True, True, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Assigning a new predicate makes the view re-evaluate every item, so setting even the same
    ''' mode again refreshes the list.
    ''' </summary>
    Public Property FilterModus As FilterModi
        Set(value As FilterModi)
            _FilterModus = value
            MaterialFilter.FilterModus = value
            MaterialView.Filter = New Predicate(Of Object)(AddressOf MaterialFilter.Filter)
        End Set
        Get
            Return _FilterModus
        End Get
    End Property
    Public Property Logo As PfLogosC.BereichsLogo.BioGasModus = PfLogosC.BereichsLogo.BioGasModus.Material

    ''' <summary>
    ''' FilterModus is assigned last so that the refresh it triggers already sees the ZeigeGärrest
    ''' value copied just before.
    ''' </summary>
    Public Overrides Function GetControl() As UserControl
        MaterialView.SortDescriptions.Add(New ComponentModel.SortDescription("Name", System.ComponentModel.ListSortDirection.Ascending))
        MaterialFilter.ZeigeGärrest = Me.IstGaerrest
        If Me.IstGaerrest Then
            ErfassungsTitel = "Gärreste verwalten"
            Logo = PfLogosC.BereichsLogo.BioGasModus.Gaerrest
        Else
            ErfassungsTitel = "Substrate verwalten"
        End If
        FilterModus = FilterModi.Aktiv

        Dim form As New ucMaterialverwaltung
        form.DataContext = Me
        Return form
    End Function

    Public Overrides Sub Show()
        MyBase.Show()

        Dim Form As New fwpContainerWindow
        Form.Owner = DModell.MainWindow
        Form.ChildContainer.Children.Add(GetControl)
        Form.Title = "Material verwalten"

        Owner = Form
        Form.ShowDialog()


    End Sub
    Public Property IstGaerrest As Boolean
    Public Property ErfassungsTitel As String

    ''' <summary>
    ''' ReferenzBetrieb is read from DModell.AktuellerBetrieb once, when this view model is created.
    ''' </summary>
    Private MaterialFilter As MaterialienFilter = New MaterialienFilter With {.ReferenzBetrieb = DModell.AktuellerBetrieb}

    Public Class MaterialienFilter
        Property FilterModus As FilterModi = FilterModi.Aktiv
        Public ZeigeGärrest As Boolean
        Public ReferenzBetrieb As Betrieb

        ''' <summary>
        ''' An item passes only as a WirtschaftsDuenger with a type and a ReferenzTyp whose type Id
        ''' is 99, or 3 with Betrieb being the very same object as ReferenzBetrieb; then IstGaerrest
        ''' must equal ZeigeGärrest, and Aktiv needs Anzeigen, Ausgeblendet needs geloescht, other
        ''' modes pass. Example: Id 99, residue type, ZeigeGärrest True, Aktiv, Anzeigen False gives
        ''' False.
        ''' </summary>
        Public Function Filter(item As Object) As Boolean
            Dim wd = TryCast(item, Datenmodel.Betriebsmittel.WirtschaftsDuenger)
            Dim bFilter As Boolean
            If wd Is Nothing Then
                Return False
            Else
                If wd.WirtschaftsduengerTyp Is Nothing Then
                    Return False
                Else
                    If (wd.WirtschaftsduengerTyp.Id = 99 OrElse (wd.WirtschaftsduengerTyp.Id = 3 AndAlso wd.Betrieb Is ReferenzBetrieb)) AndAlso wd.ReferenzTyp IsNot Nothing Then    ' Reststoffe
                        If ZeigeGärrest Then
                            bFilter = wd.ReferenzTyp.IstGaerrest
                        Else
                            bFilter = (wd.ReferenzTyp.IstGaerrest = False)

                        End If
                        If bFilter Then
                            If Me.FilterModus = FilterModi.Aktiv Then
                                bFilter = wd.Anzeigen
                            ElseIf Me.FilterModus = FilterModi.Ausgeblendet Then
                                bFilter = wd.geloescht
                            End If

                        End If
                    End If
                End If
            End If
            Return bFilter
        End Function

    End Class
    Public Property MaterialView As ListCollectionView = New ListCollectionView(DModell.Betriebsmittel.Wirtschftsduenger.WDListe.DataCollection)

End Class
End Namespace
