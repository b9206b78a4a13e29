' Assigns one crop, yield and set of flags to every plot in SchlagListe at once. Setting
' AktuelleKultur derives default values for the other fields and raises their change notifications
' itself. The IDataErrorInfo indexer validates the crop and a pair of mutually exclusive flags,
' storing the outcome in three flags that DatenOK combines. ShowFormular filters and sorts
' KulturView and shows the dialog modally. On confirmation it writes the values onto each plot and
' runs all resulting save queries in a single DModell.Query call.
Imports System.ComponentModel
Imports System.Windows.Data
Imports Datenmodel
Imports DatenVerwaltung.Schlaege.Vm
Imports DatenVerwaltung.ViewModellMaster
Imports ServicesVB
Public Class VmWeiterNutzungSammel
    Inherits ViewModellMaster
    Implements IDataErrorInfo

#Region "Properties"
    Public Property SchlagListe As New ObjectModel.ObservableCollection(Of Datenmodel.GrundDaten.Schlaege.Schlag)
    ''' <summary>
    ''' The view covers the full crop collection; ShowFormular adds the display filter and the name
    ''' sort.
    ''' </summary>
    Public Property KulturView As New ListCollectionView(DModell.Grunddaten.Kulturen.KulturListe.DataCollection)
    Private _AktuelleKultur As Datenmodel.GrundDaten.Kulturen.Kultur
    Property AktuelleKultur As GrundDaten.Kulturen.Kultur
        Get
            Return _AktuelleKultur
        End Get
        Set(value As Datenmodel.GrundDaten.Kulturen.Kultur)
            ' Example: a crop whose category key is "G" and that is not a Dauerkultur shows the
            ' vegetable extras and keeps both flags. Any other crop hides the extras and resets
            ' both flags to False. GemueseSatz becomes True for key "G" when the settings default
            ' asks for it, or for a container crop under the OGS configuration.
            _AktuelleKultur = value
            Ertrag = CInt(_AktuelleKultur.Ertrag)
            ZeigeGemueseZusatz = _AktuelleKultur.Kulturgruppe.KulturKategorie.Key = "G" AndAlso Not _AktuelleKultur.Dauerkultur
            If Not ZeigeGemueseZusatz Then
                ErnteresteAbgefahren = False
                NminSpaet = False
            End If
            GemueseSatz = False
            If _AktuelleKultur.Kulturgruppe.KulturKategorie.Key = "G" AndAlso DModell.AktuelleSettings.GemueseSatzErstellenVoreinstellung Then
                GemueseSatz = True
            End If
            If DModell.ProgrammConfig.OGS AndAlso _AktuelleKultur.IstContainer Then
                GemueseSatz = True
            End If

            ' The auto-properties below raise no notifications of their own, so the bound fields
            ' refresh only through these calls.
            OnPropertyChanged("Ertrag")
            OnPropertyChanged("ZeigeGemueseZusatz")
            OnPropertyChanged("NminSpaet")
            OnPropertyChanged("ErnteresteAbgefahren")
            OnPropertyChanged("GemueseSatz")

        End Set
    End Property

    Property Ertrag As Integer

    Property ZeigeGemueseZusatz As Boolean
    Property GemueseSatz As Boolean

    Property NminSpaet As Boolean
    Property ErnteresteAbgefahren As Boolean


    ''' <summary>
    ''' For each of the two conflicting flags, a change in validity raises PropertyChanged for the
    ''' partner so that its error is re-checked. Trace: with both flags True, each reports the
    ''' conflict. Unchecking NminSpaet sets bNminSpät True, and because bErnteRest is still False it
    ''' notifies ErnteresteAbgefahren. That re-check then sets bErnteRest True.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal columnName As [String]) As [String] Implements IDataErrorInfo.Item
        Get
            Dim isValid As [String] = ""

            Select Case columnName
                Case NameOf(AktuelleKultur)

                    If AktuelleKultur Is Nothing Then
                        isValid = "Kultur festlegen"
                        bKultur = False
                    Else
                        bKultur = True
                    End If

                Case NameOf(NminSpaet)
                    If NminSpaet AndAlso ErnteresteAbgefahren Then
                        isValid = "Widersprüchliche Angaben zu ""Die Vorfrucht wurde komplett abgefahren"" und ""Die Vorfrucht wurde vor mehr als 4 Wochen eingearbeitet"""
                        bNminSpät = False
                        If bErnteRest Then
                            OnPropertyChanged(NameOf(ErnteresteAbgefahren))
                        End If
                    Else
                        bNminSpät = True
                        If Not bErnteRest Then
                            OnPropertyChanged(NameOf(ErnteresteAbgefahren))
                        End If
                    End If

                Case NameOf(ErnteresteAbgefahren)
                    If NminSpaet AndAlso ErnteresteAbgefahren Then
                        isValid = "Widersprüchliche Angaben zu ""Die Vorfrucht wurde komplett abgefahren"" und ""Die Vorfrucht wurde vor mehr als 4 Wochen eingearbeitet"""
                        bErnteRest = False
                        If bNminSpät Then
                            OnPropertyChanged(NameOf(NminSpaet))
                        End If
                    Else
                        bErnteRest = True
                        If Not bNminSpät Then
                            OnPropertyChanged(NameOf(NminSpaet))
                        End If
                    End If
            End Select
            OnPropertyChanged(NameOf(DatenOK))
            Return isValid
        End Get
    End Property
    ''' <summary>
    ''' All three flags start False, so DatenOK stays False until every validated column has passed
    ''' at least once.
    ''' </summary>
    Dim bKultur, bNminSpät, bErnteRest As Boolean


    ReadOnly Property DatenOK As Object
        Get
            ' The result is a Boolean boxed as Object, True only when all three checks passed.
            Return bKultur And bNminSpät And bErnteRest
        End Get
    End Property

    ''' <summary>
    ''' There is no object-level error; errors are reported per property only.
    ''' </summary>
    Public ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
        Get
            Return ""
        End Get
    End Property
#End Region

    Private Class KulturFilter
        ''' <summary>
        ''' Only crops marked Anzeigen are listed, and items that are not a Kultur are hidden.
        ''' </summary>
        Function Filter(item As Object) As Boolean
            Dim k As GrundDaten.Kulturen.Kultur = TryCast(item, GrundDaten.Kulturen.Kultur)
            If k IsNot Nothing Then
                Return k.Anzeigen
            End If
            Return False
        End Function
    End Class

    Public Function ShowFormular() As Boolean
        Dim y As New KulturFilter
        KulturView.Filter = AddressOf y.Filter
        KulturView.SortDescriptions.Add(New SortDescription("Name", ListSortDirection.Ascending))

        Dim fw As New fwpWeiterNutzungSammel
        fw.DataContext = Me
        fw.Owner = DModell.MainWindow
        Dim qList As New List(Of Datenmodel.Datenbank.Query)
        ' ShowDialog returns a nullable Boolean, and Nothing counts as not confirmed, so nothing
        ' is written or saved on cancel.
        If fw.ShowDialog Then
            For Each s In Me.SchlagListe
                s.Hauptkultur = AktuelleKultur
                s.Ertrag = Ertrag
                s.NminSpaet = NminSpaet
                s.Satzanbau = GemueseSatz
                s.ErnterestVKweg = ErnteresteAbgefahren
                qList.AddRange(s.Speichern)
            Next
            ' Queries from all plots are run together, after every plot has been updated.
            DModell.Query(qList)
            Return True
        End If
        Return False
    End Function
End Class
