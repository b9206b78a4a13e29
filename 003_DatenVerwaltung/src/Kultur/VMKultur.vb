Imports System.ComponentModel
Imports System.Windows.Data
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.KulturGruppen
Imports Datenmodel.Stammdaten.KulturKategorien

Namespace Kultur
    ''' <summary>
    ''' One crop in the crop list and in the crop dialog (fwpKultur). Showing or hiding a crop is
    ''' saved at once.
    ''' </summary>
    Public Class VMKultur
        Inherits ViewModellMaster
        Implements IDataErrorInfo

        ''' <summary>
        ''' Must be set before any of the pass-through properties below are read, because they
        ''' dereference it without a check.
        ''' </summary>
        Public Property Daten As Kulturen.Kultur
        Public Property Parent As KulturenVW
        Public Property DirektEdit As Boolean
        ''' <summary>
        ''' Built during construction with Me, which is before an object initializer has set Daten
        ''' or Parent.
        ''' </summary>
        Public Property VMValnoniaKultur As New Global.ImExport.Valnonia.VmValnoniaKultur(Me)

        Public ReadOnly Property Id As Guid?
            Get
                Return Daten.Id
            End Get
        End Property

        Public ReadOnly Property Standard As Boolean
            Get
                Return Daten.Standard
            End Get
        End Property

        ''' <summary>
        ''' True when BWCode holds any non-whitespace text.
        ''' </summary>
        Public ReadOnly Property HatCode As Boolean
            Get
                Return Not String.IsNullOrWhiteSpace(Daten.BWCode)
            End Get
        End Property

        ''' <summary>
        ''' Every toggle writes straight to the crop and saves it at once; no separate save step
        ''' follows.
        ''' </summary>
        Public Property Anzeigen As Boolean
            Get
                Return Daten.Anzeigen
            End Get
            Set(value As Boolean)
                Daten.Anzeigen = value
                Daten.Speichern()
                OnPropertyChanged(NameOf(Anzeigen))
            End Set
        End Property

        ''' <summary>
        ''' Both views are built once per instance over the shared master lists. Filtering
        ''' KulturGruppenView therefore affects only this crop's dialog.
        ''' </summary>
        Public Property KategorieView As New ListCollectionView(DModell.Stammdaten.KulturKategorie.GetList)
        Public Property KulturGruppenView As New ListCollectionView(DModell.Grunddaten.KulturGruppen.KulturGruppenListe.DataCollection)

        Private _Kategorie As KulturKategorie
        ''' <summary>
        ''' The category limits the crop groups offered for the crop.
        ''' </summary>
        Public Property Kategorie As KulturKategorie
            Get
                Return _Kategorie
            End Get
            Set(value As KulturKategorie)
                _Kategorie = value
                ' The lambda reads _Kategorie each time it is evaluated and compares by reference,
                ' so only groups holding the very same category object remain. With Kategorie
                ' Nothing, only groups without a category show. Reassigning Filter makes the view
                ' refresh.
                KulturGruppenView.Filter = Function(G) CType(G, KulturGruppe).KulturKategorie Is _Kategorie
                OnPropertyChanged(NameOf(Kategorie))
            End Set
        End Property

        ''' <summary>Number of fields and sets of all years that grow this crop.</summary>
        Public Property Bestand As Integer

        Public Sub BestandRechnen()
            ' Counts by reference across all fields and sets, with no filter on year or deletion;
            ' for example, 2 fields plus 3 sets give 5. The value is not kept current on its own,
            ' so callers must run this again.
            Bestand = DModell.Grunddaten.Schlaege.SchlagListe.Values.Where(Function(S) S.Hauptkultur Is Daten).Count +
                      DModell.Grunddaten.SatzDaten.SatzListe.Values.Where(Function(S) S.Kultur Is Daten).Count
            OnPropertyChanged(NameOf(Bestand))
        End Sub

        ''' <summary>
        ''' Detaches the crop from the crop it was derived from.
        ''' </summary>
        Public Sub OnParentRemove()
            ' Both the link and its id are cleared so neither can restore the parent. Nothing is
            ' saved here. Raising the change for Daten refreshes bindings on its sub-properties.
            Daten.ParentKultur = Nothing
            Daten.ParentKulturID = Nothing
            OnPropertyChanged(NameOf(Daten))
        End Sub

#Region "Fehlerprüfung"
        ''' <summary>
        ''' Both flags start False and are set only when a binding asks for that column. DatenOK
        ''' therefore stays False until Name and Kulturgruppe have each been validated at least
        ''' once.
        ''' </summary>
        Private bName, bGruppe As Boolean
        Default Public ReadOnly Property Item(columnName As String) As String Implements IDataErrorInfo.Item
            Get
                Dim Ergebnis As String = ""
                Select Case columnName
                    ' Both binding paths run the same check, with a minimum length of 3 taken from
                    ' PrüfTyp.Name.
                    Case "Daten.Name", "Name"
                        bName = Prüfen.WertCheck(Daten.Name, Ergebnis, PrüfTyp.Name)
                    Case "Kulturgruppe"
                        bGruppe = Prüfen.ObjektCheck(Daten.Kulturgruppe, Ergebnis)
                End Select
                ' Raised from inside the getter so that anything bound to DatenOK follows every
                ' validation pass.
                OnPropertyChanged(NameOf(DatenOK))
                Return Ergebnis
            End Get
        End Property

        ''' <summary>
        ''' Name and Kulturgruppe wrap Daten so that bindings to these names reach the matching
        ''' IDataErrorInfo cases.
        ''' </summary>
        Public Property Name As String
            Get
                Return Daten.Name
            End Get
            Set(value As String)
                Daten.Name = value
                OnPropertyChanged(NameOf(Name))
            End Set
        End Property

        Public Property Kulturgruppe As KulturGruppe
            Get
                Return Daten.Kulturgruppe
            End Get
            Set(value As KulturGruppe)
                Daten.Kulturgruppe = value
                OnPropertyChanged(NameOf(Kulturgruppe))
            End Set
        End Property

        Public ReadOnly Property DatenOK As Boolean
            Get
                Return bName AndAlso bGruppe
            End Get
        End Property

        ''' <summary>
        ''' Always empty; errors are reported per column only.
        ''' </summary>
        Public ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
            Get
                Return ""
            End Get
        End Property
#End Region
    End Class
End Namespace
