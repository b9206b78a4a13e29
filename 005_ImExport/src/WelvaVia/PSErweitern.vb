' Loads supplementary plant-protection entries for an organisation from the server, shows them in
' a modal dialog and writes the selected ones into the data model on a background thread.
' ShowErweitern fills MittelListe through ZusatzlisteLaden, opens the window with this object as
' DataContext, and returns Resultat once the window closes. Abarbeiten runs Verarbeiten on its own
' thread. Verarbeiten sends each selected PSErweiterung down a branch chosen by its group code:
' update an existing product, create or refresh a farm-specific product, or create an additive.
' IndikationsdatenEintragen then links indications, restrictions and crop assignments to the
' product.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Data
Imports Datenmodel
Imports Datenmodel.Stuff
Imports System.Threading
Imports Newtonsoft.Json
Imports ImExport.Pflanzenschutz
Imports Datenmodel.Betriebsmittel


Namespace WelvaVia
''' <summary>
''' MittelView wraps the same MittelListe, so its filter and sort change only what is displayed.
''' Verarbeiten iterates MittelListe directly, so entries hidden by the filter are still visited.
''' </summary>
Public Class PSErweitern
    Inherits ViewModelMaster

    ''' <summary>
    ''' This is an auto-property whose setter raises no change event, so Verarbeiten raises it by
    ''' hand after switching the text to "Schließen".
    ''' </summary>
    Public Property ButtonText As String = "Abbrechen"
    Public Property MittelListe As New ObservableCollection(Of PSErweiterung)
    Public Property MittelView As New ListCollectionView(MittelListe)

    ''' <summary>
    ''' Resultat stays False unless Verarbeiten gets through its whole loop without an exception.
    ''' </summary>
    Private Resultat As Boolean
    Private EWFilter As New ErWeiterungFiltern
    ''' <summary>
    ''' The list is loaded before the window is created, so the bindings find it already filled.
    ''' ShowDialog blocks until the window closes, so the return value reflects any processing done
    ''' in the meantime.
    ''' </summary>
    Public Function ShowErweitern(Organisation As String, Zeitpunkt As Date) As Boolean
        ZusatzlisteLaden(Organisation, Zeitpunkt)
        Dim nWind As fwpWeitereMittel = New fwpWeitereMittel
        nWind.Owner = DModell.MainWindow
        nWind.DataContext = Me
        nWind.ShowDialog()
        Return Resultat
    End Function
    ''' <summary>
    ''' The organisation is sent as the "gruppe" parameter. On any status other than OK, the list
    ''' stays empty and the view gets no filter or sort.
    ''' </summary>
    Private Sub ZusatzlisteLaden(Organisation As String, Zeitpunkt As Date)
        Dim url As String = "PSListen/GetPSErgaenzungen"
        Dim Reaktion As HttpResult

        Dim Gruppe As New Dictionary(Of String, String)
        Gruppe.Add("gruppe", Organisation)
        Reaktion = Http.getHttp(url, Gruppe)
        If Reaktion.status = HttpStatus.OK Then
            Dim Ergänzungsliste As List(Of ListenPSErg) = JsonConvert.DeserializeObject(Reaktion.data, GetType(List(Of ListenPSErg)))
            For Each elem As ListenPSErg In Ergänzungsliste
                ' The comparison is strict. With Zeitpunkt at midnight, an entry whose Datenstand
                ' is exactly midnight is skipped, while one a minute later is kept.
                If elem.Datenstand > Zeitpunkt Then
                    ' Every loaded entry starts selected, so Verarbeiten processes all of them
                    ' unless the user clears Gewählt.
                    Dim PSInd As New PSErweiterung With {.PSErgä = elem, .Gewählt = True}
                    KulturenErmitteln(PSInd)
                    MittelListe.Add(PSInd)
                End If
            Next
            ' Filter and sort are attached after loading. The sort runs by the Gruppe and Mittel
            ' properties of PSErweiterung.
            MittelView.Filter = AddressOf EWFilter.Filter
            MittelView.SortDescriptions.Add(New SortDescription("Gruppe", ListSortDirection.Ascending))
            MittelView.SortDescriptions.Add(New SortDescription("Mittel", ListSortDirection.Ascending))
        End If

    End Sub

    ''' <summary>
    ''' Copies the text and period of each server indication into the display list. A null or empty
    ''' indication list leaves Indikationen empty.
    ''' </summary>
    Public Sub KulturenErmitteln(ByVal PSInd As PSErweiterung)
        If PSInd.PSErgä.Indikationen Is Nothing Then Exit Sub
        If PSInd.PSErgä.Indikationen.Count = 0 Then Exit Sub

        For Each eKult As ListenPSIndikation In PSInd.PSErgä.Indikationen
            Dim IndKult As New PSErweiterung.Indikation With {.IndiText = eKult.Indikation, .Zeitpunkt = eKult.Zeitraum}
            PSInd.Indikationen.Add(IndKult)
        Next

    End Sub

    ''' <summary>
    ''' Set True when processing starts and False only after the loop finishes. An exception leaves
    ''' it True, and as an auto-property it raises no change event.
    ''' </summary>
    Public Property InArbeit As Boolean

    ''' <summary>
    ''' Because IsBackground is True, the processing thread does not keep the process alive after
    ''' the application exits.
    ''' </summary>
    Public Sub Abarbeiten()
        InArbeit = True
        ImportThread = New Thread(AddressOf Verarbeiten)
        ImportThread.IsBackground = True
        ImportThread.Name = "Föko Weitere PSM"
        ImportThread.Start()
    End Sub
    ''' <summary>
    ''' ImportThread is assigned only in Abarbeiten, so this must run after Abarbeiten.
    ''' </summary>
    Public Sub Abbrechen()
        ImportThread.Abort()
    End Sub

    Private ImportThread As Thread
    Dim NeuWZID As Integer
    ''' <summary>
    ''' One shared instance serves every additive entry. Verarbeiten overwrites its category, id,
    ''' flag and name before each OnEinpflegen call.
    ''' </summary>
    Dim Zusatz As New ZusatzstoffAnlegen(True)
    ''' <summary>
    ''' Each selected item is marked InArbeit, handled according to its Gruppe, then marked done
    ''' with Value 100. An exception ends the loop: remaining items are skipped, items already saved
    ''' stay saved, and Resultat remains False.
    ''' </summary>
    Public Sub Verarbeiten()
        Try
            For Each elem As PSErweiterung In MittelListe
                If elem.Gewählt Then
                    elem.InArbeit = True
                    If elem.Gruppe = "PSL" Then 'Änderung
                        ' The product key comes from DBNummer alone. If no product has that key,
                        ' the entry changes nothing.
                        Dim nId As Guid = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Pflanzenschutzmittel, elem.PSErgä.DBNummer).Value
                        Dim MittelEint As DatenElemetMaster = DModell.Betriebsmittel.Pflanzenschutzmittel.GetElement(nId)
                        Dim dtMittel As Datenmodel.Betriebsmittel.PsMittel = MittelEint
                        If dtMittel IsNot Nothing AndAlso elem.PSErgä.Indikationen IsNot Nothing Then
                            For Each zInd In elem.PSErgä.Indikationen
                                IndikationsdatenEintragen(zInd, dtMittel)
                            Next
                        End If
                    ElseIf elem.Gruppe = "PSE" Then
                        ' Prefixing the business id and "E" keys these products per farm,
                        ' separately from the plain DBNummer key used by the PSL branch.
                        Dim pId As String = DModell.BetriebsId & "E" & elem.PSErgä.DBNummer
                        Dim nId As Guid = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Pflanzenschutzmittel, pId).Value
                        Dim MittelEint As Datenmodel.Betriebsmittel.PsMittel
                        ' Get or create. A new product receives a fresh id that is immediately
                        ' replaced by the computed one, so a later run finds it through
                        ' ContainsKey.
                        If DModell.Betriebsmittel.Pflanzenschutzmittel.PSListe.ContainsKey(nId) Then
                            MittelEint = DModell.Betriebsmittel.Pflanzenschutzmittel.GetElement(nId)
                        Else
                            MittelEint = New Datenmodel.Betriebsmittel.PsMittel(DModell.Betriebsmittel.Pflanzenschutzmittel)
                            MittelEint.CreateNewId()
                            MittelEint.Id = nId
                        End If

                        ' These fields are rewritten on every run, including for existing
                        ' products, so the server entry overrides any local edits.
                        MittelEint.Name = elem.PSErgä.Mittel
                        MittelEint.Beizmittel = elem.PSErgä.Beize
                        MittelEint.Datenstand = elem.PSErgä.Datenstand
                        MittelEint.EinsatzZeit = 8190
                        MittelEint.DosierEH = DModell.Stammdaten.DosierEH.getEinheit(elem.PSErgä.Dosiereinheit)
                        MittelEint.PreisEH = DModell.Stammdaten.PreisEH.getEinheit(elem.PSErgä.Dosiereinheit)
                        MittelEint.Gefahrenklasse = elem.PSErgä.GefahrenKlasse
                        MittelEint.ReferenzMittel = MittelEint
                        MittelEint.WirkbereichsWert = elem.PSErgä.WirkGruppe
                        MittelEint.Speichern(True, True)
                        If elem.PSErgä.Indikationen IsNot Nothing Then
                            For Each zInd As ListenPSIndikation In elem.PSErgä.Indikationen
                                IndikationsdatenEintragen(zInd, MittelEint)
                            Next
                        End If
                    ElseIf elem.Gruppe = "DEL" Then
                    Else
                        ' Every remaining group is handled as an additive. PH gets category 16384,
                        ' ZU gets 4096, and all others, STE included, get 1024.
                        If elem.Gruppe = "PH" Then
                            Zusatz.AktuelleKategorie = 16384
                        ElseIf elem.Gruppe = "ZU" Then
                            Zusatz.AktuelleKategorie = 4096
                        Else
                            Zusatz.AktuelleKategorie = 1024
                        End If
                        ' The additive key uses PSNummer, whereas the product branches use
                        ' DBNummer.
                        Zusatz.HandID = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Pflanzenschutzmittel, DModell.BetriebsId & "E" & elem.PSErgä.PSNummer).Value
                        Zusatz.Hand = True
                        Zusatz.MittelName = elem.Mittel
                        Zusatz.OnEinpflegen()

                    End If

                    elem.InArbeit = False
                    elem.Value = 100
                End If
            Next
            InArbeit = False
            ButtonText = "Schließen"
            OnPropertyChanged("ButtonText")
            Resultat = True
        Catch ex As Exception
            Datenmodel.Print.FehlerWindow(ex, "ImExport -> PSErweitern -> Einpflegen", 0)
        End Try
    End Sub

    ''' <summary>
    ''' Finds or creates the indication for one server indication, links its restrictions to the
    ''' product, then adds one crop assignment per known crop code.
    ''' </summary>
    Private Sub IndikationsdatenEintragen(ByVal Ind As ListenPSIndikation, ByVal PSMittel As Datenmodel.Betriebsmittel.PsMittel)
        ' For example, "ABC-DEF" becomes ["ABC", "DEF"]. An empty string still yields one empty
        ' element.
        Dim KulturListe() As String = Ind.Kulturen.Split("-"c)
        Dim AuflagenZugeordnet As Boolean
        ' Hyphens are removed from the approval number, so "0123-45" contributes "012345" after
        ' the business id and "E".
        Dim SerienID As Guid = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Indikation, DModell.BetriebsId & "E" & Ind.ZulaNr.Replace("-", "")).Value

        ' An existing indication is returned unchanged. Its fields are filled only when it is
        ' created below.
        Dim PSIndke As Datenmodel.Betriebsmittel.PsIndikation = (From Indka In DModell.Betriebsmittel.PSIndikationen.IndikationsListe.Values Where Indka.Id = SerienID).FirstOrDefault


        If PSIndke Is Nothing Then
            PSIndke = New Datenmodel.Betriebsmittel.PsIndikation(DModell.Betriebsmittel.PSIndikationen)
            PSIndke.CreateNewId()
            PSIndke.Id = SerienID
            PSIndke.PSmittel = PSMittel
            PSIndke.AusPSMliste = False
            PSIndke.Name = Ind.Indikation
            PSIndke.Hoehenbezug = Ind.Höhenbezug
            PSIndke.Regelmenge = Ind.RegelaufwandTEXT
            If Ind.MaxIndi.HasValue Then PSIndke.MaxAnwendung = Ind.MaxIndi.Value
            If Ind.MaxKult.HasValue Then PSIndke.MaxKultur = Ind.MaxKult.Value
            PSIndke.ZulassungNr = Ind.ZulaNr
            PSIndke.Wartezeit = Ind.Wartezeit
            PSIndke.Datenstand = Ind.Datenstand
            PSIndke.Zeitpunkt = Ind.Zeitraum
            PSIndke.AbstandEH = "D"
            PSIndke.Speichern(True, True)
        End If

        For Each Kult As String In KulturListe
            ' The flag limits restriction handling to the first pass. Because Split always returns
            ' at least one element, this runs exactly once per call, and the restrictions attach
            ' to the product rather than to the indication.
            If Not AuflagenZugeordnet Then
                AuflagenZugeordnet = True
                For Each Auflagen As String In Ind.Auflagen
                    ' Incoming codes use "_" where the restriction master data uses "-". Codes not
                    ' present there are skipped.
                    Auflagen = Auflagen.Replace("_", "-")
                    If DModell.Stammdaten.PSAuflage.MapObject.ContainsKey(Auflagen) Then
                        Dim AuflageElement As Stammdaten.StammdatenMasterString.StammdatenElementString = DModell.Stammdaten.PSAuflage.MapObject(Auflagen)
                        ' Duplicate check: an assignment counts as existing when it points to the
                        ' same restriction element and a product with the same id.
                        Dim ZuOrdnung As Datenmodel.Betriebsmittel.PSAuflagenZuordnungen.PSAuflagenZuordnung = (From A In DModell.Betriebsmittel.PSAuflagenZuordnungen.AuflagenListe.Values Where A.PSAuflage Is AuflageElement AndAlso A.PSMittel.Id = PSMittel.Id).FirstOrDefault

                        If ZuOrdnung Is Nothing Then
                            ZuOrdnung = New Datenmodel.Betriebsmittel.PSAuflagenZuordnungen.PSAuflagenZuordnung(DModell.Betriebsmittel.PSAuflagenZuordnungen)
                            ZuOrdnung.PSAuflage = AuflageElement
                            ZuOrdnung.PSMittel = PSMittel
                            ZuOrdnung.CreateNewId()
                            ZuOrdnung.Speichern(True, True)
                        End If
                    End If

                Next
            End If

            ' An existing assignment for this crop code and this exact indication object is reused
            ' without changes.
            Dim ZeitMitel As KulturZuOrdnungen.KulturZuOrdnung = (From Z In DModell.Betriebsmittel.KulturZuodrdnungen.ZuordnungsListe.Values Where Z.PSKultur.Id = Kult AndAlso Z.Indikation Is PSIndke).FirstOrDefault
            If ZeitMitel Is Nothing AndAlso DModell.Stammdaten.PSKultur.MapObject.ContainsKey(Kult) Then
                'Kultur Eintragen

                ZeitMitel = New KulturZuOrdnungen.KulturZuOrdnung(DModell.Betriebsmittel.KulturZuodrdnungen)
                ZeitMitel.CreateNewId()
                ' The id is derived from the indication and the crop code, replacing the one that
                ' CreateNewId just generated.
                ZeitMitel.Id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.KulturZuordnung, PSIndke, Kult)
                ZeitMitel.Indikation = PSIndke
                ' Like the restriction lookup, unknown culture codes are skipped by the ContainsKey
                ' check above.
                ZeitMitel.PSKultur = DModell.Stammdaten.PSKultur.MapObject(Kult)
                ZeitMitel.Speichern(True, True)
            End If
        Next


    End Sub

    ''' <summary>
    ''' Filter predicate for MittelView: it hides anything that is not a PSErweiterung and every
    ''' entry with the DEL group.
    ''' </summary>
    Public Class ErWeiterungFiltern
        Public Function Filter(item As Object) As Object
            Dim PSE As PSErweiterung = TryCast(item, PSErweiterung)
            If PSE Is Nothing Then Return False
            If PSE.Gruppe = "DEL" Then Return False

            Return True
        End Function
    End Class
End Class
''' <summary>
''' Row view model for one server entry. Mittel, Gruppe, IndiVisible and GruppenName all read
''' PSErgä, so PSErgä must be set before the row is bound.
''' </summary>
Public Class PSErweiterung
    Inherits ViewModelMaster

    Public Property PSErgä As ListenPSErg
    Public Property Gewählt As Boolean
    ''' <summary>
    ''' Progress value for the row. Verarbeiten sets it to 100 when the entry is done, and the
    ''' setter notifies the bound view.
    ''' </summary>
    Public Property Value As Integer
        Get
            Return _Value
        End Get
        Set(value As Integer)
            _Value = value
            OnPropertyChanged("Value")
        End Set
    End Property
    Private _Value As Integer
    ''' <summary>
    ''' Unlike PSErweitern.InArbeit, this setter raises a change event, so the row's busy state
    ''' updates while Verarbeiten runs.
    ''' </summary>
    Public Property InArbeit As Boolean
        Get
            Return _InArbeit
        End Get
        Set(value As Boolean)
            _InArbeit = value
            OnPropertyChanged("InArbeit")
        End Set
    End Property
    Private _InArbeit As Boolean

    Public ReadOnly Property Mittel As String
        Get
            Return PSErgä.Mittel
        End Get
    End Property

    Public ReadOnly Property Gruppe As String
        Get
            Return PSErgä.Gruppe
        End Get
    End Property
    ''' <summary>
    ''' The indication area is collapsed when the server sent no indications or an empty list.
    ''' </summary>
    Public ReadOnly Property IndiVisible As Windows.Visibility
        Get
            If PSErgä.Indikationen Is Nothing Then
                Return Windows.Visibility.Collapsed
            ElseIf PSErgä.Indikationen.Count = 0 Then
                Return Windows.Visibility.Collapsed

            End If
            Return Windows.Visibility.Visible
        End Get
    End Property
    ''' <summary>
    ''' PSL, ZU and any unrecognised code all fall through to the label for additional indications.
    ''' </summary>
    Public ReadOnly Property GruppenName As String
        Get
            Select Case PSErgä.Gruppe
                Case "PH"
                    Return "Pflanzenhilfsmittel"
                Case "STE"
                    Return "Stärkungsmittel"
                Case "PSE"
                    Return "Pflanzenschutzmittel - Erweiterungen"
                Case "DEL"
                    Return "löschen"
                Case Else
                    Return "Pflanzenschutzmittel - zusätzliche Indikationen"

            End Select
        End Get
    End Property

    ''' <summary>
    ''' Filled by KulturenErmitteln when the list is loaded. It is display data only; Verarbeiten
    ''' reads PSErgä.Indikationen instead.
    ''' </summary>
    Public Property Indikationen As New List(Of Indikation)
    Public Class Indikation
        Public Property IndiText As String
        Public Property Kulturen As New List(Of String)
        Public Property Zeitpunkt As String
    End Class
End Class
End Namespace
