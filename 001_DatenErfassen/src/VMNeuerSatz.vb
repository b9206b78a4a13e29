' Backs the entry of a new Satz on a Schlag. The constructor computes the area still free on the
' Schlag and decides whether a preceding-crop choice is shown. It also fills the preceding-crop
' list with the visible G cultures and filters the crop view. Most property setters write straight
' through to the wrapped Satz, and a few also notify the parent VMBuchen. Validation runs through
' IDataErrorInfo: each column check sets one of the b flags, then calls Parent.DatenCheck and
' raises DatenOK, so Parent must be assigned before bindings validate.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Controls
Imports System.Windows.Data
Imports Datenmodel
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.GeoDaten
Imports Datenmodel.GrundDaten.Kulturen
Imports Datenmodel.GrundDaten.Saetze
Imports Datenmodel.GrundDaten.Schlaege
Imports Datenmodel.Stamm
Imports MapViewer

Public Class VmNeuerSatz
    Inherits ViewModelMaster
    Implements IDataErrorInfo
    ''' <summary>
    ''' Must be set before the first validation or Fläche or Kultur change, because ItemCheck and
    ''' those setters call into it directly.
    ''' </summary>
    Public Property Parent As VMBuchen

    Public Property Daten As Satz
    ''' <summary>
    ''' Sketch control created in the constructor; it works on the result of Schlag.Clone rather
    ''' than the Schlag itself, and its GeoDatenChanged event is handled below.
    ''' </summary>
    Friend WithEvents SkizzenTool As ucSkizzenErstellen
    ''' <summary>
    ''' View Model der Kulturwahlbar
    ''' leer, wird vom Kulturwahl initializiert
    ''' </summary>
    ''' <seealso cref="KulturWahlBar.DataContext"/>
    Public AKultur As New VMKulturwahl
    ''' <summary>
    ''' Placeholder offered at the top of the preceding-crop list. Choosing it stores Nothing as
    ''' Vorkultur, and the VorKultur getter maps Nothing back to it. The constructor clears it for
    ''' follow-up Sätze on container Schläge.
    ''' </summary>
    Private ErsteKultur As New Kultur(Nothing) With {.Name = "Erste Gemüsekultur"}
    Public Sub New(D As Satz)

        Daten = D
        'Grunddaten

        SkizzenTool = New ucSkizzenErstellen
        SkizzenTool.Schlag = CType(Daten.Schlag.Clone(), Schlag)
        ' Area already taken by displayed Sätze, counting only active ones when the main crop is a
        ' container. It stays 0 when SatzListe is Nothing.
        Dim C As Double
        If Not D.Schlag.SatzListe Is Nothing Then
            If Daten.Schlag.Hauptkultur.IstContainer Then
                C = (From s In D.Schlag.SatzListe Where s.Anzeigen = True AndAlso s.Aktiv = True Select s.Flaeche).Sum
            Else
                C = (From s In D.Schlag.SatzListe Where s.Anzeigen = True Select s.Flaeche).Sum
            End If
        End If

        ' Example: a 10 ha Schlag with displayed Sätze of 3 ha and 2 ha gives MaxFlaeche 5, which
        ' the Fläche check is run against.
        MaxFlaeche = Daten.Schlag.Flaeche - C

        ' Covers a first Satz (NutzNummer 0) and a follow-up whose proposal's main crop is outside
        ' category G. Both offer the placeholder first crop and preselect it.
        If (D.Schlag.NutzNummer = 0 Or (D.Schlag.NutzNummer > 0 AndAlso D.Schlag.Vorschlag IsNot Nothing AndAlso D.Schlag.Vorschlag.Hauptkultur.Kulturgruppe.KulturKategorie.Key <> "G")) Then
            VorFruchtListe.Add(ErsteKultur)
            VorKultur = ErsteKultur
            ZeigeFolgeKulturWahl = True
        ElseIf D.Schlag.NutzNummer > 0 AndAlso D.Schlag.Hauptkultur.IstContainer = True Then
            ZeigeFolgeKulturWahl = True
            ErsteKultur = Nothing


        Else 'veraltet <> G haben wir oben schond egacht
            ' irgendein Rest - wenn möglich die Vorfrucht des Vorschlags nehmen
            If D.Schlag.Vorschlag IsNot Nothing Then VorKultur = D.Schlag.Vorschlag.Hauptkultur
            ZeigeFolgeKulturWahl = False
        End If

        ' A non-container main crop fixes the culture bar's group; a container instead shows the
        ' free culture choice.
        If Daten.Schlag.Hauptkultur.IstContainer = False Then
            AKultur.KulturGruppe = Daten.Schlag.Hauptkultur.Kulturgruppe
        Else
            ZeigeKulturwahl = True
        End If

        ' The G cultures are added after any placeholder, so the placeholder stays first in the
        ' list.
        For Each V In (From K In DModell.Grunddaten.Kulturen.KulturListe.Values
                       Where K.Anzeigen = True AndAlso K.Kulturgruppe IsNot Nothing AndAlso K.Kulturgruppe.KulturKategorie.Key = "G"
                       Order By K.Name)
            VorFruchtListe.Add(V)

        Next
        'Filter setzen
        Dim F As New KulturFilter With {.DModell = DModell}
        ' KulturView shows only the cultures that KulturFilter accepts, sorted by Name.
        KulturView.Filter = AddressOf F.Filter
        KulturView.SortDescriptions.Add(New SortDescription("Name", ListSortDirection.Ascending))
    End Sub

    Private Sub SkizzenTool_GeoDatenChanged() Handles SkizzenTool.GeoDatenChanged
        ' Raising HatGeodaten makes the binding re-run the HatGeodaten validation.
        OnPropertyChanged("HatGeodaten")
    End Sub

    Public ReadOnly Property HatGeodaten
        Get
            Return GeoDaten IsNot Nothing
        End Get
    End Property
    Public ReadOnly Property GeoDaten As GeoData
        Get
            Return SkizzenTool.GeoDaten
        End Get
    End Property

    ''' <summary>
    ''' Unlike the Fläche setter, this does not call Parent.OnFlächeMelden.
    ''' </summary>
    Friend Sub FlächeEintragen(value As Double)
        Daten.Flaeche = value
        OnPropertyChanged("Fläche")
        ' löst Fla.Left aus => speichern
    End Sub
    Public Property Fläche As Double
        Get
            Return Daten.Flaeche
        End Get
        Set(value As Double)
            Daten.Flaeche = value
            OnPropertyChanged("Fläche")
            ' Only positive areas are reported to the parent; zero or negative values are stored
            ' but not reported.
            If value > 0 Then Parent.OnFlächeMelden(value, True)
        End Set
    End Property
    ''' <summary>
    ''' Zeigt die die Eingabezeile für die zweite kultur
    ''' als Vorfurcht der gewählte Gemüsekultur 
    ''' </summary>
    Public Property ZeigeFolgeKulturWahl As Boolean
    Public ReadOnly Property IstFolgeKultur As Boolean
        Get
            ' True for a container main crop or a follow-up Schlag once a real preceding crop is
            ' set, meaning neither the placeholder nor Nothing.
            IstFolgeKultur = (Daten.Schlag.Hauptkultur.IstContainer = True OrElse Daten.Schlag.NutzNummer > 0) AndAlso Daten.Vorkultur IsNot ErsteKultur AndAlso Daten.Vorkultur IsNot Nothing

        End Get
    End Property
    Public Property ZeigeFolgeInfos As Boolean
    Public Property ZeigeKulturwahl As Boolean
    Public Property VorKultur As Kultur
        Get
            ' A missing model value is shown as the placeholder; on container follow-ups the
            ' placeholder is itself Nothing.
            Return If(Daten.Vorkultur Is Nothing, ErsteKultur, Daten.Vorkultur)
        End Get
        Set(value As Kultur)
            ' The comparison is by reference: picking the placeholder clears the model value and
            ' hides the follow-up info.
            If value Is ErsteKultur Then
                Daten.Vorkultur = Nothing
                ZeigeFolgeInfos = False

            Else
                Daten.Vorkultur = value
                ZeigeFolgeInfos = True
            End If

            OnPropertyChanged("ZeigeFolgeInfos")
        End Set
    End Property


    ''' <value>ableitung vom Container-Schlag (bei Nicht Container) bzw. immer die erste Gemüsekultur für Folgeschläge und Schläge von Containern,
    ''' später dann ausgwöhlt durch den Benutzer</value>
    Public Property VorFruchtListe As New ObservableCollection(Of Kultur)
    ''' <summary>
    ''' View over VorFruchtListe, so the items the constructor adds to the list appear in it.
    ''' </summary>
    Public Property VorkulturView As New ListCollectionView(VorFruchtListe)
    ''' <summary>
    ''' Enthält alle aktiven Kulturen
    ''' </summary>
    Public Property KulturView As New ListCollectionView(DModell.Grunddaten.Kulturen.KulturListe.DataCollection)


    ''' <summary>
    ''' Damit man "Löschen wieder hinzufügt"
    ''' </summary>
    Public ReadOnly Property HatKeineBuchungen As Boolean
        Get
            ' True when no displayed BuchungsZuordnung refers to this Satz by reference.
            Return (From B In DModell.Buchungen.BuchungsZuordnungen.BuchungsZuordnungsListe.Values
                    Where B.Anzeigen = True AndAlso B.Satz Is Daten).Count = 0
        End Get
    End Property
    Default Public ReadOnly Property Item(columnName As String) As String Implements System.ComponentModel.IDataErrorInfo.Item
        Get
            Return ItemCheck(columnName)
        End Get
    End Property
    ''' <summary>
    ''' Until set, the first read defaults to whether the current farm is a Symedex farm.
    ''' </summary>
    Private _IsOpenGeoselet As Boolean?
    Public Property IsOpenGeoselet As Boolean
        Get

            If _IsOpenGeoselet Is Nothing Then
                _IsOpenGeoselet = DModell.AktuellerBetrieb.IstSymedexBetrieb
            End If
            Return _IsOpenGeoselet.Value
        End Get
        Set(value As Boolean)
            _IsOpenGeoselet = value
            OnPropertyChanged("IsOpenGeoselet")
        End Set
    End Property


    Public Property ErnteresteAbgefahren As Boolean
        Get
            Return Daten.ErnteRestVKweg
        End Get
        Set(value As Boolean)
            Daten.ErnteRestVKweg = value
        End Set
    End Property
    Public Property Anteil As Double ' eintell in "verlüstruktur" sonst 0

    Public Property AnteilFix As Boolean ' Nur für die erste nebenkultur Eintrag 


    Public Property NminSpät As Boolean
        Get
            Return Daten.NminSpät
        End Get
        Set(value As Boolean)
            Daten.NminSpät = value
        End Set
    End Property

    Public Property Name As String
        Get
            Return Daten.Name
        End Get
        Set(value As String)
            Daten.Name = value
        End Set
    End Property


    ''' <summary>
    ''' wird nur einmal gesetzt (initialization)
    ''' </summary>
    ''' <value>max Flaäche für den Schlag= noch freie Fläche</value>
    Public Property MaxFlaeche As Double


    ''' <summary>
    ''' Validity flags written by ItemCheck and combined in DatenOK. bVorKultur and bErtrag start
    ''' True and the rest start False. DatenOK therefore stays False until Kultur, Fläche, Name,
    ''' NminSpät and ErnteresteAbgefahren have each passed a check.
    ''' </summary>
    Private bKultur, bFläche, bName, bErnteRest, bNminSpät As Boolean, bVorKultur As Boolean = True, bErtrag As Boolean = True
    Public Function ItemCheck(columnName As String) As String
        Dim ErrorString As String = ""
        Select Case columnName
            Case "MaxFlaeche"
                ' darf nur leer sein, wenn alle Flächen erfaßt sind
                Dim _bFläche = Prüfen.WertCheck(MaxFlaeche, ErrorString, 0, True)
            Case "Kultur"
                ' A container Kultur counts as not chosen, which matches the Kultur getter
                ' returning Nothing for it.
                If Daten.Kultur IsNot Nothing AndAlso Daten.Kultur.IstContainer = True Then

                    bKultur = False
                    ErrorString = "Eintrag wählen"
                Else
                    bKultur = True
                End If

            Case "Fläche"


                ' Checked against the MaxFlaeche computed once in the constructor.
                bFläche = Prüfen.WertCheck(Daten.Flaeche, ErrorString, 0, True, , MaxFlaeche)

            Case "Ertrag"
                ' Ertrag is only checked on container main-crop Schläge; otherwise it always
                ' passes.
                If Daten.Schlag.Hauptkultur.IstContainer Then
                    bErtrag = Prüfen.WertCheck(Daten.Ertrag, ErrorString, 0, True)
                Else
                    bErtrag = True
                End If

            Case "VorKultur"
                If VorKultur Is Nothing Then
                    bVorKultur = False
                    ErrorString = "Eintrag wählen"
                Else
                    bVorKultur = True
                End If
            Case "Name"

                bName = Prüfen.WertCheck(Daten.Name, ErrorString, 3, False)


            Case "NminSpät"
                ' NminSpät and ErnteresteAbgefahren exclude each other. Each check raises
                ' PropertyChanged for its partner when its own state flips, so the partner's error
                ' appears or clears too. Example: with both True, this check sets bNminSpät False.
                ' If bErnteRest was still True, it then refreshes ErnteresteAbgefahren, whose
                ' check sets bErnteRest False.
                If NminSpät = True AndAlso ErnteresteAbgefahren = True Then
                    ErrorString = "Widersprüchliche Angaben zu ""Die Vorfrucht wurde komplett abgefahren"" und ""Die Vorfrucht wurde vor mehr als 4 Wochen eingearbeitet"""
                    bNminSpät = False
                    If bErnteRest Then OnPropertyChanged("ErnteresteAbgefahren")
                Else
                    bNminSpät = True
                    If bErnteRest = False Then OnPropertyChanged("ErnteresteAbgefahren")
                End If

            Case "ErnteresteAbgefahren"
                If NminSpät = True AndAlso ErnteresteAbgefahren = True Then
                    ErrorString = "Widersprüchliche Angaben zu ""Die Vorfrucht wurde komplett abgefahren"" und ""Die Vorfrucht wurde vor mehr als 4 Wochen eingearbeitet"""
                    bErnteRest = False
                    If bNminSpät Then OnPropertyChanged("NminSpät")
                Else
                    bErnteRest = True
                    If bNminSpät = False Then OnPropertyChanged("NminSpät")
                End If
            Case "HatGeodaten"

                ' Geodata are required only on Symedex farms, matching the rule in DatenOK.
                If DModell.AktuellerBetrieb.IstSymedexBetrieb Then
                    ErrorString = If(CBool(HatGeodaten), "", "Geodaten eintragen")
                End If


        End Select
        ' Every check, including one for an unlisted column name, re-runs the parent check and
        ' refreshes DatenOK.
        Parent.DatenCheck()

        OnPropertyChanged("DatenOK")
        Return ErrorString
    End Function


    Public Property Kultur As Kultur
        Get
            If Daten.Kultur IsNot Nothing AndAlso Daten.Kultur.IstContainer = True Then
                Return Nothing
            End If
            Return Daten.Kultur
        End Get
        Set(value As Kultur)
            Daten.Kultur = value
            ' value must not be Nothing, since its Kulturgruppe is read. The culture bar's view
            ' model is then handed to the parent as the current culture.
            AKultur.KulturGruppe = value.Kulturgruppe
            Parent.AktuelleKultur = AKultur
            OnPropertyChanged("Kultur")

        End Set
    End Property
    Public ReadOnly Property DatenOK As Boolean
        Get
            ' All field flags must hold, and on Symedex farms geodata must also exist.
            Return (bVorKultur And bErtrag And bFläche And bKultur And bName And bNminSpät And bErnteRest) And If(DModell.AktuellerBetrieb.IstSymedexBetrieb = True, HatGeodaten, True)
        End Get
    End Property
    Public ReadOnly Property [Error] As String Implements System.ComponentModel.IDataErrorInfo.Error
        Get
            Return "Nix"

        End Get
    End Property


    ''' <summary>
    ''' Predicate for KulturView. It accepts only displayed, non-container cultures whose group's
    ''' category key is G. Items that are not a Kultur, or that have no group, are rejected. Filter
    ''' does not read DModell or VorKulturen.
    ''' </summary>
    Public Class KulturFilter
        Public DModell As Datenmodel.Daten
        Public VorKulturen As Boolean
        Public Function Filter(item As Object) As Boolean
            Dim I As Boolean
            Dim K As Kultur = TryCast(item, Kultur)
            If K IsNot Nothing AndAlso K.Kulturgruppe IsNot Nothing Then
                Select Case K.Kulturgruppe.KulturKategorie.Key
                    Case = "G"
                        I = True
                    Case Else
                        I = False
                End Select
                If K.IstContainer Then I = False ' container zeigen nur in Symedex Erfassen
                If I Then I = K.Anzeigen

            End If
            Return I
        End Function
    End Class
    ''' <summary>
    ''' Holds the two constructor coordinates, storing x as Lat and y as Lng. For example, New
    ''' ClickPos(1, 2).ToString gives "Lat:1, Lng:2".
    ''' </summary>
    Public Class ClickPos


        Public Sub New(x As Double, y As Double)

            Lat = x
            Lng = y
        End Sub

        Public Property Lat As Double

        Public Property Lng As Double
        Public Overrides Function ToString() As String
            Return $"Lat:{Lat}, Lng:{Lng}"
        End Function
    End Class
End Class
