' View model for recording one material inflow or outflow (Abgabe, Aufnahme or NaWaRo) held in
' Daten. The constructor ties four ListCollectionViews over shared model lists to small filter
' classes. It then sets Erfassungsmodus, whose setter picks the window colour, title and
' visibility flags and hands the mode to the material filter. The one MaterialienFilter object
' keeps mode, year, business and reference material; each change to one of these is followed by
' FiltereMaterial so the list is re-evaluated. Validation runs through IDataErrorInfo and
' ItemCheck, which set flags that DatenOK combines.
Imports System.ComponentModel
Imports System.Windows.Data
Imports System.Windows.Media
Imports Datenmodel


Namespace Biogas


Public Class vmZuAbgang
    Inherits ViewModellMaster
    Implements IDataErrorInfo

    ''' <summary>
    ''' Holds the criteria for MaterialView; its fields are changed in place by the view model and
    ''' take effect only when FiltereMaterial reassigns the filter.
    ''' </summary>
    Private Class MaterialienFilter
        Public ZeigeStandard As Boolean
        ''' <summary>
        ''' Defaults to True and is cleared only by the Abgabe mode setup; only the Abgabe branch of
        ''' Filter reads it.
        ''' </summary>
        Public IstBGA As Boolean = True
        Public Modus As ErfassungsModi
        Public Betrieb As Datenmodel.GrundDaten.Betriebe.Betrieb
        Public Jahr As Integer
        Public RefDung As Datenmodel.Betriebsmittel.WirtschaftsDuenger
        ''' <summary>
        ''' Order matters: entries without a type or with type Id 104 are dropped first, even as
        ''' reference material; the reference material otherwise passes at once, skipping the mode,
        ''' year and Anzeigen tests.
        ''' </summary>
        Public Function Filter(item As Object) As Boolean

            Dim tmp = TryCast(item, Datenmodel.Betriebsmittel.WirtschaftsDuenger)

            Filter = False
            If tmp IsNot Nothing Then
                If tmp.WirtschaftsduengerTyp Is Nothing Then
                    Return False
                End If
                If tmp.WirtschaftsduengerTyp.Id = 104 Then
                    Return False
                End If
                If RefDung IsNot Nothing AndAlso RefDung.Id = tmp.Id Then Return True

                Select Case Modus

                    Case ErfassungsModi.NaWaRo
                        ' Returns directly, so only type Id -999 counts and neither year nor
                        ' Anzeigen is checked.
                        Return tmp.WirtschaftsduengerTyp.Id = -999
                    Case ErfassungsModi.Abgabe
                        ' Biogas case: only entries whose reference type is IstGaerrest pass,
                        ' minus type Id -998; ZeigeStandard and Betrieb play no part here.
                        If IstBGA Then
                            Filter = tmp.ReferenzTyp IsNot Nothing AndAlso tmp.ReferenzTyp.IstGaerrest AndAlso tmp.WirtschaftsduengerTyp.Id <> -998
                        Else
                            If tmp.WirtschaftsduengerTyp.Id <> -999 AndAlso
                                    tmp.WirtschaftsduengerTyp.Id <> -998 AndAlso
                                    tmp.WirtschaftsduengerTyp.Id <> 4 Then
                                Filter = True
                                If ZeigeStandard = False Then
                                    Filter = tmp.WirtschaftsduengerTyp.Id <> 0
                                End If
                                ' Compares instances: an entry tied to another business is hidden,
                                ' while an entry without a business stays visible.
                                If Filter AndAlso Betrieb IsNot Nothing AndAlso Not tmp.Betrieb Is Nothing Then Filter = tmp.Betrieb Is Betrieb
                            End If
                        End If

                    Case ErfassungsModi.Aufnahme
                        If tmp.WirtschaftsduengerTyp.Id <> -999 AndAlso
                           tmp.WirtschaftsduengerTyp.Id <> -998 AndAlso
                           tmp.WirtschaftsduengerTyp.Id <> 4 Then
                            Filter = True
                            If ZeigeStandard = False Then
                                Filter = tmp.WirtschaftsduengerTyp.Id <> 0
                            End If
                            ' For type Ids 1 to 6 the entry must belong to exactly this Betrieb
                            ' instance; if Betrieb is Nothing, only such entries without a
                            ' business pass.
                            If tmp.WirtschaftsduengerTyp.Id >= 1 AndAlso tmp.WirtschaftsduengerTyp.Id < 7 Then
                                If Filter Then
                                    Filter = tmp.Betrieb Is Betrieb
                                End If
                            End If
                        End If
                End Select
                If Filter Then
                    If tmp.Jahr > 0 AndAlso Jahr > 0 Then

                        ' Accepts the year and its neighbours: with Jahr 10, entries of years 9,
                        ' 10 and 11 pass; a year of 0 or less on either side skips this test.
                        Filter = tmp.Jahr = Jahr Or tmp.Jahr = Jahr - 1 Or tmp.Jahr = Jahr + 1
                    End If
                End If
                ' Hidden entries are dropped last, after every other test passed.
                If Filter Then Filter = tmp.Anzeigen
            End If
        End Function
    End Class

    Private Class TransporteuerFilter
        Public Function Filter(item As Object) As Boolean
            Dim tmp = TryCast(item, Datenmodel.GrundDaten.Betriebe.Betrieb)

            ' Only displayed businesses marked as transporters are offered.
            Filter = tmp IsNot Nothing AndAlso tmp.Anzeigen AndAlso tmp.Transporteur
        End Function
    End Class

    Private Class PartnerFilter
        Public Abgabe As Boolean
        Public ReferenzBetrieb As Datenmodel.GrundDaten.Betriebe.Betrieb
        Public Function Filter(item As Object) As Boolean
            Dim tmp = TryCast(item, Datenmodel.GrundDaten.Betriebe.Betrieb)

            ' The reference business itself is never offered as partner, compared by Id.
            If ReferenzBetrieb IsNot Nothing AndAlso tmp.Id = ReferenzBetrieb.Id Then Return False
            ' Outflows list receivers (Abnehmer); every other mode lists suppliers (Lieferant).
            If Abgabe Then
                Filter = (tmp IsNot Nothing) AndAlso tmp.Anzeigen AndAlso tmp.Abnehmer
            Else
                Filter = (tmp IsNot Nothing) AndAlso tmp.Anzeigen AndAlso tmp.Lieferant
            End If
        End Function
    End Class

    Private Class ReferenzFilter
        Public Function Filter(item As Object) As Boolean
            Dim tmp = TryCast(item, Datenmodel.Stammdaten.ReferenzTypen.ReferenzTyp)

            ' Only reference types of the WirtschaftsDünger group are offered.
            Filter = (tmp IsNot Nothing) AndAlso tmp.Gruppe = Datenmodel.Stammdaten.ReferenzTypen.ReferenzGruppe.WirtschaftsDünger
        End Function
    End Class

    ''' <summary>
    ''' Field initializers have already built the views and MaterialFilter when this body runs. Jahr
    ''' and, for Abgabe, the business go into the filter before Erfassungsmodus is set, because that
    ''' setter applies the filter.
    ''' </summary>
    Public Sub New(ByVal Modus As ErfassungsModi, ByVal Jahr As Integer, ByVal Referenzbetrieb As Datenmodel.GrundDaten.Betriebe.Betrieb)
        MyBase.New()

        Dim tf As New TransporteuerFilter
        TransporteuerView.Filter = AddressOf tf.Filter
        TransporteuerView.SortDescriptions.Add(New ComponentModel.SortDescription("Name", ComponentModel.ListSortDirection.Ascending))

        Dim pf As New PartnerFilter
        pf.ReferenzBetrieb = Referenzbetrieb
        If Modus = ErfassungsModi.Abgabe Then pf.Abgabe = True

        ParnterView.Filter = AddressOf pf.Filter
        ParnterView.SortDescriptions.Add(New ComponentModel.SortDescription("Name", ComponentModel.ListSortDirection.Ascending))

        Dim f As New ReferenzFilter

        ReferenMaterialView.Filter = AddressOf f.Filter
        If Modus = ErfassungsModi.Abgabe Then
            ' In the other modes the filter's Betrieb is set later by the Partner setter.
            MaterialFilter.Betrieb = Referenzbetrieb
        End If
        MaterialFilter.Jahr = Jahr
        Erfassungsmodus = Modus

    End Sub

    ''' <summary>
    ''' Lets the given material pass the filter regardless of mode, year and Anzeigen, then
    ''' reapplies the filter.
    ''' </summary>
    Public Sub RefernzWD(value As Datenmodel.Betriebsmittel.WirtschaftsDuenger)
        MaterialFilter.RefDung = value
        FiltereMaterial()
    End Sub
    Public Property Daten As Datenmodel.Betriebsmittel.WDZuAbgaengeMengen.WdZuAbgangMenge
    Public Property IstAnalyse As Boolean
    Public Sub OnPartnerVerwaltung()
        Dim fw As New DatenVerwaltung.Betriebsdaten.vmPartner
        fw.Show()
    End Sub
    ''' <summary>
    ''' One partner property mapped onto Aufnehmer for outflows and Lieferant otherwise; Daten must
    ''' be a ZuAbgangMenge or the casts throw.
    ''' </summary>
    Public Property Partner As Datenmodel.GrundDaten.Betriebe.Betrieb
        Get
            If Erfassungsmodus = ErfassungsModi.Abgabe Then
                Return CType(Daten, Datenmodel.Betriebsmittel.ZuAbgaengeMengen.ZuAbgangMenge).Aufnehmer
            Else
                Return CType(Daten, Datenmodel.Betriebsmittel.ZuAbgaengeMengen.ZuAbgangMenge).Lieferant
            End If
        End Get
        Set(value As Datenmodel.GrundDaten.Betriebe.Betrieb)
            If Erfassungsmodus = ErfassungsModi.Abgabe Then
                CType(Daten, Datenmodel.Betriebsmittel.ZuAbgaengeMengen.ZuAbgangMenge).Aufnehmer = value
            Else
                CType(Daten, Datenmodel.Betriebsmittel.ZuAbgaengeMengen.ZuAbgangMenge).Lieferant = value
                ' Choosing a supplier limits the material list to that supplier's entries.
                MaterialFilter.Betrieb = value
                FiltereMaterial()
            End If
        End Set
    End Property
    Public Property Farbe As Color
    Public Property FensterTitel As String
    Public Property ShowTSNaWaRo As Boolean
    Public Property ShowRefMat As Boolean
    Public Property ShowTransporteuer As Boolean
    Public Property PartnerLabel As String = "Lieferant"
    Public Property HatDetails As Boolean
    Public Property ZeigeStandardDuenger As Boolean
    Public Property MaterialFix As Boolean
    ''' <summary>
    ''' Setting a material fills or clears Daten's nutrient values: type Ids 1 to 10 and 104 copy N,
    ''' P, K, NH4, NTier, Mg, TS and the reference code from it; other types clear them, except Id
    ''' -998, which leaves values and flags as they are; Nothing only clears Mittel.
    ''' </summary>
    Public Property Material As Datenmodel.Betriebsmittel.WirtschaftsDuenger
        Get

            Return CType(Daten, Datenmodel.Betriebsmittel.ZuAbgaengeMengen.ZuAbgangMenge).Mittel
        End Get
        Set(value As Datenmodel.Betriebsmittel.WirtschaftsDuenger)
            CType(Daten, Datenmodel.Betriebsmittel.ZuAbgaengeMengen.ZuAbgangMenge).Mittel = value
            If value IsNot Nothing Then
                ' AndAlso binds tighter than OrElse, so this reads (Id 1 to 10) OrElse (Id 104).
                If value?.WirtschaftsduengerTyp?.Id >= 1 AndAlso value.WirtschaftsduengerTyp?.Id <= 10 OrElse
                    value.WirtschaftsduengerTyp?.Id = 104 Then
                    ShowRefMat = True
                    HatDetails = True
                    Daten.NGehalt = Material.NGehalt
                    Daten.PGehalt = Material.PGehalt
                    Daten.KGehalt = Material.KGehalt
                    Daten.NH4Gehalt = Material.NH4Gehalt
                    Daten.NTier = Material.NTier
                    Daten.MgGehalt = Material.MgGehalt
                    Daten.TS = Material.TS
                    BWCode = Material.ReferenzTyp?.Id
                Else
                    If value.WirtschaftsduengerTyp.Id <> -998 Then
                        Daten.NTier = Nothing
                        Daten.NH4Gehalt = Nothing
                        Daten.NGehalt = Nothing
                        Daten.PGehalt = Nothing
                        Daten.KGehalt = Nothing
                        Daten.MgGehalt = Nothing
                        Daten.TS = Nothing
                        ShowRefMat = False
                        HatDetails = False
                        BWCode = Nothing
                    End If

                End If
            End If
            ' ShowRefMat and HatDetails raise no notifications themselves, so the bindings are
            ' told here.
            OnPropertyChanged("Daten")
            OnPropertyChanged("Material")
            OnPropertyChanged("ShowRefMat")
            OnPropertyChanged("HatDetails")
        End Set
    End Property
    Public Property BWCode As String
        Get

            Return Daten.BWCode
        End Get
        Set(value As String)
            Daten.BWCode = value
            OnPropertyChanged("BWCode")
        End Set
    End Property

    Private _Erfassungsmodus As ErfassungsModi
    Public Property Erfassungsmodus As ErfassungsModi
        Get
            Return _Erfassungsmodus
        End Get
        Set(value As ErfassungsModi)
            _Erfassungsmodus = value
            Select Case _Erfassungsmodus
                Case ErfassungsModi.Abgabe
                    Farbe = Colors.LightSalmon
                    FensterTitel = "Abgabe"
                    ShowTransporteuer = True
                    PartnerLabel = "Empfänger"

                    ZeigeStandardDuenger = True
                    ' Outside a business of type Id 10, and with biogas off in the settings, the
                    ' filter uses the non-biogas outflow rules.
                    If DModell.AktuellerBetrieb.BetriebsTyp.Id <> 10 AndAlso Not DModell.AktuelleSettings.BioGas Then
                        MaterialFilter.IstBGA = False
                    End If


                Case ErfassungsModi.Aufnahme
                    Farbe = Colors.MistyRose
                    FensterTitel = "Zugang"
                    ShowTransporteuer = True
                    ZeigeStandardDuenger = True

                Case ErfassungsModi.NaWaRo
                    Farbe = Colors.LightGreen
                    FensterTitel = "Aufnahme NaWaRo"
                    ShowTSNaWaRo = True
                    HatDetails = False
                    ShowTransporteuer = False

            End Select
            ' Each mode is passed on to the filter and the filter reapplied, so the material list
            ' matches the mode.
            MaterialFilter.Modus = _Erfassungsmodus
            FiltereMaterial()
            MaterialView.SortDescriptions.Add(New ComponentModel.SortDescription("Name", ComponentModel.ListSortDirection.Ascending))

        End Set
    End Property
    ''' <summary>
    ''' Single filter instance shared by the constructor, Partner, RefernzWD, ZeigeStandard and
    ''' Erfassungsmodus.
    ''' </summary>
    Private MaterialFilter As New MaterialienFilter
    Private Sub FiltereMaterial()
        ' Reassigning the Filter delegate makes the ListCollectionView refresh, which is how
        ' changed filter fields take effect.
        MaterialView.Filter = AddressOf MaterialFilter.Filter

    End Sub
    Private _ZeigeStandard As Boolean
    Public Property ZeigeStandard As Boolean
        Get
            Return _ZeigeStandard
        End Get
        Set(value As Boolean)
            _ZeigeStandard = value
            ' When False, entries of type Id 0 are hidden in the Aufnahme and non-biogas Abgabe
            ' branches.
            MaterialFilter.ZeigeStandard = value
            FiltereMaterial()
        End Set
    End Property
    ''' <summary>
    ''' Transporter and partner views share one business list but filter it independently.
    ''' </summary>
    Public Property TransporteuerView As New ListCollectionView(DModell.Grunddaten.Betriebe.BetriebsListe.DataCollection)
    Public Property ParnterView As New ListCollectionView(DModell.Grunddaten.Betriebe.BetriebsListe.DataCollection)
    Public Property MaterialView As New ListCollectionView(DModell.Betriebsmittel.Wirtschftsduenger.WDListe.DataCollection)
    Public Property ReferenMaterialView As New ListCollectionView(CType(DModell.Stammdaten.ReferenzTyp, Datenmodel.Stammdaten.StammdatenMasterString).GetList)

    ''' <summary>
    ''' Checks Menge for callers outside IDataErrorInfo; other column names return an empty message
    ''' and leave the flags alone. The message returned is whatever s holds after Prüfen.WertCheck.
    ''' </summary>
    Public Function ItemCheck(columnName As String) As String
        Dim s As String = ""

        Select Case columnName

            Case "Menge"
                bMenge = Prüfen.WertCheck(CType(Daten, Datenmodel.Betriebsmittel.ZuAbgaengeMengen.ZuAbgangMenge).Menge, s, 0, True, False, Nothing, 0, False)
        End Select
        ' Raised on every check so a binding to DatenOK re-reads the flags.
        OnPropertyChanged("DatenOK")
        Return s

    End Function

    ''' <summary>
    ''' Material is valid once any entry is chosen; BWCode is checked only while ShowRefMat is set
    ''' and otherwise counts as valid.
    ''' </summary>
    Public ReadOnly Property Item(columnName As String) As String Implements IDataErrorInfo.Item
        Get
            Dim s As String = ""
            Select Case columnName
                Case "Material"
                    If Material Is Nothing Then
                        bMat = False
                        s = "Eintrag wählen"
                    Else
                        bMat = True
                    End If
                Case "BWCode"
                    If ShowRefMat Then bReferenz = Prüfen.WertCheck(BWCode, s, 1, False, False, Nothing, 0, False) Else bReferenz = True

            End Select
            OnPropertyChanged("DatenOK")
            Return s
        End Get
    End Property

    ''' <summary>
    ''' All flags start False, so DatenOK stays False until Material, BWCode and Menge have each
    ''' been validated and passed.
    ''' </summary>
    Private bMat, bReferenz, bN, bP, bK, bTS, bDatum, bMenge As Boolean
    Public ReadOnly Property DatenOK As Boolean
        Get
            Return bReferenz And bMenge And bMat
        End Get
    End Property

    Public ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
        Get
            ' No object-level error; messages come per column from Item.
            Return ""
        End Get
    End Property
End Class
End Namespace
