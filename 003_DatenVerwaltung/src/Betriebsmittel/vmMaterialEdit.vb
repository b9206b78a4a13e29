' View model for editing one WirtschaftsDuenger record in WPF. Assigning Daten decides from the
' type Id which fields may be edited, then derives the N efficacy figures; Daten must be set
' before any other property is read, since almost all of them reach into it. Validation runs
' through the IDataErrorInfo indexer and ItemCheck, which each store a per-field flag and re-raise
' DatenOK, so DatenOK combines the latest result of every check. Changes to the reference type,
' NH4Gehalt or NGehalt all funnel into WirksamkeitBerechnen, which recomputes the percentages and
' announces the dependent properties.
Imports System.ComponentModel
Imports System.Windows.Data
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.Stammdaten
Imports DatenTools.WPFTools

Namespace Betriebsmittel

    Public Class vmMaterialEdit
        Inherits ViewModellMaster
        Implements IDataErrorInfo

        ''' <summary>
        ''' The setter only unlocks and never relocks. Id 99 unlocks everything, and Ids 1 to 6
        ''' unlock NTier only while it is 0. Other Ids keep the state left by the constructor or an
        ''' earlier assignment. The value and its WirtschaftsduengerTyp must not be Nothing, because
        ''' Id is read directly.
        ''' </summary>
        Public Property Daten As WirtschaftsDuenger
            Get
                Return _Daten
            End Get
            Set(value As WirtschaftsDuenger)
                _Daten = value
                If _Daten.WirtschaftsduengerTyp.Id = 99 Then
                    IsReadOnly = False
                    NTierIsReadOnly = False
                ElseIf _Daten.WirtschaftsduengerTyp.Id >= 1 AndAlso _Daten.WirtschaftsduengerTyp.Id <= 6 Then
                    If _Daten.NTier = 0 Then NTierIsReadOnly = False
                End If
                WirksamkeitBerechnen()
            End Set
        End Property
        Private _Daten As WirtschaftsDuenger
        Public Property IsReadOnly As Boolean
        Public Property NTierIsReadOnly As Boolean

        ''' <summary>
        ''' Starts fully locked. NurBiogas chooses whether the reference list shows only IstGaerrest
        ''' types or every type of group WirtschaftsDünger.
        ''' </summary>
        Public Sub New(NurBiogas As Boolean)
            IsReadOnly = True
            NTierIsReadOnly = True
            ' The view wraps a list copied from the map values at construction, so entries added
            ' to the map later do not show up.
            ReferenzTypView = New ListCollectionView(DModell.Stammdaten.ReferenzTyp.MapObject.Values.ToList)
            Dim refFilter As New ReferenzFilter With {.NurBiogas = NurBiogas}
            ReferenzTypView.Filter = AddressOf refFilter.Filter
        End Sub

        Public Property ReferenzTypView As ListCollectionView

        Public ReadOnly Property DosierEHListe As List(Of Einheiten.Einheit)
            Get
                Return DModell.Stammdaten.DosierEH.EinheitenListe(Einheiten.EinheitBereich.WDuenger, False)
            End Get
        End Property

        Public ReadOnly Property PreisEHListe As List(Of Einheiten.Einheit)
            Get
                Return DModell.Stammdaten.PreisEH.EinheitenListe(Einheiten.EinheitBereich.WDuenger, False)
            End Get
        End Property

        ''' <summary>
        ''' Writes through to Daten and notifies, so bindings read the value again and run its
        ''' indexer validation.
        ''' </summary>
        Public Property PreisEH As Einheiten.Einheit
            Get
                Return Daten.PreisEH
            End Get
            Set(value As Einheiten.Einheit)
                Daten.PreisEH = value
                OnPropertyChanged(NameOf(PreisEH))
            End Set
        End Property

        Public Property DosierEH As Einheiten.Einheit
            Get
                Return Daten.DosierEH
            End Get
            Set(value As Einheiten.Einheit)
                Daten.DosierEH = value
                OnPropertyChanged(NameOf(DosierEH))
            End Set
        End Property

        Public Property ReferenzDünger As ReferenzTypen.ReferenzTyp
            Get
                Return Daten.ReferenzTyp
            End Get
            Set(value As ReferenzTypen.ReferenzTyp)
                Daten.ReferenzTyp = value
                OnPropertyChanged(NameOf(ReferenzDünger))
                ' NH4Gehalt is announced too, because whether it is validated depends on the new
                ' type's IstKompost.
                OnPropertyChanged(NameOf(NH4Gehalt))
                WirksamkeitBerechnen()
            End Set
        End Property
        Public Property NH4Gehalt As Double
            Get
                Return Daten.NH4Gehalt
            End Get
            Set(value As Double)
                Daten.NH4Gehalt = value
                WirksamkeitBerechnen()
            End Set
        End Property

        ''' <summary>
        ''' Works like the indexer but covers Name, PGehalt, KGehalt, NTier and TS. Antwort starts
        ''' empty and is handed to Prüfen.WertCheck, which may fill in a message. The returned flag
        ''' feeds DatenOK.
        ''' </summary>
        Public Function ItemCheck(columnName As String) As String
            Dim Antwort As String = ""
            Select Case columnName
                Case "Name"
                    bName = Prüfen.WertCheck(Daten.Name, Antwort, PrüfTyp.Name, False, False, Nothing, 0, False)
                Case "PGehalt"
                    bP = Prüfen.WertCheck(Daten.PGehalt, Antwort, -1, True, False, Nothing, 0, False)
                Case "KGehalt"
                    bK = Prüfen.WertCheck(Daten.KGehalt, Antwort, -1, True, False, Nothing, 0, False)
                Case "NTier"
                    bNTier = Prüfen.WertCheck(Daten.NTier, Antwort, 0, False, False, Nothing, 0, False)
                Case "TS"
                    bTs = Prüfen.WertCheck(Daten.TS, Antwort, -1, True, False, Nothing, 0, False)
            End Select
            ' Raised after every check so DatenOK follows the flag that just changed.
            OnPropertyChanged(NameOf(DatenOK))
            Return Antwort
        End Function

        Public Default ReadOnly Property Item(columnName As String) As String Implements IDataErrorInfo.Item
            Get
                Dim Antwort As String = ""
                Select Case columnName
                    Case NameOf(ReferenzDünger)
                        If ReferenzDünger IsNot Nothing Then
                            bKat = True
                        Else
                            bKat = False
                            Antwort = "Eintrag wählen"
                        End If
                    Case NameOf(DosierEH)
                        bDosierEH = Prüfen.WertCheck(Daten.DosierEH, Antwort, 0, False, False, Daten.PreisEH, 0, False)
                        ' DosierEH and PreisEH are each checked against the other. When one turns
                        ' valid while the other is still flagged, the other is re-announced so its
                        ' check runs again.
                        If bDosierEH AndAlso Not bPreisEH Then OnPropertyChanged(NameOf(PreisEH))
                    Case NameOf(PreisEH)
                        bPreisEH = Prüfen.WertCheck(Daten.PreisEH, Antwort, 0, False, False, Daten.DosierEH, 0, False)
                        If bPreisEH AndAlso Not bDosierEH Then OnPropertyChanged(NameOf(DosierEH))
                    Case NameOf(NH4Gehalt)
                        ' NH4 is checked against NGehalt only for compost types. Otherwise, even
                        ' with no type chosen, it counts as valid.
                        If ReferenzDünger IsNot Nothing AndAlso ReferenzDünger.IstKompost Then
                            bNH4 = Prüfen.WertCheck(Daten.NH4Gehalt, Antwort, -1, True, False, Daten.NGehalt, 0, False)
                        Else
                            bNH4 = True
                        End If
                    Case NameOf(NGehalt)
                        bN = Prüfen.WertCheck(Daten.NGehalt, Antwort, -1, True, False, Nothing, 0, False)
                End Select
                OnPropertyChanged(NameOf(DatenOK))
                Return Antwort
            End Get
        End Property

        ''' <summary>
        ''' Keeps the larger of the NH4 share and the reference efficacy for each land use. Example:
        ''' NGehalt 5, NH4Gehalt 2 gives a share of 40. With WirksamkeitAcker 30, AckerIstNH4 is
        ''' True and WirkAProzent is 40; with 50, the flag is False and WirkAProzent is 50. With no
        ''' reference type, nothing changes.
        ''' </summary>
        Private Sub WirksamkeitBerechnen()
            If ReferenzDünger IsNot Nothing Then
                WirkAProzent = 0
                WirkGProzent = 0
                ' With NGehalt at 0 or below, both shares stay 0, which avoids dividing by zero.
                If Daten.NGehalt > 0 Then
                    WirkAProzent = NH4Gehalt / Daten.NGehalt * 100
                    WirkGProzent = NH4Gehalt / Daten.NGehalt * 100
                End If
                ' Compares against the share already rounded to a whole number by the Integer
                ' assignment; for example 1/3 gives 33.
                AckerIstNH4 = ReferenzDünger.WirksamkeitAcker < WirkAProzent
                GrünIstNH4 = ReferenzDünger.WirksamkeitGruen < WirkGProzent
                WirkAProzent = If(AckerIstNH4, WirkAProzent, ReferenzDünger.WirksamkeitAcker)
                WirkGProzent = If(GrünIstNH4, WirkGProzent, ReferenzDünger.WirksamkeitGruen)
                OnPropertyChanged(NameOf(WirkAProzent))
                OnPropertyChanged(NameOf(WirkGProzent))
                OnPropertyChanged(NameOf(AckerIstNH4))
                OnPropertyChanged(NameOf(GrünIstNH4))
                ' The Nwirk figures are computed inside Daten.Nwirksam, so raising notifications
                ' is enough to refresh them.
                OnPropertyChanged(NameOf(NwirkGruenland))
                OnPropertyChanged(NameOf(NwirkAcker))
            End If
        End Sub

        ''' <summary>
        ''' The setter ignores its value. The figure always comes from Daten.Nwirksam with "A" and
        ''' 0.
        ''' </summary>
        Public Property NwirkAcker As Double
            Get
                Return Daten.Nwirksam("A", 0)
            End Get
            Set(value As Double)

            End Set
        End Property
        ''' <summary>
        ''' Unlike the Acker figure, this passes "F" and the current year from DModell.
        ''' </summary>
        Public Property NwirkGruenland As Double
            Get
                Return Daten.Nwirksam("F", DModell.AktuellesJahr)
            End Get
            Set(value As Double)

            End Set
        End Property

        Public Property NGehalt As Double
            Get
                Return Daten.NGehalt
            End Get
            Set(value As Double)
                Daten.NGehalt = value
                WirksamkeitBerechnen()
            End Set
        End Property
        ''' <summary>
        ''' Stays Nothing until WirksamkeitBerechnen runs with a reference type, then is always True
        ''' or False.
        ''' </summary>
        Public Property AckerIstNH4 As Boolean?
        Public Property GrünIstNH4 As Boolean?

        Public Property WirkAProzent As Integer
        Public Property WirkGProzent As Integer

        ''' <summary>
        ''' All flags start False, so DatenOK stays False until each required check has run at least
        ''' once.
        ''' </summary>
        Private bName As Boolean
        Private bN As Boolean
        Private bP As Boolean
        Private bK As Boolean
        Private bMg As Boolean
        Private bNH4 As Boolean
        Private bKat As Boolean
        Private bNTier As Boolean
        Private bTs As Boolean
        Private bDosierEH As Boolean
        Private bPreisEH As Boolean

        ''' <summary>
        ''' While IsReadOnly is set, the N, P, K and TS checks are skipped. Name, reference type,
        ''' NH4, NTier and both units are always required.
        ''' </summary>
        Public ReadOnly Property DatenOK As Boolean
            Get
                Return (bName) _
                    And (IsReadOnly OrElse bN) _
                    And (IsReadOnly OrElse bP) _
                    And (IsReadOnly OrElse bK) _
                    And (bKat) _
                    And (bNH4) _
                    And (bNTier) _
                    And (IsReadOnly OrElse bTs) _
                    And (bDosierEH) _
                    And (bPreisEH)
            End Get
        End Property
        ''' <summary>
        ''' Always empty; messages are reported only per property through the indexer.
        ''' </summary>
        Public ReadOnly Property [Error] As String Implements IDataErrorInfo.[Error]
            Get
                Return ""
            End Get
        End Property

        Private Class ReferenzFilter
            Public NurBiogas As Boolean
            Public Function Filter(item As Object) As Boolean
                ' TryCast returns Nothing for items that are not ReferenzTyp, and those are
                ' excluded in both modes.
                Dim Ref As ReferenzTypen.ReferenzTyp = TryCast(item, ReferenzTypen.ReferenzTyp)
                If NurBiogas Then
                    Return Ref IsNot Nothing AndAlso Ref.IstGaerrest
                Else
                    Return Ref IsNot Nothing AndAlso Ref.Gruppe = ReferenzTypen.ReferenzGruppe.WirtschaftsDünger
                End If
            End Function
        End Class

    End Class

End Namespace
