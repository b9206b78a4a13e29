' Backs a modal dialog that edits one planting set (Satz) of a field, with most properties reading
' and writing the Daten object directly. The constructor fills the previous-crop list and attaches
' filters to the crop and crop-pause views, and ShowSatzEdit then creates the sketch control,
' picks one of two windows by the field's main crop and, when the user confirms, saves geodata,
' the field and the set. Validation runs through IDataErrorInfo: ItemCheck sets one Boolean flag
' per checked property and raises DatenOK, which combines those flags with one rule when
' IstErdbeere is set and another otherwise. Daten must be assigned before the view model is bound
' or ShowSatzEdit is called.
Imports System.ComponentModel
Imports System.Windows
Imports MapViewer
Imports Datenmodel
Imports System.Windows.Data
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.Kulturen
Imports Datenmodel.GrundDaten.Saetze
Imports Datenmodel.Betriebsmittel

Public Class vmGemueseSatz
    Inherits ViewModellMaster
    Implements IDataErrorInfo

    Public Property Daten As Satz

    Friend WithEvents ucSkizzen As ucSkizzenErstellen

    ''' <summary>
    ''' Placeholder crop that heads the previous-crop list. It is matched by reference with Is, and
    ''' the VorKultur property maps it to Nothing in Daten.Vorkultur and back, so it is never
    ''' written into the data.
    ''' </summary>
    Private ErsteKultur As Datenmodel.GrundDaten.Kulturen.Kultur = New Datenmodel.GrundDaten.Kulturen.Kultur(Nothing) With {.Name = "Erste Gemüsekultur"}

    Public Sub New()
        ' The placeholder is added first so it stays on top, ahead of the crops sorted by name.
        VorFruchtListe.Add(ErsteKultur)
        ' Takes only crops marked Anzeigen whose group exists and whose category key is "G", in
        ' order of name.
        For Each K As Datenmodel.GrundDaten.Kulturen.Kultur In From K1 In DModell.Grunddaten.Kulturen.KulturListe.Values Where K1.Anzeigen AndAlso K1.Kulturgruppe IsNot Nothing AndAlso K1.Kulturgruppe.KulturKategorie.Key = "G" Order By K1.Name
            VorFruchtListe.Add(K)
        Next
        Dim KulturFilterObj = New KulturFilter
        KulturFilterObj.DModell = DModell
        ' VorKulturen is left False here, so the extra group check inside KulturFilter does not
        ' apply to this view.
        KulturView.Filter = AddressOf KulturFilterObj.Filter
        ' Sorting by name lives in the view, so the underlying collection keeps its own order.
        KulturView.SortDescriptions.Add(New ComponentModel.SortDescription("Name", System.ComponentModel.ListSortDirection.Ascending))
        Dim KulturPausenFilterObj = New KulturPausenFilter
        ' Hides crop-pause entries whose Gruppe equals 1.
        KulturPausenView.Filter = AddressOf KulturPausenFilterObj.Filter
    End Sub

    ReadOnly Property GeoDaten As GeoDaten.GeoData
        Get
            ' ucSkizzen is created only in ShowSatzEdit, so GeoDaten and HatGeoDaten may be read
            ' only after that call.
            Return ucSkizzen.GeoDaten
        End Get
    End Property

    ReadOnly Property HatGeoDaten As Boolean
        Get
            Return GeoDaten IsNot Nothing
        End Get
    End Property


    ''' <summary>
    ''' Writes Unterglas and raises the change for IsGeschuetzt, the read-only mirror that other
    ''' bindings watch; no change is raised for Geschuetzt itself.
    ''' </summary>
    Property Geschuetzt As Boolean
        Get
            Return Daten.Unterglas
        End Get
        Set(value As Boolean)
            Daten.Unterglas = value
            OnPropertyChanged("IsGeschuetzt")
        End Set
    End Property
    ReadOnly Property IsGeschuetzt As Boolean
        Get
            Return Daten.Unterglas
        End Get
    End Property


    ''' <summary>
    ''' Assigned only in the AltId 67 branch of ShowSatzEdit and stays Nothing for every other main
    ''' crop.
    ''' </summary>
    Public Property SortenView As ListCollectionView



    ''' <summary>
    ''' Shows the dialog modally and returns True after saving when it is confirmed. It returns
    ''' False without saving on cancel, but edits already made through the setters remain in the
    ''' in-memory Daten.
    ''' </summary>
    Public Function ShowSatzEdit() As Boolean

        ucSkizzen = New ucSkizzenErstellen
        ucSkizzen.Schlag = Daten.Schlag
        ucSkizzen.GeoDaten = Daten.GeoDaten

        Dim SWin As Window

        ' The main crop's AltId picks the window and the sort list; only this branch sets
        ' IstErdbeere, which switches the DatenOK rule.
        If Daten.Schlag.Hauptkultur.AltId = 67 Then
            SortenView = New ListCollectionView(DModell.Betriebsmittel.Saatgut.SortenListe.DataCollection)
            Dim SortenFilterObj = New SortenFilter(DModell)

            SortenView.Filter = AddressOf SortenFilterObj.Filter
            SortenView.SortDescriptions.Add(New ComponentModel.SortDescription("Name", System.ComponentModel.ListSortDirection.Ascending))
            SWin = New fwpSatzErdbeeren
            IstErdbeere = True
        Else
            SWin = New fwpGemueseSatz
        End If

        ' Binding the window to this instance lets its validation go through the indexer and
        ' ItemCheck.
        SWin.DataContext = Me
        SWin.Owner = DModell.MainWindow

        If SWin.ShowDialog = True Then
            ' GeoDaten comes from the sketch control, so it reflects what the user drew, not the
            ' value copied in at the start.
            If GeoDaten IsNot Nothing Then
                GeoDaten.Name = Daten.Name
                GeoDaten.Datum = Now
                GeoDaten.Speichern(True, True, Nothing)
                Daten.GeoDaten = GeoDaten
                ' The field's flag is set and the field saved only once, when the flag was still
                ' False.
                If Daten.Schlag.TeilschlagSkizzen = False Then
                    Daten.Schlag.TeilschlagSkizzen = True
                    Daten.Schlag.Speichern(True, True, Nothing)
                End If

            Else
                Daten.GeoDaten = Nothing
            End If
            ' The set is saved in both branches, after its geodata reference is updated.
            Daten.Speichern(True, True, Nothing)
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' True when the field's main crop is a container or its NutzNummer is above zero, and the
    ''' stored previous crop is not the placeholder. It decides whether ItemCheck requires a
    ''' previous crop.
    ''' </summary>
    ReadOnly Property IstFolgeKultur As Boolean
        Get
            Return (Daten.Schlag.Hauptkultur.IstContainer OrElse Daten.Schlag.NutzNummer > 0) AndAlso (Daten.Vorkultur IsNot ErsteKultur)
        End Get
    End Property

    ''' <summary>
    ''' Updated only by the VorKultur setter, so it starts False whatever the loaded data holds.
    ''' </summary>
    Property ZeigeFolgeInfos As Boolean
    Property VorKultur() As Datenmodel.GrundDaten.Kulturen.Kultur
        Get
            ' A stored Nothing is shown as the placeholder entry, so the selection matches an item
            ' in VorFruchtListe.
            Return If(Daten.Vorkultur Is Nothing, ErsteKultur, Daten.Vorkultur)
        End Get
        Set(ByVal Value As Datenmodel.GrundDaten.Kulturen.Kultur)
            If Value Is ErsteKultur Then
                Daten.Vorkultur = Nothing
                ZeigeFolgeInfos = False
            Else
                Daten.Vorkultur = Value
                ZeigeFolgeInfos = True
            End If
            OnPropertyChanged("ZeigeFolgeInfos")
        End Set
    End Property


    ''' <summary>
    ''' Filled in the constructor; as an ObservableCollection it passes those additions on to
    ''' VorkulturView.
    ''' </summary>
    Public Property VorFruchtListe As New ObjectModel.ObservableCollection(Of Datenmodel.GrundDaten.Kulturen.Kultur)

    ''' <summary>
    ''' The field initializer builds this view before the constructor body fills VorFruchtListe, and
    ''' the view picks up the items through collection-change notification.
    ''' </summary>
    Public Property VorkulturView() As ListCollectionView = New ListCollectionView(VorFruchtListe)



    ''' <summary>
    ''' Wraps the full crop list; the filter and name sort are attached in the constructor.
    ''' </summary>
    Public Property KulturView As ListCollectionView = New ListCollectionView(DModell.Grunddaten.Kulturen.KulturListe.DataCollection)

    ''' <summary>
    ''' Decides which crops may be chosen for the set; an instance needs DModell assigned before
    ''' Filter is called.
    ''' </summary>
    Public Class KulturFilter
        Public DModell As Datenmodel.Daten
        Public VorKulturen As Boolean
        Public Function Filter(item As Object) As Boolean
            Dim AktKultur As Datenmodel.GrundDaten.Kulturen.Kultur = TryCast(item, Datenmodel.GrundDaten.Kulturen.Kultur)
            Dim RetVal As Boolean
            ' Items that are not a Kultur, or have no group, are rejected because RetVal keeps its
            ' default False.
            If AktKultur IsNot Nothing AndAlso AktKultur.Kulturgruppe IsNot Nothing Then
                Dim Kategorie As String = AktKultur.Kulturgruppe.KulturKategorie.Key
                ' Each later test runs only while RetVal is still False, then two gates may
                ' reject. For example, a category "A" crop with SatzAlle on passes, but it is
                ' dropped if IstContainer is True or Anzeigen is False.
                RetVal = Kategorie = "G" OrElse Kategorie = "H"
                If Not RetVal AndAlso DModell.ProgrammConfig.SatzAlle Then RetVal = Kategorie = "A"
                ' Compares the crop's group by reference with the group looked up through the key
                ' function for value 35.
                If Not RetVal AndAlso DModell.ProgrammConfig.OGS Then RetVal = AktKultur.Kulturgruppe Is DModell.Grunddaten.KulturGruppen.GetElement(Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.KulturGruppe, 35, Nothing).Value)
                If Not RetVal AndAlso VorKulturen Then RetVal = AktKultur.Kulturgruppe Is DModell.Grunddaten.KulturGruppen.GetElement(Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.KulturGruppe, 67, Nothing).Value)
                If AktKultur.IstContainer Then RetVal = False
                If RetVal Then RetVal = AktKultur.Anzeigen
            End If
            Return RetVal
        End Function
    End Class

    Public Class SortenFilter
        Public DModell As Datenmodel.Daten
        ''' <summary>
        ''' Resolved once in the constructor, so each Filter call is only a reference comparison.
        ''' </summary>
        Private Erdbeere As KulturGruppen.KulturGruppe
        Public Sub New(DM As Datenmodel.Daten)
            DModell = DM
            Erdbeere = DModell.Grunddaten.KulturGruppen.GetElement(Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.KulturGruppe, 67, Nothing).Value)
        End Sub
        Public Function Filter(item As Object) As Boolean
            Dim AktSorte As Sorten.Sorte = TryCast(item, Sorten.Sorte)
            Dim RetVal As Boolean = (AktSorte IsNot Nothing AndAlso AktSorte.KulturGruppe Is Erdbeere)
            ' A sort passes only when its group is that resolved group and it is marked Anzeigen.
            Return RetVal And AktSorte.Anzeigen
        End Function
    End Class

    Public Class KulturPausenFilter
        Public Function Filter(item As Object) As Boolean
            Dim AktPause As Stammdaten.KulturPause.KulturPauseItem = TryCast(item, Stammdaten.KulturPause.KulturPauseItem)
            Return (AktPause IsNot Nothing AndAlso AktPause.Gruppe <> 1)
        End Function
    End Class

    ReadOnly Property HatKeineBuchungen() As Boolean
        Get
            ' Counts the shown booking assignments that point to this very Satz by reference;
            ' every read scans the whole list.
            Return (From B In DModell.Buchungen.BuchungsZuordnungen.BuchungsZuordnungsListe.Values Where B.Anzeigen AndAlso B.Satz Is Daten).Count = 0
        End Get
    End Property

    ''' <summary>
    ''' WPF calls this for each bound property that validates on data errors; an empty string means
    ''' the value is valid.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal columnName As String) As String Implements System.ComponentModel.IDataErrorInfo.Item
        Get
            Return ItemCheck(columnName)
        End Get
    End Property

    ''' <summary>
    ''' Sets the flag that belongs to the column and returns the message; columns not listed return
    ''' "" and touch no flag.
    ''' </summary>
    Public Function ItemCheck(ByVal columnName As String) As String
        Dim Errortext = ""
        Select Case columnName
            Case "Sorte"
                If Sorte Is Nothing Then
                    bSorte = False
                    Errortext = "Sorte festlegen"
                Else
                    bSorte = True
                End If
            Case "ReihenAbstand"
                If DModell.ProgrammConfig.IstWelvavia Then
                    ' The spacing is validated only when IstWelvavia is set; otherwise the flag is
                    ' forced True.
                    bReiAbstand = Prüfen.WertCheck(ReihenAbstand, Errortext, 1, True, False, Nothing, 0, False)
                Else
                    bReiAbstand = True
                End If
            Case "PflanzAbstand"
                If DModell.ProgrammConfig.IstWelvavia Then
                    bPfaAbstand = Prüfen.WertCheck(PflanzAbstand, Errortext, 1, True, False, Nothing, 0, False)
                Else
                    bPfaAbstand = True
                End If
            Case "Kultur"
                If Daten.Kultur IsNot Nothing AndAlso Daten.Kultur.IstContainer Then
                    bKultur = False
                    Errortext = "Eintrag wählen"
                Else
                    bKultur = True
                End If
            Case "Flaeche"
                Dim SatzLimit As Double
                Dim uSumme As Double
                ' For a container main crop the limit is the whole field area. Otherwise the other
                ' shown sets are subtracted, leaving out this one by Id: a 10 ha field with other
                ' sets of 3 and 2.5 allows 4.5 for this set.
                If Daten.Schlag.Hauptkultur.IstContainer Then
                    SatzLimit = Daten.Schlag.Flaeche
                Else
                    If Daten.Schlag.SatzListe IsNot Nothing Then uSumme = (From S As Satz In Daten.Schlag.SatzListe Where S.Anzeigen AndAlso Not S.Id = Daten.Id).Sum(Function(S) S.Flaeche)
                    SatzLimit = Daten.Schlag.Flaeche - uSumme
                End If
                bFläche = Prüfen.WertCheck(Daten.Flaeche, Errortext, 0, True, False, SatzLimit, 0, False)
            Case "Ertrag"
                ' Yield is checked only for container main crops; otherwise it always counts as
                ' valid.
                If Daten.Schlag.Hauptkultur.IstContainer Then
                    bErtrag = Prüfen.WertCheck(Daten.Ertrag, Errortext, 0, True, False, Nothing, 0, False)
                Else
                    bErtrag = True
                End If
            Case "Vorkultur"
                ' A previous crop is required only for a follow-on crop.
                If IstFolgeKultur = False Then
                    bVorKultur = True
                Else
                    If Daten.Vorkultur Is Nothing Then
                        bVorKultur = False
                        Errortext = "Eintrag wählen"
                    Else
                        bVorKultur = True
                    End If
                End If

            Case "Name"
                bName = Prüfen.WertCheck(Daten.Name, Errortext, 3, False, False, Nothing, 0, False)
            Case "NminSpät"
                ' The two options exclude each other. When this flag and the other one disagree, a
                ' change is raised for the other property so WPF re-checks it and both show the
                ' same state; once both flags match, no further event is raised, which ends the
                ' back and forth.
                If NminSpät AndAlso ErnteresteAbgefahren Then
                    Errortext = "Widersprüchliche Angaben zu ""Die Vorfrucht wurde komplett abgefahren"" und ""Die Vorfrucht wurde vor mehr als 4 Wochen eingearbeitet"""
                    bNminSpät = False
                    If bErnteRest Then OnPropertyChanged("ErnteresteAbgefahren")
                Else
                    bNminSpät = True
                    If bErnteRest = False Then OnPropertyChanged("ErnteresteAbgefahren")
                End If
            Case "ErnteresteAbgefahren"
                If NminSpät AndAlso ErnteresteAbgefahren Then
                    Errortext = "Widersprüchliche Angaben zu ""Die Vorfrucht wurde komplett abgefahren"" und ""Die Vorfrucht wurde vor mehr als 4 Wochen eingearbeitet"""
                    bErnteRest = False
                    If bNminSpät Then OnPropertyChanged("NminSpät")
                Else
                    bErnteRest = True
                    If bNminSpät = False Then OnPropertyChanged("NminSpät")
                End If
            Case "HatGeoDaten"
                ' Geodata are required only for Symedex farms. DatenOK reads HatGeoDaten directly
                ' instead of a flag.
                If DModell.AktuellerBetrieb.IstSymedexBetrieb Then Errortext = If(HatGeoDaten, "", "Geodaten eintragen")
        End Select
        ' Raised after every check so controls bound to DatenOK refresh as soon as any field is
        ' validated.
        OnPropertyChanged("DatenOK")
        Return Errortext
    End Function

    Private Sub ucSkizzen_GeoDatenChanged() Handles ucSkizzen.GeoDatenChanged
        ' Makes WPF re-query HatGeoDaten, which also re-runs its check in ItemCheck.
        OnPropertyChanged("HatGeoDaten")
    End Sub

    Property Kultur As Datenmodel.GrundDaten.Kulturen.Kultur
        Set(ByVal Value As Datenmodel.GrundDaten.Kulturen.Kultur)
            Daten.Kultur = Value
            OnPropertyChanged("Kultur")
        End Set
        Get
            Return Daten.Kultur
        End Get
    End Property
    Private bKultur As Boolean

    ''' <summary>
    ''' Returns fixed text; only the per-column indexer carries real messages.
    ''' </summary>
    Public ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
        Get
            Return "Nix"
        End Get
    End Property

    Private bFläche As Boolean
    Private bName As Boolean
    Private bErnteRest As Boolean
    Private bNminSpät As Boolean
    Private IstErdbeere As Boolean = False
    Property Sorte As Sorten.Sorte
        Set(value As Sorten.Sorte)
            Daten.Sorte = value
            ' Choosing a sort also overwrites the set's name with the sort's name.
            If value IsNot Nothing Then Daten.Name = value.Name
        End Set
        Get
            Return Daten.Sorte
        End Get
    End Property
    Property KulturPausenView() As ListCollectionView = New ListCollectionView(DModell.Stammdaten.KulturPause.GetList)
    Private bSorte As Boolean
    Private bReiAbstand As Boolean
    Private bPfaAbstand As Boolean
    Property ReihenAbstand As Double?
        Get
            Return Daten.Reihenabstand
        End Get
        Set(ByVal Value As Double?)
            Daten.Reihenabstand = Value
        End Set
    End Property
    Property PflanzAbstand As Double?
        Get
            Return Daten.Pflanzabstand
        End Get
        Set(ByVal Value As Double?)
            Daten.Pflanzabstand = Value
        End Set
    End Property
    ''' <summary>
    ''' Flags that start False keep this False until their bound field has been checked at least
    ''' once.
    ''' </summary>
    ReadOnly Property DatenOK As Boolean
        Get
            If IstErdbeere Then
                ' Strawberry sets ignore crop, name, previous crop and the Nmin options. Spacings
                ' count only under IstWelvavia.
                Return bSorte And bFläche And bErtrag And If(DModell.ProgrammConfig.IstWelvavia, bPfaAbstand And bReiAbstand, True)
            Else
                ' The spacing flags do not count here; geodata are needed only for Symedex farms,
                ' read straight from HatGeoDaten.
                Return bVorKultur And bErtrag And bFläche And bKultur And bName And bNminSpät And bErnteRest And If(DModell.AktuellerBetrieb.IstSymedexBetrieb, HatGeoDaten, True)
            End If
        End Get
    End Property

    ''' <summary>
    ''' These two start True, so they do not block DatenOK when their check never runs, such as in
    ''' the IstErdbeere dialog.
    ''' </summary>
    Dim bVorKultur As Boolean = True
    Dim bErtrag As Boolean = True
    Property ErnteresteAbgefahren As Boolean
        Get
            Return Daten.ErnteRestVKweg
        End Get
        Set(ByVal Value As Boolean)
            Daten.ErnteRestVKweg = Value
        End Set
    End Property

    Property NminSpät As Boolean
        Get
            Return Daten.NminSpät
        End Get
        Set(ByVal Value As Boolean)
            Daten.NminSpät = Value
        End Set
    End Property

End Class
