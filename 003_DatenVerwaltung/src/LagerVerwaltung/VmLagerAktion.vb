' Backs the edit form for one storage action held in Daten, such as an Einlagerung, Auslagerung,
' Umlagerung, Behandlung or Kontrolle, and supplies filtered lookup lists for the form's choice
' boxes. The nine typed properties all read and write the same Daten field, so only the one
' matching Daten's actual type can be used. Validation runs through IDataErrorInfo: each column
' query goes to ItemCheck, which stores its outcome in shared Boolean flags, and DatenOK combines
' those flags according to Daten.AktionsTyp. Quantity limits come from the storage cell in
' AktuelleLagernutzung, with amounts converted by the product's VolumenGewicht when the cell is
' measured in m³.
Imports System.ComponentModel
Imports System.Windows.Data
Imports Datenmodel
Imports Datenmodel.Lagerung
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.Mitarbeitende
Imports DatenVerwaltung.Betriebsdaten
Imports DatenVerwaltung.LagerVerwaltung
Imports Datenmodel.Stammdaten
Imports Datenmodel.GrundDaten.KulturGruppen
Imports Datenmodel.GrundDaten.MittelAufwandMenge
Imports Datenmodel.Lagerung.LagerKontrollen

Namespace LagerVerwaltung

    Public Class VmLagerAktion
        Inherits ViewModellMaster
        Implements IDataErrorInfo

        ''' <summary>
        ''' The one action object being edited; the typed properties, ItemCheck and DatenOK all read
        ''' it, so it must be set before the form binds.
        ''' </summary>
        Public Property Daten As LagerAktionMaster
        ''' <summary>
        ''' Parent supplies LagerNutzListe, which feeds LagerNutzView here and is also searched by
        ''' ZielLager and the transfer capacity check. MitarbeiterView already exists when this body
        ''' runs, because property initializers run before the constructor body, so its filter can
        ''' be attached here.
        ''' </summary>
        Public Sub New(p As LagerVerwaltung)
            Parent = p
            LagerNutzView = New ListCollectionView(p.LagerNutzListe)
            Dim f1 = New LagerNutzFilter
            LagerNutzView.Filter = New Predicate(Of Object)(AddressOf f1.Filter)
            Dim f2 = New MitarbeiterFilter
            MitarbeiterView.Filter = New Predicate(Of Object)(AddressOf f2.Filter)
        End Sub
        Public Property Parent As LagerVerwaltung
        ''' <summary>
        ''' Built once over the staff collection; the constructor adds the filter that hides entries
        ''' whose Anzeigen is false.
        ''' </summary>
        Public Property MitarbeiterView As New ListCollectionView(DModell.Grunddaten.Mitarbeiter.MitarbeiterListe.DataCollection)
        Public Property AktionsTyp As LagerAktionsTyp
        ''' <summary>
        ''' Each read builds a fresh view over the KulturGruppen collection, so bindings never share
        ''' filter or current-item state; only visible groups flagged Lagern pass.
        ''' </summary>
        Public ReadOnly Property ProduktView As ListCollectionView
            Get
                Dim v As New ListCollectionView(DModell.Grunddaten.KulturGruppen.KulturGruppenListe.DataCollection)
                Dim f = New ProduktFilter
                If TypeOf Daten Is Auslagerungen.Auslagerung OrElse TypeOf Daten Is Umlagerungen.Umlagerung Then
                End If
                v.Filter = New Predicate(Of Object)(AddressOf f.Filter)
                Return v
            End Get
        End Property
        ''' <summary>
        ''' Fresh view on each read listing visible Pflanzenschutzmittel entries flagged
        ''' Vorratsschutz, sorted by Name ascending.
        ''' </summary>
        Public ReadOnly Property MittelView As ListCollectionView
            Get
                Dim v = New ListCollectionView(DModell.Betriebsmittel.Pflanzenschutzmittel.PSListe.DataCollection)
                Dim f = New PSMFilter
                v.Filter = New Predicate(Of Object)(AddressOf f.Filter)
                v.SortDescriptions.Add(New SortDescription("Name", ListSortDirection.Ascending))
                Return v
            End Get
        End Property
        ''' <summary>
        ''' Added to the source stock to form the transfer limit in ItemCheck: with 40 in stock and
        ''' AltMenge 10, up to 50 may be moved.
        ''' </summary>
        Public Property AltMenge As Double
        Public Property AltLager As LagerNutzungen.LagerNutzung
        ''' <summary>
        ''' Unfiltered and untyped, unlike ProduktView.
        ''' </summary>
        Public ReadOnly Property ProduktListe
            Get
                Return DModell.Grunddaten.KulturGruppen.KulturGruppenListe.DataCollection
            End Get
        End Property
        ''' <summary>
        ''' Fresh view on each read, limited to visible Betrieb entries flagged ProduktAbnehmer.
        ''' </summary>
        Public ReadOnly Property AbnehmerView As ListCollectionView
            Get
                Dim v = New ListCollectionView(DModell.Grunddaten.Betriebe.BetriebsListe.DataCollection)
                Dim f = New AbnehmerFilter
                v.Filter = New Predicate(Of Object)(AddressOf f.Filter)
                Return v
            End Get
        End Property
        Private Class MitarbeiterFilter
            Public Function Filter(item As Object) As Boolean
                ' TryCast makes Nothing or an item of another type fail the filter instead of
                ' throwing.
                Dim DMM = TryCast(item, Mitarbeiter)
                Return DMM IsNot Nothing AndAlso DMM.Anzeigen
            End Function
        End Class
        Friend Class ProduktFilter
            Public Function Filter(item As Object) As Boolean
                Dim GPB = TryCast(item, KulturGruppe)
                Return GPB IsNot Nothing AndAlso GPB.Anzeigen AndAlso GPB.Lagern
            End Function
        End Class
        Private Class PSMFilter
            Public Function Filter(item As Object) As Boolean
                Dim Einheit = TryCast(item, PsMittel)
                Return Einheit IsNot Nothing AndAlso Einheit.Anzeigen AndAlso Einheit.Vorratsschutz
            End Function
        End Class
        Private Class AbnehmerFilter
            Public Function Filter(item As Object) As Boolean
                Dim Einheit = TryCast(item, Betriebe.Betrieb)
                Return Einheit IsNot Nothing AndAlso Einheit.Anzeigen AndAlso Einheit.ProduktAbnehmer
            End Function
        End Class

        ''' <summary>
        ''' Each typed property from here on converts Daten to its own action type; the conversion
        ''' only succeeds when Daten is that type or Nothing, so a form must bind only to the
        ''' property matching Daten.
        ''' </summary>
        Public Property Einlagerung As Einlagerungen.Einlagerung
            Get
                Return Daten
            End Get
            Set(value As Einlagerungen.Einlagerung)
                Daten = value
            End Set
        End Property
        Public Property Auslagerung As Auslagerungen.Auslagerung
            Get
                Return Daten
            End Get
            Set(value As Auslagerungen.Auslagerung)
                Daten = value
            End Set
        End Property
        Public Property Kontrolle As LagerKontrolle
            Get
                Return Daten
            End Get
            Set(value As LagerKontrolle)
                Daten = value
            End Set
        End Property
        Public Property Vorfall As LagerVorfaelle.LagerVorfall
            Get
                Return Daten
            End Get
            Set(value As LagerVorfaelle.LagerVorfall)
                Daten = value
            End Set
        End Property
        Public Property Reinigung As LagerReinigungen.LagerReinigung
            Get
                Return Daten
            End Get
            Set(value As LagerReinigungen.LagerReinigung)
                Daten = value
            End Set
        End Property
        Public Property Behandlung As LagerBehandlungen.LagerBehandlung
            Get
                Return Daten
            End Get
            Set(value As LagerBehandlungen.LagerBehandlung)
                Daten = value
            End Set
        End Property
        Public Property Belueftung As LagerBelueftungen.LagerBelueftung
            Get
                Return Daten
            End Get
            Set(value As LagerBelueftungen.LagerBelueftung)
                Daten = value
            End Set
        End Property
        Public Property Schaedling As LagerSchaedlinge.LagerSchaedling
            Get
                Return Daten
            End Get
            Set(value As LagerSchaedlinge.LagerSchaedling)
                Daten = value
            End Set
        End Property
        Public Property Umlagerung As Umlagerungen.Umlagerung
            Get
                Return Daten
            End Get
            Set(value As Umlagerungen.Umlagerung)
                Daten = value
            End Set
        End Property
        ''' <summary>
        ''' The storage cell and stock the action works on; ItemCheck and MengeVolumen read its
        ''' Lagerzelle and Bestand, so it must be set before Menge is validated.
        ''' </summary>
        Public Property AktuelleLagernutzung As VmLagerMitNutzung

        ''' <summary>
        ''' Results shared between columns: bMenge for numeric checks (Menge, Dauer and the
        ''' Kontrolle measurements), bWert for text or selection checks, bWert2 only for Grund;
        ''' Gegenprüfung guards against re-entrant notifications.
        ''' </summary>
        Private Gegenprüfung, bMenge, bWert, bWert2 As Boolean
        ''' <summary>
        ''' Called by binding validation with a property name; a non-empty return marks that field
        ''' as invalid.
        ''' </summary>
        Default Public Overloads ReadOnly Property Item(columnName As String) As String Implements IDataErrorInfo.Item
            Get
                Return ItemCheck(columnName)
            End Get
        End Property

        ''' <summary>
        ''' No object-level error is reported; validity comes from the per-column checks and
        ''' DatenOK.
        ''' </summary>
        Public ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
            Get
                Return ""
            End Get
        End Property
        ''' <summary>
        ''' Checks one column, stores the outcome in the matching flag and returns the message to
        ''' show, empty when valid. Keys not listed leave the flags alone and return an empty
        ''' string.
        ''' </summary>
        Public Function ItemCheck(key As String) As String
            Dim sTxt = "", Menge As Double, Maxm As Double?
            Select Case key
                Case "Menge"
                    ' Free room in the cell is capacity minus stock. For an m³ cell with a product
                    ' volume weight, stock and the entered amount are divided by that weight
                    ' first: capacity 100, stock 30 and weight 0.6 give Maxm 100 − 50 = 50, and an
                    ' entry of 12 counts as 20.
                    If Daten.AktionsTyp = LagerAktionsTyp.Einlagerung Then
                        If AktuelleLagernutzung.Lagerzelle.LagerEinheit.Name = "m³" AndAlso LagerProdukt?.VolumenGewicht > 0 Then
                            Maxm = AktuelleLagernutzung.Lagerzelle.Kapazitaet - AktuelleLagernutzung.Bestand / LagerProdukt.VolumenGewicht
                            Menge = Einlagerung.Menge / LagerProdukt.VolumenGewicht
                        Else
                            Maxm = AktuelleLagernutzung.Lagerzelle.Kapazitaet - AktuelleLagernutzung.Bestand
                            Menge = Einlagerung.Menge
                        End If
                        ' The entered amount changed, so the bracketed volume hint is re-read.
                        OnPropertyChanged("MengeVolumen")
                    ElseIf Daten.AktionsTyp = LagerAktionsTyp.Auslagerung Then
                        ' Removal is limited to what the cell holds.
                        Maxm = AktuelleLagernutzung.Bestand
                        Menge = Auslagerung.Menge
                    ElseIf Daten.AktionsTyp = LagerAktionsTyp.Umlagerung Then
                        ' The limit starts as source stock plus AltMenge and drops to the target
                        ' cell's free room when that is smaller: stock 40 and AltMenge 10 give 50,
                        ' and a target with capacity 80 holding 45 leaves 35, which becomes the
                        ' limit. The m³ test uses the source cell's unit.
                        Maxm = AktuelleLagernutzung.Bestand + AltMenge
                        If Umlagerung.ZielLager IsNot Nothing Then
                            For Each itm In Parent.LagerNutzListe
                                If itm.Nutzung?.Id = Umlagerung.ZielLager.Id Then
                                    Dim z As Double
                                    If AktuelleLagernutzung.Lagerzelle.LagerEinheit.Name = "m³" AndAlso LagerProdukt?.VolumenGewicht > 0 Then
                                        z = itm.Nutzung.LagerZelle.Kapazitaet - itm.Bestand / LagerProdukt.VolumenGewicht
                                    Else
                                        z = itm.Nutzung.LagerZelle.Kapazitaet - itm.Bestand
                                    End If
                                    If z < Maxm Then Maxm = z
                                End If
                            Next
                        End If
                        Menge = Umlagerung.Menge
                    ElseIf Daten.AktionsTyp = LagerAktionsTyp.Behandlung Then
                        Menge = Behandlung.Menge
                    End If
                    ' The result lands in bMenge, which DatenOK reads for Einlagerung,
                    ' Auslagerung, Umlagerung and Behandlung.
                    bMenge = WertCheck(Menge, sTxt, 0, True, False, Maxm)
                Case "Dauer"
                    ' Dauer shares bMenge, which DatenOK reads for Luft.
                    bMenge = WertCheck(Belueftung.Dauer, sTxt, 0, True)
                Case "Auswirkung"
                    bWert = WertCheck(Vorfall.Auswirkung, sTxt, 3)
                Case "Vorfall"
                    bWert = WertCheck(Vorfall.Vorfall, sTxt, 3)
                Case "Massnahme"
                    bWert = WertCheck(Schaedling.Massnahme, sTxt, 3)
                Case "Reinigungsverfahren"
                    ' Selection fields pass only once an entry is chosen.
                    If Reinigung.Reinigungsverfahren IsNot Nothing Then
                        bWert = True
                    Else
                        bWert = False
                        sTxt = "Eintrag wählen"
                    End If
                Case "Mittel"
                    If Behandlung.Mittel IsNot Nothing Then
                        bWert = True
                    Else
                        bWert = False
                        sTxt = "Eintrag wählen"
                    End If
                    ' Raising Mittel makes its validating binding query this check again;
                    ' Gegenprüfung stops that re-query from raising it once more.
                    If Not Gegenprüfung Then
                        Gegenprüfung = True
                        Mittel = Behandlung.Mittel
                        Gegenprüfung = False
                    End If
                ' Bemerkung, Feuchte, Temperatur and CO2Gehalt form a group: DatenOK for Kontrolle
                ' accepts bMenge Or bWert, so one filled field suffices. A field is checked only
                ' while neither flag is set; once one passes, the others are re-queried and,
                ' finding a flag set, skip their check and return an empty message, clearing their
                ' error marks. Gegenprüfung stops those re-queries from notifying again.
                Case "Bemerkung"
                    If Not bMenge And Not bWert Then
                        bWert = WertCheck(Kontrolle.Bemerkung, sTxt, 3)
                    End If
                    If (bMenge Or bWert) AndAlso Not Gegenprüfung Then
                        Gegenprüfung = True
                        OnPropertyChanged("Feuchte")
                        OnPropertyChanged("Temperatur")
                        OnPropertyChanged("CO2Gehalt")
                        Gegenprüfung = False
                    End If
                Case "Feuchte"
                    If Not bMenge And Not bWert Then
                        bMenge = WertCheck(Kontrolle.Feuchte, sTxt, 0, True)
                    End If
                    ' The notification order differs per field, but each one re-announces the
                    ' other three group members.
                    If (bMenge Or bWert) AndAlso Not Gegenprüfung Then
                        Gegenprüfung = True
                        OnPropertyChanged("CO2Gehalt")
                        OnPropertyChanged("Temperatur")
                        OnPropertyChanged("Bemerkung")
                        Gegenprüfung = False
                    End If
                Case "Temperatur"
                    If Not bMenge And Not bWert Then
                        bMenge = WertCheck(Kontrolle.Temperatur, sTxt, 0, True)
                    End If
                    If (bMenge Or bWert) AndAlso Not Gegenprüfung Then
                        Gegenprüfung = True
                        OnPropertyChanged("CO2Gehalt")
                        OnPropertyChanged("Feuchte")
                        OnPropertyChanged("Bemerkung")
                        Gegenprüfung = False
                    End If
                Case "CO2Gehalt"
                    If Not bMenge And Not bWert Then
                        bMenge = WertCheck(Kontrolle.CO2Gehalt, sTxt, 0, True)
                    End If
                    If (bMenge Or bWert) AndAlso Not Gegenprüfung Then
                        Gegenprüfung = True
                        OnPropertyChanged("Feuchte")
                        OnPropertyChanged("Temperatur")
                        OnPropertyChanged("Bemerkung")
                        Gegenprüfung = False
                    End If
                Case "Grund"
                    ' Grund has its own flag because Behandlung needs Menge, Mittel and Grund to
                    ' pass together.
                    bWert2 = WertCheck(Behandlung.Grund, sTxt, 3)
                Case "ZielLager"
                    ' Goes through the ZielLager property, which resolves the target entry from
                    ' Parent.LagerNutzListe.
                    bWert = ObjektCheck(ZielLager, sTxt)
            End Select
            ' Raised after every check so controls bound to DatenOK re-read the combined result.
            OnPropertyChanged("DatenOK")
            Return sTxt
        End Function
        Public Property LagerNutzView As ListCollectionView
        Public Property ZielLager As VmLagerMitNutzung
            Get
                ' Matches by Nutzung Id rather than by reference; entries without a Nutzung fail
                ' the null-conditional comparison, and Nothing is returned when no entry matches.
                If Umlagerung.ZielLager Is Nothing Then Return Nothing
                For Each itm In Parent.LagerNutzListe
                    If itm.Nutzung?.Id = Umlagerung.ZielLager.Id Then Return itm
                Next
                Return Nothing
            End Get
            Set(value As VmLagerMitNutzung)
                ' Only the Nutzung of the chosen entry is stored on the transfer.
                Umlagerung.ZielLager = value.Nutzung
            End Set
        End Property
        Private Class LagerNutzFilter
            Public Function Filter(item As Object) As Boolean
                Dim LN = TryCast(item, VmLagerMitNutzung)
                ' Only entries with a Nutzung appear in LagerNutzView, so each entry offered there
                ' can supply one to ZielLager.
                Return LN IsNot Nothing AndAlso LN.Nutzung IsNot Nothing
            End Function
        End Class
        Public ReadOnly Property MengeVolumen As String
            Get
                ' Shows the amount as a volume only for an m³ cell and a product with a volume
                ' weight: 12 with weight 0.6 gives "(20 m³)", rounded to two decimals. When
                ' LagerProdukt is Nothing, the nullable comparison yields Nothing, which counts as
                ' False.
                If Einlagerung.Menge > 0 AndAlso LagerProdukt?.VolumenGewicht > 0 AndAlso AktuelleLagernutzung.Lagerzelle.LagerEinheit.Name = "m³" Then
                    Return "(" & Math.Round(Einlagerung.Menge / LagerProdukt.VolumenGewicht, 2) & " m³)"
                End If
                Return ""
            End Get
        End Property
        ''' <summary>
        ''' Combines the flags per action type: Behandlung needs Menge, Mittel and Grund; Umlagerung
        ''' needs Menge and ZielLager; Kontrolle accepts either flag; any other type returns False.
        ''' The flags start False, so the result stays False until the checks have run.
        ''' </summary>
        Public ReadOnly Property DatenOK As Boolean
            Get
                Select Case Daten.AktionsTyp
                    Case LagerAktionsTyp.Vorfall
                        Return bWert
                    Case LagerAktionsTyp.Einlagerung
                        Return bMenge
                    Case LagerAktionsTyp.Behandlung
                        Return bMenge And bWert And bWert2
                    Case LagerAktionsTyp.Luft
                        Return bMenge
                    Case LagerAktionsTyp.Reinigung
                        Return bWert
                    Case LagerAktionsTyp.Kontrolle
                        Return bMenge Or bWert
                    Case LagerAktionsTyp.Auslagerung
                        Return bMenge
                    Case LagerAktionsTyp.Schädling
                        Return bWert
                    Case LagerAktionsTyp.Umlagerung
                        Return bMenge And bWert
                End Select
                Return False
            End Get
        End Property
        ''' <summary>
        ''' Unit for entering the amount: for an m³ cell and a product with a volume weight, amounts
        ''' are entered in the unit named "t" and converted by ItemCheck and MengeVolumen; otherwise
        ''' the cell's own unit applies.
        ''' </summary>
        Public ReadOnly Property EinlagerEinheit As StammdatenMaster.StammdatenElement
            Get
                If Einlagerung IsNot Nothing Then
                    If Einlagerung.LagerNutzung.LagerZelle.LagerEinheit.Name = "m³" Then
                        Dim pK = TryCast(DModell.Grunddaten.KulturGruppen.GetElement(Einlagerung.ProduktId), KulturGruppe)
                        If pK IsNot Nothing AndAlso pK.VolumenGewicht > 0 Then Return DModell.Stammdaten.DosierEH.getEinheit("t")
                    End If
                    Return Einlagerung.LagerNutzung.LagerZelle.LagerEinheit
                End If
                Return Nothing
            End Get
        End Property
        Private Function LagerProdukt() As KulturGruppe
            ' For Umlagerung the product comes from the transfer, or Nothing when none is set;
            ' every other type goes through EinlagerProdukt, which needs Daten to be an
            ' Einlagerung.
            If Daten.AktionsTyp = LagerAktionsTyp.Umlagerung Then
                If Umlagerung.ProduktId <> Guid.Empty Then Return TryCast(DModell.Grunddaten.KulturGruppen.GetElement(Umlagerung.ProduktId), KulturGruppe)
                Return Nothing
            End If
            Return TryCast(DModell.Grunddaten.KulturGruppen.GetElement(EinlagerProdukt), KulturGruppe)
        End Function
        ''' <summary>
        ''' A new product brings a new volume weight, on which EinlagerEinheit and MengeVolumen
        ''' depend, so both are re-announced.
        ''' </summary>
        Public Property EinlagerProdukt As Guid
            Get
                Return Einlagerung.ProduktId
            End Get
            Set(value As Guid)
                Einlagerung.ProduktId = value
                OnPropertyChanged("EinlagerEinheit")
                OnPropertyChanged("MengeVolumen")
            End Set
        End Property
        ''' <summary>
        ''' The setter raises Mittel unconditionally, so even the same-value assignment in ItemCheck
        ''' triggers a notification.
        ''' </summary>
        Public Property Mittel As PsMittel
            Get
                Return Behandlung.Mittel
            End Get
            Set(value As PsMittel)
                Behandlung.Mittel = value
                OnPropertyChanged("Mittel")
            End Set
        End Property
        ''' <summary>
        ''' Nothing until the first read or set.
        ''' </summary>
        Private _TransportDoku As Boolean? = Nothing
        Public Property TransportDoku As Boolean
            Get
                ' For Auslagerung the first read copies IstTransportDokument; later changes stay
                ' in _TransportDoku and are not written back to Auslagerung here. For other types
                ' a value must be set before the first read, because Value on an empty nullable
                ' throws InvalidOperationException.
                If Daten.AktionsTyp = LagerAktionsTyp.Auslagerung AndAlso Not _TransportDoku.HasValue Then _TransportDoku = Auslagerung.IstTransportDokument
                Return _TransportDoku.Value
            End Get
            Set(value As Boolean)
                _TransportDoku = value
                OnPropertyChanged("TransportDoku")
            End Set
        End Property
        Public ReadOnly Property GrundListe As List(Of String)
            Get
                ' Fixed choices for Grund, rebuilt on each read.
                Return New List(Of String) From {
                    "Käfer", "Milben", "Motten", "Insekten", "Keimhemmung", "Desinfektion"
                    }
            End Get
        End Property
        ''' <summary>
        ''' These forwarding properties give ItemCheck's notifications for Feuchte, CO2Gehalt,
        ''' Temperatur and Bemerkung a target on this view model; their setters raise nothing, and
        ''' O2Gehalt is never validated.
        ''' </summary>
        Public Property Feuchte As Double?
            Get
                Return Kontrolle.Feuchte
            End Get
            Set(value As Double?)
                Kontrolle.Feuchte = value
            End Set
        End Property
        Public Property CO2Gehalt As Double?
            Get
                Return Kontrolle.CO2Gehalt
            End Get
            Set(value As Double?)
                Kontrolle.CO2Gehalt = value
            End Set
        End Property
        Public Property O2Gehalt As Double?
            Get
                Return Kontrolle.O2Gehalt
            End Get
            Set(value As Double?)
                Kontrolle.O2Gehalt = value
            End Set
        End Property
        Public Property Temperatur As Double?
            Get
                Return Kontrolle.Temperatur
            End Get
            Set(value As Double?)
                Kontrolle.Temperatur = value
            End Set
        End Property
        Public Property Bemerkung As String
            Get
                Return Kontrolle.Bemerkung
            End Get
            Set(value As String)
                Kontrolle.Bemerkung = value
            End Set
        End Property
        Public Sub OnEmpfaengerliste()
            ' Creates a vmPartner, calls Show and keeps no reference to it.
            Dim vm As New vmPartner
            vm.Show()
        End Sub
    End Class
End Namespace
