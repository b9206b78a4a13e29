' Two WPF view models for a product record and its indications. VMIndikation wraps one indication
' and validates its fields through ItemCheck and the IDataErrorInfo indexer. Each check stores its
' result in a per-field flag, and DatenOK combines those flags. VMPSlistElement wraps a product
' and exposes its indications through a lazily created ListCollectionView. A nested filter object
' decides which indications show in that view, using the crop groups found in fields and sets of
' the current harvest year. SetFilterModus changes the filter mode and reapplies the filter so the
' view re-evaluates its items.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Media
Imports Datenmodel
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.Saetze
Imports Datenmodel.GrundDaten.Schlaege
Imports Datenmodel.Stammdaten
Imports Datenmodel.Stammdaten.PSKulturen

Namespace Betriebsmittel
    Public Class VMIndikation
        Inherits ViewModellMaster
        Implements IDataErrorInfo
        Public Property Daten As PsIndikation
        Public Property PSMittel As PsMittel

        ''' <summary>
        ''' Each flag holds the result of the last check of one field. They start False, so DatenOK
        ''' stays False until every field has passed a check at least once, unless the record comes
        ''' from the list.
        ''' </summary>
        Private bName As Boolean

        Private bKultur As Boolean

        Private bWZ As Boolean

        Private bArt As Boolean

        Private bAnz As Boolean

        Private bJahr As Boolean

        Private bRegel As Boolean

        Public ReadOnly Property DatenOK As Boolean
            Get
                ' Records taken from the list are never blocked by validation, whatever the flags
                ' hold.
                If AusListe Then
                    Return True
                End If
                Return bName And bKultur And bWZ And bArt And bAnz And bJahr And bRegel
            End Get
        End Property

        Public Property Zulassungasrten As Object

        ''' <summary>
        ''' The crop list starts empty and is filled from outside. The view shows it sorted by Name,
        ''' for selection in the XAML.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            KulturListe = New ObjectModel.ObservableCollection(Of PSKultur)
            KulturView = New ListCollectionView(KulturListe)
            KulturView.SortDescriptions.Add(New SortDescription("Name", ComponentModel.ListSortDirection.Ascending))
        End Sub

        ''' <summary>
        ''' implementiert um die Auswahl der Kultur im XAML zu ermöglichen
        ''' </summary>
        ''' <returns></returns>
        Public Property KulturListe As ObjectModel.ObservableCollection(Of PSKultur)
        Public Property KulturView As ListCollectionView

        ''' <summary>
        ''' Only the first assignment is read. For example, setting "X" clears all assignments and
        ''' adds one that points to the crop looked up by "X", so the getter then returns that
        ''' crop's Id. An empty list yields Nothing.
        ''' </summary>
        Public Property Kultur As String
            Get
                If Daten.KulturListe.Count = 0 Then
                    Return Nothing
                Else
                    Return Daten.KulturListe.Item(0).PSKultur.Id
                End If
            End Get
            Set(ByVal value As String)
                Daten.KulturListe.Clear()
                Daten.KulturListe.Add(New Datenmodel.KulturZuOrdnungen.KulturZuOrdnung(DModell.Betriebsmittel.KulturZuodrdnungen) With {.PSKultur = DModell.Stammdaten.PSKultur.GetElement(value), .Indikation = Daten})


            End Set
        End Property

        ''' <summary>
        ''' Validates the named field of Daten, updates the matching flag, and returns an error text
        ''' or an empty string. Unknown column names leave all flags unchanged. Kultur is checked in
        ''' the indexer instead.
        ''' </summary>
        Public Function ItemCheck(columnName As String) As String
            Dim Meldung As String
            Meldung = ""
            Select Case columnName
                Case "Name"
                    bName = Prüfen.WertCheck(Daten.Name, Meldung, 3, False, False, Nothing, 0, False)
                Case "Wartezeit"
                    ' A waiting time is required only for records not taken from the list.
                    If Not AusListe AndAlso String.IsNullOrWhiteSpace(Daten.Wartezeit) Then
                        bWZ = False
                        Meldung = "Eingabe erforderlich"
                    Else
                        bWZ = True
                    End If
                Case "Zulassungsart"
                    ' A Zulassungsart of 0 counts as not set.
                    If Daten.Zulassungsart = 0 Then
                        bArt = False
                        Meldung = "festlegn"
                    Else
                        bArt = True
                    End If
                Case "MaxAnwendung"
                    bAnz = Prüfen.WertCheck(Daten.MaxAnwendung, Meldung, 0, True, False, Nothing, 0, False)
                Case "MaxKultur"
                    bJahr = Prüfen.WertCheck(Daten.MaxKultur, Meldung, 0, True, False, Nothing, 0, False)
                Case "Regelmenge"
                    ' The value passes when it is non-blank, starts with a digit and contains "/".
                    ' For example, "2 l/ha" passes, "l/ha" fails on its first character, and "2 l"
                    ' fails for lack of "/". AndAlso stops before Substring when the text is
                    ' blank.
                    If Not String.IsNullOrWhiteSpace(Daten.Regelmenge) AndAlso IsNumeric(Daten.Regelmenge.Substring(0, 1)) AndAlso Daten.Regelmenge.Contains("/") Then
                        bRegel = True
                    Else
                        bRegel = False
                        Meldung = "Eingabe fehlerhaft"
                    End If
            End Select
            ' Raised after every check so that bindings on DatenOK re-read the combined flags.
            OnPropertyChanged("DatenOK")
            Return Meldung
        End Function

#Region "allgmein verfügbar"
        Public ReadOnly Property AusListe As Boolean
            Get
                Return Daten.AusPSMliste
            End Get
        End Property

        Public ReadOnly Property IsEnable As Boolean
            Get
                Return Not Daten.AusPSMliste
            End Get
        End Property
#End Region

#Region "bearbeiten"
        ''' <summary>
        ''' Only "Kultur" is checked here. Any other column name returns an empty message, meaning
        ''' no error.
        ''' </summary>
        Default Public ReadOnly Property Item(columnName As String) As String Implements IDataErrorInfo.Item
            Get
                Dim Meldung As String
                Meldung = ""
                Select Case columnName
                    Case "Kultur"
                        If Not AusListe AndAlso String.IsNullOrWhiteSpace(Kultur) Then
                            bKultur = False
                            Meldung = "Kultur wählen"
                        Else
                            bKultur = True
                        End If
                End Select
                OnPropertyChanged("DatenOK")
                Return Meldung
            End Get

        End Property


        ''' <summary>
        ''' No object-level error is ever reported. Only per-field messages exist.
        ''' </summary>
        Public ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
            Get
                Return Nothing
            End Get
        End Property

#End Region
    End Class

    Public Class VMPSlistElement
        Inherits ViewModellMaster
        Public Property Daten As PsMittel

        Private _IsExpanded As Boolean
        Public Property IsExpanded As Boolean
            Get
                Return _IsExpanded
            End Get
            Set(ByVal value As Boolean)
                _IsExpanded = value
                OnPropertyChanged("IsExpanded")
            End Set
        End Property

        ''' <summary>
        ''' The crop groups are computed once and then cached. Groups come first from fields of the
        ''' current year, via their main crop. Groups from displayed sets whose field is in the
        ''' current year are added after that. Only groups with a PSHierarchie are kept. Contains
        ''' prevents duplicates between the two sources. The setter replaces the cache.
        ''' </summary>
        Private _KGruppen As List(Of KulturGruppen.KulturGruppe)
        Public Property KGruppen As List(Of KulturGruppen.KulturGruppe)
            Get
                If _KGruppen Is Nothing Then
                    Dim KGTall As New List(Of KulturGruppen.KulturGruppe)

                    'nach PSMitteln kann nur im akt Jahr gesucht werden.
                    Dim gruplist = (From S As Schlag In DModell.Grunddaten.Schlaege.SchlagListe.Values
                                    Where S.Erntejahr = DModell.AktuellesJahr
                                    Group S By Kulturgruppe = S.Hauptkultur.Kulturgruppe Into Gruppe = Group Select Kulturgruppe, Gruppe).ToList

                    For Each KG In gruplist
                        If KG.Kulturgruppe.PSHierarchie IsNot Nothing Then KGTall.Add(KG.Kulturgruppe)
                    Next
                    Dim Saetze = (From Satz As Satz In DModell.Grunddaten.SatzDaten.SatzListe.Values
                                  Where If(Satz.Schlag IsNot Nothing AndAlso Satz.Schlag.Erntejahr = DModell.AktuellesJahr, True, False) And Satz.Anzeigen
                                  Group Satz By Kulturgruppe = Satz.Kultur.Kulturgruppe Into Gruppe = Group Select Kulturgruppe, Gruppe)

                    For Each KG In Saetze
                        If Not KGTall.Contains(KG.Kulturgruppe) AndAlso KG.Kulturgruppe.PSHierarchie IsNot Nothing Then KGTall.Add(KG.Kulturgruppe)
                    Next
                    _KGruppen = KGTall
                End If
                Return _KGruppen
            End Get
            Set(ByVal value As List(Of KulturGruppen.KulturGruppe))
                _KGruppen = value
            End Set
        End Property

        Private _Bestand As Double?
        Public Property Bestand As Double?
            Get
                Return _Bestand
            End Get
            Set(ByVal value As Double?)
                _Bestand = value
                OnPropertyChanged("Bestand")
            End Set
        End Property

        ''' <summary>
        ''' The colour text is parsed by the WPF ColorConverter, so a named colour or a hex value
        ''' works. A missing value gives a transparent brush. A new brush is created on each read.
        ''' </summary>
        Public ReadOnly Property BackGround As Media.SolidColorBrush
            Get
                If Daten.ZulassungsFarbewert IsNot Nothing Then
                    Dim TempColor = CType(ColorConverter.ConvertFromString(Daten.ZulassungsFarbewert), Color)
                    Return New Media.SolidColorBrush(TempColor)
                Else
                    Return New Media.SolidColorBrush(Colors.Transparent)
                End If
            End Get
        End Property


        ''' <summary>
        ''' die Indikationen des Mittels sollen standardmäßig gefiltert sein:
        ''' nach UG, Kulturgruppe und Flag Anzeigen
        ''' der Filter kann durch UserElemente abgeschaltet werden.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>Um die Anpassungen nicht bis in die Oberfläche durchzustechen wird die Filteroption nur von aussen ange triggert</remarks>
        Private _IndikationenView As ListCollectionView
        ''' <summary>
        ''' UG and KGruppen must be set on the filter before it is attached, because Filter loops
        ''' over KGruppen. FiltereIndikationen reads this property again, but the field is already
        ''' assigned at that point, so no second view is created.
        ''' </summary>
        Public ReadOnly Property IndikationenView As ListCollectionView
            Get
                If _IndikationenView Is Nothing Then
                    _IndikationenView = New ListCollectionView(Daten.Indikationen)
                    'Filterparameter setzen:
                    IndiFilter.UG = DModell.ProgrammConfig.OGS
                    IndiFilter.KGruppen = KGruppen
                    FiltereIndikationen()
                End If
                Return _IndikationenView
            End Get
        End Property

        Private Class IndikationenFilter
            Public Property Filtermodus As FilterModi = FilterModi.Aktiv
            Public UG As Boolean
            Public KGruppen As List(Of KulturGruppen.KulturGruppe)
            ''' <summary>
            ''' An item is rejected if it is not an indication. It is also rejected if it is under
            ''' glass while UG is False. In mode Aktiv only displayed indications pass, and in
            ''' Ausgeblendet only hidden ones pass. Any other mode ignores the display flag. A
            ''' remaining item is accepted if one of its assigned crops lies in a PSHierarchie of
            ''' the crop groups. Otherwise it is accepted only for stored-product protection.
            ''' </summary>
            Public Function Filter(item As Object) As Boolean
                Dim Ind As Datenmodel.Betriebsmittel.PsIndikation = TryCast(item, Datenmodel.Betriebsmittel.PsIndikation)
                If Ind IsNot Nothing Then
                    If UG = False AndAlso Ind.UnterGlas Then Return False
                    If Filtermodus = FilterModi.Aktiv AndAlso Not Ind.Anzeigen Then Return False
                    If Filtermodus = FilterModi.Ausgeblendet AndAlso Ind.Anzeigen Then Return False
                    For Each K As KulturGruppen.KulturGruppe In KGruppen
                        For Each Kult As Datenmodel.Stammdaten.PSKulturen.PSKultur In K.PSHierarchie.Values
                            For Each z As KulturZuOrdnungen.KulturZuOrdnung In Ind.KulturListe
                                ' "Is" compares references, so the assignment must hold the same
                                ' crop instance as the hierarchy, not just an equal one.
                                If z.PSKultur Is Kult Then Return True
                            Next

                        Next
                    Next
                    ' Stored-product protection indications pass even when no crop group matches.
                    If Ind.PSmittel.Vorratsschutz Then Return True

                End If
                Return False
            End Function
        End Class
        Private IndiFilter As New IndikationenFilter

        ''' <summary>
        ''' The mode is stored first, so that the reapplied filter already uses it.
        ''' </summary>
        Public Sub SetFilterModus(modus As FilterModi)
            IndiFilter.Filtermodus = modus
            FiltereIndikationen()
        End Sub

        Public Sub FiltereIndikationen()
            ' Assigning the Filter property makes the view re-evaluate all items, even when the
            ' same delegate is assigned again.
            IndikationenView.Filter = AddressOf IndiFilter.Filter
        End Sub

        Public ReadOnly Property ShowIndikationExpander As Boolean
            Get
                ' Count reflects the filtered view, so a product whose indications are all
                ' filtered out still shows the expander if it is a parallel import.
                Return IndikationenView.Count > 0 OrElse Daten.IstParallelImport
            End Get
        End Property

        Public Property Gewählt As Boolean

        Public Property Parent As PSMittelVW

        Public ReadOnly Property Referenzmittel As PsMittel
            Get
                Return Daten.ReferenzMittel
            End Get
        End Property

    End Class
End Namespace
