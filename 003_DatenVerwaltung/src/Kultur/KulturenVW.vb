' Lists the crop records for editing. Each record is wrapped in a VMKultur, and the wrappers are
' shown through a sorted ListCollectionView whose predicate comes from a nested KulturenFilter.
' The FilterModus, NurAktiv and KulturBereich setters change that filter and then reapply it so
' the view refreshes. Modal dialogs create or edit crops and crop groups, and edited copies
' replace the originals only when the dialog returns True. BW codes are held as pending values,
' taken from an asynchronously loaded picker, and written back only after the user confirms on a
' change of selection or on closing. VMKulturGruppe checks crop-group input through
' IDataErrorInfo.
Imports DatenVerwaltung.Duengebedarf
Imports Datenmodel
Imports Datenmodel.GrundDaten.Kulturen
Imports Datenmodel.GrundDaten.KulturVerpackungen
Imports DatenVerwaltung.Kultur
Imports Datenmodel.Stammdaten
Imports System.Collections.ObjectModel
Imports Datenmodel.GrundDaten.KulturGruppen
Imports System.Windows.Data
Imports Datenmodel.Stammdaten.KulturKategorien
Imports Datenmodel.Stuff
Imports System.Windows.Controls

Namespace Kultur
Public Class KulturenVW
    Inherits DatenViewMaster
    ''' <summary>
    ''' Updates the filter and reapplies it. NurAktiv writes KulturFilter.FilterModus without
    ''' touching _FModus, so this getter can differ from the mode the filter actually uses.
    ''' </summary>
    Public Property FilterModus As FilterModi
        Get
            Return _FModus
        End Get
        Set(value As FilterModi)
            _FModus = value
            KulturFilter.FilterModus = _FModus
            KulturenFiltern()
        End Set
    End Property
    Public Property BereichListe As New Dictionary(Of String, String)
    Private Sub KulturenFiltern()
        ' A new predicate is assigned on every change because that is what makes the view
        ' re-evaluate each item. KulturFilter raises no notification of its own, so changes to its
        ' fields show only after this call.
        KulturenView.Filter = New Predicate(Of Object)(AddressOf KulturFilter.Filter)
    End Sub
    Private KulturFilter As New KulturenFilter
    Public Property NurAktiv As Boolean
        Get
            Return _NurAktiv
        End Get
        Set(value As Boolean)
            _NurAktiv = value
            If _NurAktiv Then
                KulturFilter.FilterModus = FilterModi.Aktiv
            Else
                KulturFilter.FilterModus = FilterModi.Alle
            End If
            KulturenFiltern()
        End Set
    End Property

    Public ReadOnly Property EnumAnzeigeFilter As IEnumerable(Of FilterModi)
        Get

            ' GetValues returns the enum members sorted by their underlying values.
            Return [Enum].GetValues(GetType(FilterModi)).Cast(Of FilterModi)

        End Get
    End Property
    Friend fKultur As fwpKultur
    ''' <summary>
    ''' With an ID, a clone is edited, so cancelling leaves the stored crop untouched. Without one,
    ''' a new crop starts in category "A", with price and dosing unit 24.
    ''' </summary>
    Public Sub OnKulturEdit(ID As Guid?)
        Dim EditKultur As New VMKultur With {.DirektEdit = False, .Parent = Me}
        If ID IsNot Nothing Then
            EditKultur.Daten = DModell.Grunddaten.Kulturen.GetElement(ID).Clone()
            ' The category is read from the stored crop's group, not from the clone.
            EditKultur.Kategorie = CType(DModell.Grunddaten.Kulturen.GetElement(ID), Datenmodel.GrundDaten.Kulturen.Kultur).Kulturgruppe.KulturKategorie
        Else
            EditKultur.Daten = New Datenmodel.GrundDaten.Kulturen.Kultur(DModell.Grunddaten.Kulturen)
            EditKultur.Kategorie = DModell.Stammdaten.KulturKategorie.GetElement("A")
            EditKultur.Daten.PreisEH = DModell.Stammdaten.PreisEH.getEinheit(24)
            EditKultur.Daten.DosierEH = DModell.Stammdaten.DosierEH.getEinheit(24)
        End If
        If DModell.AktuellerBetrieb.IstValnoniaKunde Then
            EditKultur.VMValnoniaKultur.Inital(EditKultur.Daten.ValnoniaKultur)
        End If
        EditKultur.BestandRechnen()
        fKultur = New fwpKultur With {.DataContext = EditKultur}
        ' The dialog width depends on ProgrammConfig.OGS: 530 when it is set, 350 otherwise.
        fKultur.Width = If(DModell.ProgrammConfig.OGS, 530, 350)
        If fKultur.ShowDialog Then
            If ID IsNot Nothing Then
                ' The old wrapper is removed and a new VMKultur is added below. An edited crop
                ' therefore appears in the list as a different instance.
                KulturListe.Remove(KulturListe.FirstOrDefault(Function(K) K.Daten.Id = ID))
            End If
            ' Non-standard crops without an AltId get the next free number at or above 1001. Only
            ' AltIds below 10000 count. Example: a maximum of 1005 gives 1006, and a maximum of
            ' 850 gives 1001.
            If Not EditKultur.Daten.Standard AndAlso EditKultur.Daten.AltId = 0 Then
                Dim N = (From K In DModell.Grunddaten.Kulturen.KulturListe.Values
                         Where K.AltId < 10000).Max(Function(K) K.AltId)
                If N < 1001 Then
                    N = 1001
                Else
                    N += 1
                End If
                EditKultur.Daten.AltId = N
            End If

            EditKultur.Daten.Speichern()
            KulturListe.Add(EditKultur)
            ' Setting the selection runs ÄnderungSpeichern for the previously selected crop first.
            AktuelleKultur = EditKultur
        End If

    End Sub
    ''' <summary>
    ''' Edits a clone, or a new group, and saves only when the dialog returns True. No view or list
    ''' in this class is updated here.
    ''' </summary>
    Public Sub OnKulturGruppeEdit(ID As Guid?)

        Dim EditGruppe As New VMKulturGruppe
        If ID IsNot Nothing Then
            EditGruppe.Daten = DModell.Grunddaten.KulturGruppen.GetElement(ID).Clone()
        Else
            EditGruppe.Daten = New KulturGruppe(DModell.Grunddaten.KulturGruppen)
        End If

        Dim F As fwpKulturGruppe

        F = New fwpKulturGruppe With {.DataContext = EditGruppe}
        If F.ShowDialog Then
            EditGruppe.Daten.Speichern()
        End If

    End Sub
    ''' <summary>
    ''' Returns silently when the ID is Nothing or no group is found for it.
    ''' </summary>
    Public Sub OnKulturGruppeDelete(ID As Guid?)
        If ID Is Nothing Then Exit Sub
        Dim KG = DModell.Grunddaten.KulturGruppen.GetElement(ID)
        If KG Is Nothing Then Exit Sub
        KG.Delete()
    End Sub
    Private _BWCode As String
    ''' <summary>
    ''' Iterates the filtered view, so crops currently hidden by the filter keep their Anzeigen
    ''' value.
    ''' </summary>
    Public Sub OnAlleAbwählen()
        For Each item As VMKultur In KulturenView
            If item.Anzeigen = True Then
                item.Anzeigen = False
            End If
        Next
    End Sub
    ''' <summary>
    ''' The order matters. ÄnderungSpeichern runs while _AktuelleKultur still points to the old
    ''' crop, so pending codes are saved to the crop they were typed for. Loading the new crop's
    ''' codes goes through setters that mark Verändert, so Verändert is cleared afterwards. Without
    ''' that, every selection would trigger the save prompt. When value is Nothing, the previous
    ''' codes stay in the fields.
    ''' </summary>
    Public Property AktuelleKultur As VMKultur
        Get
            Return _AktuelleKultur
        End Get
        Set(value As VMKultur)
            Call ÄnderungSpeichern()
            _AktuelleKultur = value

            If value IsNot Nothing Then
                BWCodeNSV = AktuelleKultur.Daten.BWCodeNSV
                BWCode = AktuelleKultur.Daten.BWCode
            End If
            Verändert = False
            OnPropertyChanged("AktuelleKultur")
        End Set
    End Property


    ''' <summary>
    ''' Holds a pending value that reaches the crop record only through ÄnderungSpeichern. Every
    ''' assignment marks the selection as changed.
    ''' </summary>
    Public Property BWCode As String
        Get
            Return _BWCode
        End Get
        Set(value As String)
            Verändert = True
            _BWCode = value
            OnPropertyChanged("BWCode")
        End Set
    End Property

    Public Property BWCodeNSV As String
        Get
            Return _BWCodeNSV
        End Get
        Set(value As String)

            Verändert = True
            _BWCodeNSV = value
            OnPropertyChanged("BWCodeNSV")
        End Set
    End Property

    Private _FModus As FilterModi
    Private _NurAktiv As Boolean
    Private _AktuelleKultur As VMKultur
    Private Verändert As Boolean
    Private _BWCodeNSV As String

    ''' <summary>
    ''' Prompts only when something changed and a crop is selected. On Yes it copies both codes,
    ''' saves, and raises HatCode on the crop wrapper. Verändert is not cleared here; the
    ''' AktuelleKultur setter resets it.
    ''' </summary>
    Public Sub ÄnderungSpeichern()
        If Verändert AndAlso _AktuelleKultur IsNot Nothing Then
            Dim Ant = MsgBox("Änderungen speichern?", vbQuestion + vbYesNo, "ProFlura")
            If Ant = vbYes Then
                _AktuelleKultur.Daten.BWCode = BWCode
                _AktuelleKultur.Daten.BWCodeNSV = BWCodeNSV
                _AktuelleKultur.Daten.Speichern()
                _AktuelleKultur.OnPropertyChanged("HatCode")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Declared WithEvents, so assigning a new instance in ONBWcode moves the Handles binding to
    ''' that instance.
    ''' </summary>
    Private WithEvents BWKult As BwKulturen

    ''' <summary>
    ''' Sends a picked code to the NSV or normal field. Either setter marks the selection as
    ''' changed.
    ''' </summary>
    Private Sub BWKult_KulturCode(Kultur As String, IstNSV As Boolean) Handles BWKult.KulturCode
        If IstNSV Then
            BWCodeNSV = Kultur
        Else
            BWCode = Kultur
        End If
    End Sub

    Public Property ShowCodeEdit As Boolean

    ''' <summary>
    ''' Creates the picker before starting the load, because RefDataBW_DatenGeladen fills that
    ''' instance. The picker control is inserted only when DatenGeladen fires.
    ''' </summary>
    Public Sub ONBWcode()
        ShowCodeEdit = True
        OnPropertyChanged("ShowCodeEdit")
        BWKult = New BwKulturen()
        RefDataBW = New ReferenzdatenBW
        RefDataBW.AlleReferenzdatenLaden(True)
    End Sub
    Private WithEvents RefDataBW As ReferenzdatenBW

    ''' <summary>
    ''' Removes any earlier picker control before adding the new one, so repeated loads do not stack
    ''' controls. This relies on ucKult having been created by GetControl.
    ''' </summary>
    Private Sub RefDataBW_DatenGeladen() Handles RefDataBW.DatenGeladen

        BWKult.KulturListeEintragen(RefDataBW.HauptKulturListe)

        If BWucKulturView IsNot Nothing Then ucKult.panBWKultur.Children.Remove(BWucKulturView)
        BWucKulturView = New ucBWKulturen
        BWucKulturView.DataContext = BWKult
        ucKult.panBWKultur.Children.Add(BWucKulturView)
    End Sub

    Private BWucKulturView As ucBWKulturen
    Private ucKult As ucKulturen
    Public Property KulturGruppenView As ListCollectionView
    ''' <summary>
    ''' Builds a fresh view over the group collection on each call. The filter hides standard
    ''' groups, the group derived from value 219 and the empty Guid. The dialog binds to this object
    ''' to reach the view.
    ''' </summary>
    Public Sub ShowKulturgruppen()
        KulturGruppenView = New ListCollectionView(DModell.Grunddaten.KulturGruppen.KulturGruppenListe.DataCollection)
        Dim KGFilter As New KulturGruppenFilter() With {.NurEigene = True}
        KulturGruppenView.Filter = New Predicate(Of Object)(AddressOf KGFilter.Filter)
        Dim fKG As New fwpKulturGRUPPEN With {.DataContext = Me}
        fKG.ShowDialog()
    End Sub
    ''' <summary>
    ''' The window is modal. Once it closes, any pending BW code change is offered for saving.
    ''' </summary>
    Public Overrides Sub Show()
        MyBase.Show()
        Dim W As New fwpContainerWindow With {.Title = "Kulturen"}
        W.ChildContainer.Children.Add(GetControl)
        W.ShowDialog()
        ÄnderungSpeichern()
    End Sub
    ''' <summary>
    ''' The crop wrappers and area names are filled only while KulturListe is empty. The sort
    ''' descriptions, filter and control are set up again on every call. The area key "" means all
    ''' areas, matching the empty-Bereich case in KulturenFilter.
    ''' </summary>
    Public Overrides Function GetControl() As UserControl
        If KulturListe.Count = 0 Then

            For Each item In DModell.Grunddaten.Kulturen.KulturListe
                KulturListe.Add(New VMKultur With {.Daten = item.Value})
            Next
            BereichListe.Add("", "alle")
            BereichListe.Add("A", "Ackerbau")
            BereichListe.Add("F", "Futterbau")
            BereichListe.Add("G", "Gemüsebau")
            BereichListe.Add("O", "Obstbau")
            BereichListe.Add("S", "Sonstige Kulturen")
            BereichListe.Add("H", "Kräuter")
            BereichListe.Add("X", "Nicht erntbare")

        End If

        ' Sorts by the category key of the crop's group, then by name.
        KulturenView.SortDescriptions.Add(New ComponentModel.SortDescription("Gruppe.KulturKategorie.Key", ComponentModel.ListSortDirection.Ascending))
        KulturenView.SortDescriptions.Add(New ComponentModel.SortDescription("Name", ComponentModel.ListSortDirection.Ascending))
        KulturenFiltern()

        ucKult = New ucKulturen With {.DataContext = Me}
        Return ucKult
    End Function

    Public Sub OnEditVerpackungen()
        Dim VmKV As New VmVerpackungen()

        VmKV.Show()
    End Sub

    Public Property AktuelleVerpackung As KulturVerpackung

    ''' <summary>
    ''' Evaluated when the object is built, so DModell must already be loaded at that point.
    ''' </summary>
    Public Property VerpackungsView As New ListCollectionView(DModell.Grunddaten.KulturVerpackungen.KulturVerpackungsListe.DataCollection)
    Public Property KulturListe As New ObservableCollection(Of VMKultur)
    ''' <summary>
    ''' Declared after KulturListe because field initializers run in declaration order. Declared
    ''' earlier, the view would wrap Nothing.
    ''' </summary>
    Public Property KulturenView As New ListCollectionView(KulturListe)

    Private _KulturBereich As String = ""

    Public Property KulturBereich As String
        Get
            Return _KulturBereich
        End Get
        Set(value As String)
            _KulturBereich = value
            KulturFilter.Bereich = _KulturBereich
            KulturenFiltern()
        End Set
    End Property

    ''' <summary>
    ''' Rejects anything that is not a VMKultur, records with an empty Id, and AltId 72 or 74. Mode
    ''' Alle keeps the rest, while other modes keep only items with Anzeigen set. A non-empty
    ''' Bereich then also requires the group's category key to match. Example: mode Aktiv, Bereich
    ''' "G", and a shown crop in category "A" returns False.
    ''' </summary>
    Public Class KulturenFilter
        Property Bereich As String = ""
        Property FilterModus As FilterModi
        Public Function Filter(item As Object) As Boolean
            Dim BeziehungsItem = TryCast(item, VMKultur)
            If BeziehungsItem IsNot Nothing Then
                If BeziehungsItem.Daten.Id = Guid.Empty Then
                    Return False
                End If
                If BeziehungsItem.Daten.AltId = 72 OrElse BeziehungsItem.Daten.AltId = 74 Then
                    Return False
                End If
                Dim B As Boolean
                If FilterModus = FilterModi.Alle Then
                    B = True
                Else
                    B = BeziehungsItem.Anzeigen
                End If
                If B And Bereich <> "" Then
                    If BeziehungsItem.Daten.Kulturgruppe.KulturKategorie.Key <> Bereich Then
                        B = False
                    End If
                End If
                Return B
            Else
                Return False
            End If
        End Function
    End Class



    ''' <summary>
    ''' Excludes the group whose UUID is derived from value 219, as well as the empty Guid.
    ''' Non-group items are rejected.
    ''' </summary>
    Public Class KulturGruppenFilter
        Private Ausschluss As List(Of Guid)
        Public Sub New()
            Ausschluss = New List(Of Guid) From {KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.KulturGruppe, 219).Value, Guid.Empty}

        End Sub
        Property NurEigene As Boolean

        Public Function Filter(item As Object) As Boolean
            Dim BeziehungsItem = TryCast(item, KulturGruppe)
            If BeziehungsItem IsNot Nothing Then

                If Not Ausschluss.Contains(BeziehungsItem.Id) Then

                    ' When NurEigene is False every remaining group passes; otherwise only
                    ' non-standard groups pass.
                    Return Not NurEigene OrElse Not BeziehungsItem.Standard

                End If

            End If
            Return False
        End Function


    End Class
End Class
Public Class VMKulturGruppe
    Inherits ViewModellMaster
    Implements ComponentModel.IDataErrorInfo

    ''' <summary>
    ''' Field initializers run before this body, so BereichsListe already exists. The filter leaves
    ''' only categories with Id 1, 2, 3, 4, 5, 7 and 8.
    ''' </summary>
    Public Sub New()
        Dim KGFilter As New KGruppenFilter
        BereichsListe.Filter = New Predicate(Of Object)(AddressOf KGFilter.Filter)
    End Sub

    Public Property Daten As KulturGruppe

    ''' <summary>
    ''' Passes through to Daten, which must be set before the dialog binds.
    ''' </summary>
    Public Property Name As String
        Get
            Return Daten.Name
        End Get
        Set(value As String)
            Daten.Name = value

        End Set
    End Property


    Public Property PSCode As String
        Get
            Return Daten.PSCode
        End Get
        Set(value As String)
            ' Stored in upper case, so lookups in the validation below see "ABCDE" even when
            ' "abcde" was typed.
            Daten.PSCode = value.ToUpper
        End Set
    End Property

    Public Property KulturKategorie As KulturKategorie
        Get
            Return Daten.KulturKategorie
        End Get
        Set(value As KulturKategorie)
            Daten.KulturKategorie = value
        End Set
    End Property

    ''' <summary>
    ''' The flags are set only as side effects of IDataErrorInfo.Item, so this stays False until the
    ''' binding engine has queried all four columns.
    ''' </summary>
    Public ReadOnly Property DatenOK As Boolean
        Get
            Return bName And bPSCode And bKat And bECgruppe
        End Get
    End Property
    Private bName As Boolean
    Private bPSCode As Boolean
    Private bKat As Boolean
    Private bECgruppe As Boolean

    Public Property BBCHgruppe As StammdatenMaster.StammdatenElement
        Get
            ' Maps the stored ECGruppe id to its BBCH element; the setter stores that element's Id
            ' back.
            Return DModell.Stammdaten.BBCHtyp.GetElement(Daten.ECGruppe)

        End Get
        Set(value As StammdatenMaster.StammdatenElement)
            Daten.ECGruppe = value.Id
        End Set
    End Property

    ''' <summary>
    ''' The checks are: Name with at least 4 characters; PSCode of exactly 5 characters that exists
    ''' in PSKultur; a category chosen; and ECGruppe above 0. DatenOK is raised on every query so
    ''' bindings on it, such as an OK button, follow each validation result.
    ''' </summary>
    Public ReadOnly Property Item(columnName As String) As String Implements ComponentModel.IDataErrorInfo.Item
        Get
            Dim W As String = ""
            Select Case columnName
                Case "Name"
                    If Not String.IsNullOrWhiteSpace(Name) AndAlso Name.Length > 3 Then
                        bName = True
                    Else
                        bName = False
                        W = "Eingabe erforderlich"
                    End If
                Case "PSCode"
                    If Not String.IsNullOrWhiteSpace(PSCode) AndAlso PSCode.Length = 5 Then
                        If DModell.Stammdaten.PSKultur.GetElement(PSCode) IsNot Nothing Then
                            bPSCode = True
                        Else
                            bPSCode = False
                            W = "Code unbekannt / ungültig"
                        End If
                    Else
                        bPSCode = False
                        W = "Eingabe erforderlich"
                    End If

                Case "KulturKategorie"
                    If KulturKategorie IsNot Nothing Then
                        bKat = True
                    Else
                        bKat = False
                        W = "Bitte wählen"
                    End If
                Case "BBCHgruppe"
                    If Daten.ECGruppe > 0 Then
                        bECgruppe = True
                    Else
                        bECgruppe = False
                        W = "Eintrag wählen"
                    End If

            End Select
            OnPropertyChanged("DatenOK")
            Return W
        End Get

    End Property
    Public Property BereichsListe As New ListCollectionView(DModell.Stammdaten.KulturKategorie.GetList)

    Private Class KGruppenFilter
        Private Gruppenliste As List(Of Integer) = New List(Of Integer) From {1, 2, 3, 4, 5, 7, 8}
        Public Function Filter(item As Object) As Boolean
            Dim BeziehungsItem = TryCast(item, KulturKategorie)
            If BeziehungsItem IsNot Nothing Then
                Return Gruppenliste.Contains(BeziehungsItem.Id)

            End If
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Only per-column errors are reported; there is no object-level error text.
    ''' </summary>
    Public ReadOnly Property [Error] As String Implements ComponentModel.IDataErrorInfo.Error
        Get
            Return Nothing
        End Get
    End Property
End Class
End Namespace
