' Provides the view models for viewing and editing material-flow bookings. VmStoffItem wraps
' either a StoffStromBuchung in Daten or, when Daten is Nothing, a ZuAbgangMenge, and gives the
' same display values from whichever source is set. VmStoffZuAbgang edits one booking. Assigning
' its Daten fills StoffListe with VmZAStoffItem entries, preselects the booked material and
' derives labels and a StoffKategorie from the booking's Bereich. It then applies the nested
' StoffFilter to StoffView. Choosing a group or a material writes back into the shared filter or
' into the booking, and the IDataErrorInfo checks set the two flags behind DatenOK.
Imports System.ComponentModel
Imports System.Windows.Data
Imports System.Windows.Media
Imports Datenmodel
Imports Datenmodel.Stammdaten
Imports Datenmodel.Stammdaten.StoffStromTypen

Namespace StoffStrom
    ''' <summary>
    ''' Exposes one list row that can come from either of two sources. Every getter prefers Daten
    ''' and falls back to ZuAbgang, so one of them must be set before any value is read.
    ''' </summary>
    Public Class VmStoffItem
        Inherits ViewModellMaster
        ''' <summary>
        ''' When this is set, ZuAbgang and the fields derived from it are ignored by every getter.
        ''' </summary>
        Public Daten As Datenmodel.GrundDaten.StoffStromBuchungen.StoffStromBuchung
        Public Sub New()
        End Sub
        Private _ZuAbgang As Datenmodel.Betriebsmittel.ZuAbgaengeMengen.ZuAbgangMenge
        Private _Abgabe As Boolean
        Private _Bereich As AufAbnahmeModi
        ''' <summary>
        ''' The setter derives the row's mode and direction from the movement. Example: if the
        ''' receiver is the current farm and the material is a MineralDuenger, the mode is
        ''' ZuMineralDünger and _Abgabe stays False. If the receiver is any other farm, _Abgabe
        ''' becomes True and the mode is one of the Ab values.
        ''' </summary>
        Public Property ZuAbgang As Datenmodel.Betriebsmittel.ZuAbgaengeMengen.ZuAbgangMenge
            Get
                Return _ZuAbgang
            End Get
            Set(value As Datenmodel.Betriebsmittel.ZuAbgaengeMengen.ZuAbgangMenge)
                _ZuAbgang = value

                ' Is compares references, so the receiver must be the very object held in
                ' DModell.AktuellerBetrieb for the movement to count as an inflow.
                If _ZuAbgang.Aufnehmer Is DModell.AktuellerBetrieb Then
                    If TypeOf _ZuAbgang.Mittel Is Datenmodel.Betriebsmittel.MineralDuenger Then
                        _Bereich = AufAbnahmeModi.ZuMineralDünger
                    Else
                        _Bereich = AufAbnahmeModi.ZuWirtDünger
                    End If
                Else
                    _Abgabe = True
                    If TypeOf _ZuAbgang.Mittel Is Datenmodel.Betriebsmittel.MineralDuenger Then
                        _Bereich = AufAbnahmeModi.AbMieralDünger
                    Else
                        _Bereich = AufAbnahmeModi.AbWirtDünger
                    End If

                End If

            End Set
        End Property
        ''' <summary>
        ''' An own material's name wins over the flow type's name. If the booking has neither, the
        ''' null-conditional yields Nothing.
        ''' </summary>
        Public ReadOnly Property Name As String
            Get
                If Daten Is Nothing Then
                    Return ZuAbgang.Mittel.Name
                Else
                    If Daten.EigenStoff IsNot Nothing Then
                        Return Daten.EigenStoff.Name
                    Else
                        Return Daten.StoffStromTyp?.Name
                    End If
                End If
            End Get

        End Property
        Public ReadOnly Property Datum As Date
            Get
                If Daten Is Nothing Then Return ZuAbgang.Datum Else Return Daten.Datum
            End Get

        End Property
        ''' <summary>
        ''' Turns the current mode into its enum description text for display.
        ''' </summary>
        Public ReadOnly Property MaterialModus As String
            Get
                Return GetEnumDescription(Bereich)
            End Get
        End Property
        Public ReadOnly Property Bereich As AufAbnahmeModi
            Get
                If Daten Is Nothing Then
                    Return _Bereich
                Else
                    Return Daten.Bereich
                End If
            End Get
        End Property
        ''' <summary>
        ''' Exposes the mode as its underlying integer, using VB's implicit enum-to-Integer
        ''' conversion.
        ''' </summary>
        Public ReadOnly Property TypeValue As Integer
            Get
                Return Bereich
            End Get
        End Property

        ''' <summary>
        ''' A missing price on the movement becomes 0. The setter discards assignments, so the value
        ''' always comes from the source object.
        ''' </summary>
        Public Property Preis As Double
            Get
                If Daten Is Nothing Then Return If(ZuAbgang.Preis, 0)
                Return Daten.Preis
            End Get
            Set(value As Double)
            End Set
        End Property
        ''' <summary>
        ''' When Daten is Nothing, the getter ends without a Return and so yields False, the Boolean
        ''' default.
        ''' </summary>
        Public ReadOnly Property BioGas As Boolean
            Get
                If Daten IsNot Nothing Then Return Daten.BioGas
            End Get
        End Property


        Public ReadOnly Property Menge As Double
            Get
                If Daten Is Nothing Then Return ZuAbgang.Menge
                Return Daten.Menge
            End Get
        End Property

        Public ReadOnly Property DosierEH As Einheiten.Einheit
            Get
                If Daten Is Nothing Then Return ZuAbgang.Mittel.DosierEH
                Return Daten.DosierEH
            End Get

        End Property


        ''' <summary>
        ''' Movements have no detail value, so 0 is shown for them. Assignments are ignored.
        ''' </summary>
        Public Property DetailWert As Double
            Get
                If Daten Is Nothing Then Return 0
                Return Daten.DetailWert
            End Get
            Set(value As Double)

            End Set
        End Property


        ''' <summary>
        ''' Builds a new brush on every read from CFarbe.
        ''' </summary>
        Public ReadOnly Property Farbe As SolidColorBrush
            Get
                Return New SolidColorBrush(CFarbe)
            End Get
        End Property
        ''' <summary>
        ''' Outflow status comes from the booking if there is one, otherwise from the flag set in
        ''' the ZuAbgang setter.
        ''' </summary>
        Private Function IstAbgabe() As Boolean
            If Daten Is Nothing Then Return _Abgabe
            Return Daten.Abgabe
        End Function


        ''' <summary>
        ''' Outflows are shown in LightSkyBlue and inflows in LightCoral.
        ''' </summary>
        Public ReadOnly Property CFarbe As Color
            Get
                If IstAbgabe() Then Return Colors.LightSkyBlue Else Return Colors.LightCoral
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Edits a single booking and offers a filtered, sorted choice of materials that fits the
    ''' booking's mode.
    ''' </summary>
    Public Class VmStoffZuAbgang
        Inherits ViewModellMaster
        Implements IDataErrorInfo
        Private _Daten As Datenmodel.GrundDaten.StoffStromBuchungen.StoffStromBuchung
        Public Property Daten As Datenmodel.GrundDaten.StoffStromBuchungen.StoffStromBuchung
            Get
                Return _Daten
            End Get
            Set(value As Datenmodel.GrundDaten.StoffStromBuchungen.StoffStromBuchung)
                ' The setter only appends to StoffListe, the sort descriptions and
                ' DosierEinheiten. Assigning Daten a second time therefore duplicates entries, so
                ' it is meant to be set once.
                _Daten = value

                ' Adds one entry for each master-data flow type.
                For Each Mtyp As StoffStromTypen.StoffStromTyp In DModell.Stammdaten.StoffStromTyp.GetList
                    Dim Me3 As New VmZAStoffItem
                    Me3.PortalStoff = Mtyp
                    StoffListe.Add(Me3)
                Next

                ' Own materials are only offered when their Anzeigen flag is set.
                For Each m As Datenmodel.GrundDaten.StoffStromEigenmaterialien.StoffStromEingenmaterial In DModell.Grunddaten.StoffStromEigenmaterial.MaterialListe.Values
                    If m.Anzeigen Then
                        Dim Ns As New VmZAStoffItem
                        Ns.EigenStoff = m
                        StoffListe.Add(Ns)
                    End If

                Next

                ' The backing field is assigned directly, so the AktuellerStoff setter does not
                ' write back to the booking during setup. Own materials are matched by Id, flow
                ' types by object reference.
                If Me._Daten.EigenStoff IsNot Nothing Then
                    _AktuellerStoff = StoffListe.FirstOrDefault(Function(E) E.EigenStoff IsNot Nothing AndAlso E.EigenStoff.Id = _Daten.EigenStoff.Id)

                ElseIf _Daten.StoffStromTyp IsNot Nothing Then
                    _AktuellerStoff = StoffListe.FirstOrDefault(Function(s) s.PortalStoff IsNot Nothing AndAlso s.PortalStoff Is _Daten.StoffStromTyp)
                Else
                    _AktuellerStoff = Nothing
                End If

                BuchungsModus = value.Bereich
                ' Modes whose value is above 200 are treated as outflows and get the
                ' "Abgabe"/"Erlös" labels. All other modes keep IstAbgabe False and use
                ' "Zugang"/"Preis".
                If value.Bereich > 200 Then
                    IstAbgabe = True
                    Modus = "Abgabe"
                    PreisTXT = "Erlös"
                Else
                    Modus = "Zugang"
                    PreisTXT = "Preis"
                End If
                ' Maps the mode to the filter category and to optional UI flags. Any mode not
                ' listed leaves StoffKategorie at its default and only shows the mode value in a
                ' message box.
                Select Case BuchungsModus
                    ' Organic fertiliser modes enable group selection. Until AktuelleGruppe is
                    ' set, the Dung filter hides every flow type.
                    Case AufAbnahmeModi.ZuOrgDünger, AufAbnahmeModi.AbOrgDünger
                        HatGruppen = True
                        GruppenListe = New Dictionary(Of String, String)
                        GruppenListe.Add("org.HD", "Organische Handelsdünger")
                        GruppenListe.Add("Kompost", "Kompost")
                        GruppenListe.Add("SO", "Sonstige Düngemittel")
                        StoffKategorie = StoffKategorien.Dung

                    Case AufAbnahmeModi.ZuSaatgut, AufAbnahmeModi.AbSaatgut
                        StoffKategorie = StoffKategorien.Saatgut
                    Case AufAbnahmeModi.AbMilch
                        StoffKategorie = StoffKategorien.Milch
                        HatZusatzdetail = True
                        ZusatzEinheit = "% Eiweiß"
                    Case AufAbnahmeModi.AbNutztierSchlacht
                        BezugMenge = "(Schlachtgewicht)"
                        StoffKategorie = StoffKategorien.TierSG
                    Case AufAbnahmeModi.AbTierischesProdukt
                        StoffKategorie = StoffKategorien.TierischesProdukt
                    Case AufAbnahmeModi.AbPflanzlichesProdukt
                        StoffKategorie = StoffKategorien.Pflanzenbau
                        HatZusatzdetail = True
                        ZusatzEinheit = "% Trockensubstanz"
                    Case AufAbnahmeModi.ZuFuttermittel
                        StoffKategorie = StoffKategorien.Futtermittel
                    Case AufAbnahmeModi.ZuTiere
                        StoffKategorie = StoffKategorien.Tier
                    ' Coarse-feed outflow reuses the feed category but switches the filter to
                    ' coarse feed only.
                    Case AufAbnahmeModi.AbGrobFutter
                        MaterialFilter.NurGrobFutter = True
                        StoffKategorie = StoffKategorien.Futtermittel
                    Case AufAbnahmeModi.ZuSubstratBG
                        StoffKategorie = StoffKategorien.Substrat
                    Case AufAbnahmeModi.AbWirtDünger
                        StoffKategorie = StoffKategorien.Wirtschaftsdünger
                    Case AufAbnahmeModi.AbPflanzlichesProduktOGS
                        StoffKategorie = StoffKategorien.PflanzenbauOGS
                        HatZusatzdetail = True
                        ZusatzEinheit = "% Trockensubstanz"
                    Case Else
                        MsgBox(BuchungsModus)
                End Select

                ' The sort is added before the filter is applied. Assigning the Filter delegate
                ' refreshes the view, so the list appears sorted and filtered together.
                StoffView.SortDescriptions.Add(New SortDescription("Name", ListSortDirection.Ascending))
                MaterialFilter.Kategorie = StoffKategorie
                FiltereMaterial()
                ' The dosing-unit choices are three fixed master-data elements, fetched by index.
                DosierEinheiten.Add(DModell.Stammdaten.DosierEH.GetElement(2))
                DosierEinheiten.Add(DModell.Stammdaten.DosierEH.GetElement(24))
                DosierEinheiten.Add(DModell.Stammdaten.DosierEH.GetElement(22))

            End Set
        End Property
        Public Property StoffKategorie As StoffKategorien
        ''' <summary>
        ''' This is the default wording. Only slaughter outflow replaces it.
        ''' </summary>
        Public Property BezugMenge As String = "(Frischmasse / Lebendgewicht)"
        Public Property ZusatzEinheit As String
        Public Property PreisTXT As String
        Public Parent As StoffStromVW
        Public Property IstGärrest As Boolean
        Public Property DosierEinheiten As New List(Of Einheiten.Einheit)

        Private _AktuellerStoff As VmZAStoffItem
        ''' <summary>
        ''' The setter writes both references into the booking, so picking an own material clears
        ''' the flow type and the reverse. A Nothing value throws, and Daten must already be set.
        ''' </summary>
        Public Property AktuellerStoff As VmZAStoffItem
            Get
                Return _AktuellerStoff
            End Get
            Set(value As VmZAStoffItem)
                _AktuellerStoff = value
                Daten.EigenStoff = value.EigenStoff
                Daten.StoffStromTyp = value.PortalStoff

            End Set
        End Property

        Public Property StoffListe As New ObjectModel.ObservableCollection(Of VmZAStoffItem)
        ''' <summary>
        ''' Field initializers run in declaration order, so StoffListe already exists when the view
        ''' is built around it.
        ''' </summary>
        Public Property StoffView As New ListCollectionView(StoffListe)
        Public Property SoffItem As VmZAStoffItem
        ''' <summary>
        ''' Reassigning the delegate makes the ListCollectionView refresh. This is how changes to
        ''' the filter's properties become visible.
        ''' </summary>
        Private Sub FiltereMaterial()
            StoffView.Filter = AddressOf MaterialFilter.Filter

        End Sub
        ''' <summary>
        ''' Holds the filter criteria and decides which list entries the view shows. Any item that
        ''' no Case accepts falls through to False.
        ''' </summary>
        Private Class StoffFilter
            Public Property Kategorie As StoffKategorien
            Public Property WDGruppe As String
            Public Property NurGrobFutter As Boolean
            Public Property NurBioGas As Boolean
            Public Property AuchOGS As Boolean
            Public Function Filter(item As Object) As Boolean
                Dim i As VmZAStoffItem = TryCast(item, VmZAStoffItem)
                If i Is Nothing Then Return False
                If i.PortalStoff IsNot Nothing Then
                    Dim Mtyp As Datenmodel.Stammdaten.StoffStromTypen.StoffStromTyp = i.PortalStoff
                    Select Case Kategorie
                        Case StoffKategorien.Saatgut
                            If Mtyp.Kategorie = "Saat" Then Return True
                        Case StoffKategorien.Dung
                            ' Fertiliser entries need a chosen main group that matches. The Ids
                            ' "wogd" and "sonst" are always excluded.
                            If Mtyp.Kategorie = "Dung" Then

                                If String.IsNullOrWhiteSpace(WDGruppe) Then Return False
                                If Mtyp.HauptGruppe = WDGruppe AndAlso Mtyp.Id <> "wogd" AndAlso Mtyp.Id <> "sonst" Then Return True
                            End If

                        Case StoffKategorien.Wirtschaftsdünger
                            ' Matches the group text against WDGruppe, which stays Nothing until
                            ' AktuelleGruppe is assigned.
                            If Mtyp.Kategorie = "Dung" AndAlso Mtyp.HauptGruppe = WDGruppe Then Return True
                        Case StoffKategorien.Futtermittel
                            If Mtyp.Kategorie = "FuMi" Then
                                ' With coarse-only on, a FuMi entry passes exactly when FutterGrob
                                ' is set. With it off, every FuMi entry passes through the ElseIf
                                ' branch below.
                                If NurGrobFutter Then Return Mtyp.FutterGrob
                                If NurGrobFutter AndAlso Boolean.Parse(Mtyp.HauptGruppe) Then
                                    Return True
                                ElseIf Not NurGrobFutter Then
                                    Return True
                                End If
                            ElseIf Mtyp.Kategorie = "Kult" Then

                                ' Crop entries are hidden in coarse-only mode. Otherwise they pass
                                ' when they are marked as feed.
                                If NurGrobFutter Then Return False
                                If Mtyp.Futtermittel Then Return True
                            End If
                        Case StoffKategorien.Substrat

                            ' For substrate, FuMi entries pass when they are coarse feed and crop
                            ' entries pass when they are not. The Debug.Write calls only trace the
                            ' group and do not change the result.
                            If Mtyp.Kategorie = "FuMi" Then
                                Return Mtyp.FutterGrob
                            ElseIf Mtyp.Kategorie = "Kult" Then
                                Dim f = Not Mtyp.FutterGrob

                                If Mtyp.Name.Contains("Ackergras") Then
                                    Debug.Write(Mtyp.HauptGruppe)
                                ElseIf Mtyp.Name.Contains("Zucker") Then
                                    Debug.Write(Mtyp.HauptGruppe)
                                End If
                                Return f
                            Else
                            End If
                        Case StoffKategorien.TierischesProdukt
                            ' Animal products cover every "Tier" group except MILCH, which has its
                            ' own category below.
                            If Mtyp.Kategorie = "Tier" AndAlso Mtyp.HauptGruppe <> "MILCH" Then
                                Return True
                            End If
                        Case StoffKategorien.Milch
                            If Mtyp.Kategorie = "Tier" AndAlso Mtyp.HauptGruppe = "MILCH" Then
                                Return True
                            End If
                        Case StoffKategorien.Tier
                            ' Live animals exclude the product groups MILCH, EIER and WOLLE.
                            If Mtyp.Kategorie = "Tier" AndAlso
                                Mtyp.HauptGruppe <> "MILCH" AndAlso
                                 Mtyp.HauptGruppe <> "EIER" AndAlso
                                 Mtyp.HauptGruppe <> "WOLLE" Then
                                Return True
                            End If
                        Case StoffKategorien.TierSG
                            ' Cattle and pigs are matched by group, sheep and goats by exact name.
                            ' Or evaluates every operand, which is harmless here.
                            If Mtyp.Kategorie = "Tier" AndAlso
                                (Mtyp.HauptGruppe = "RIND" Or
                                Mtyp.HauptGruppe = "SCHWEIN" Or
                                Mtyp.Name = "Schafe" Or
                                Mtyp.Name = "Ziegen") Then
                                Return True
                            End If
                        Case StoffKategorien.Pflanzenbau
                            ' Biogas-capable crops pass when AuchOGS is set, otherwise only when
                            ' they are feed. FuMi entries pass when they are feed.
                            If Mtyp.Kategorie = "Kult" AndAlso Mtyp.Biogas Then
                                If AuchOGS Then Return True Else Return Mtyp.Futtermittel

                            ElseIf Mtyp.Kategorie = "FuMi" Then
                                Return Mtyp.Futtermittel

                            End If
                        Case StoffKategorien.PflanzenbauOGS
                            ' OGS crop products are exactly the crop entries that are not feed.
                            If Mtyp.Kategorie = "Kult" AndAlso Not Mtyp.Futtermittel Then
                                Return True
                            End If
                    End Select
                ElseIf i.EigenStoff IsNot Nothing Then
                    ' Own materials are offered only in the feed category, and not when
                    ' coarse-only is set.
                    Return Me.Kategorie = StoffKategorien.Futtermittel AndAlso Not NurGrobFutter
                End If
                Return False
            End Function
        End Class
        ''' <summary>
        ''' A single filter instance whose properties are changed in place. The view keeps calling
        ''' its Filter method.
        ''' </summary>
        Private MaterialFilter As New StoffFilter

        Private _GruppenListe As Dictionary(Of String, String)
        Public Property GruppenListe As Dictionary(Of String, String)
            Get
                Return _GruppenListe
            End Get
            Set(value As Dictionary(Of String, String))
                _GruppenListe = value
            End Set
        End Property

        Private _AktuelleGruppe As String
        ''' <summary>
        ''' Storing the group updates the shared filter and reapplies it, so the material list
        ''' shrinks to that group at once.
        ''' </summary>
        Public Property AktuelleGruppe As String
            Get
                Return _AktuelleGruppe
            End Get
            Set(value As String)
                _AktuelleGruppe = value
                MaterialFilter.WDGruppe = AktuelleGruppe
                FiltereMaterial()
            End Set
        End Property
        Public Property HatGruppen As Boolean
        Public Property Modus As String

        Public Property BuchungsModus As AufAbnahmeModi
        Public Property IstAbgabe As Boolean
        ''' <summary>
        ''' Lets callers run the IDataErrorInfo check for a property name without using the default
        ''' indexer.
        ''' </summary>
        Public Function ItemCheck(columName As String) As String
            Return Me(columName)
        End Function
        ''' <summary>
        ''' Validates the quantity through Prüfen.WertCheck, storing the outcome in bMenge, and
        ''' requires a selected material. Any other column name returns an empty message. Each call
        ''' raises a change for DatenOK so bound controls re-evaluate it.
        ''' </summary>
        Default Public ReadOnly Property Item(columnName As String) As String Implements IDataErrorInfo.Item
            Get
                Dim msg As String = ""
                Select Case columnName
                    Case NameOf(Daten.Menge)
                        bMenge = Prüfen.WertCheck(Daten.Menge, msg, 0, True, False, Nothing, 0, False)
                    Case NameOf(AktuellerStoff)
                        If AktuellerStoff Is Nothing Then
                            msg = "Eintrag wählen"
                            bTyp = False
                        Else
                            bTyp = True
                        End If

                End Select
                OnPropertyChanged(NameOf(DatenOK))
                Return msg

            End Get
        End Property
        Public Property HatZusatzdetail As Boolean
        Public ReadOnly Property BiogasErfassug As Boolean
            Get
                Return False
            End Get
        End Property
        ''' <summary>
        ''' Both flags start False, so DatenOK stays False until each of the two columns has been
        ''' validated successfully.
        ''' </summary>
        Private bMenge, bTyp As Boolean
        Public ReadOnly Property DatenOK As Boolean
            Get
                Return bMenge And bTyp
            End Get
        End Property

        ''' <summary>
        ''' There is no object-level error. The empty string signals that to WPF binding.
        ''' </summary>
        Public ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
            Get
                Return ""
            End Get
        End Property

        Public Property ShowBG As Boolean = False

        Public Sub OnMaterial()

        End Sub
    End Class
    ''' <summary>
    ''' Wraps either an own material or a master-data flow type as one selectable entry. When both
    ''' are set, the own material takes precedence for Name and Id.
    ''' </summary>
    Public Class VmZAStoffItem
        Public Property EigenStoff As Datenmodel.GrundDaten.StoffStromEigenmaterialien.StoffStromEingenmaterial
        Public Property PortalStoff As Datenmodel.Stammdaten.StoffStromTypen.StoffStromTyp
        Public ReadOnly Property Name As String
            Get
                If EigenStoff IsNot Nothing Then
                    Return EigenStoff.Name
                ElseIf PortalStoff IsNot Nothing Then
                    Return PortalStoff.Name
                Else
                    ' This text is shown when the entry wraps neither source.
                    Return "NIX DRIN"
                End If
            End Get
        End Property
        Public ReadOnly Property Id As String
            Get
                ' An own material's Id is converted to text. Otherwise the flow type's Id is used,
                ' which throws if both are Nothing.
                If EigenStoff IsNot Nothing Then Return EigenStoff.Id.ToString Else Return PortalStoff.Id
            End Get
        End Property
    End Class

End Namespace
