' Holds one farm manure's nutrient contents and derives its effective nitrogen from them. Nwirksam
' takes the efficiency percentage from ReferenzTyp (WirksamkeitGruen or WirksamkeitAcker) or falls
' back to a flat 65 % of NGehalt. It never returns less than NH4Gehalt. The Schlag overload feeds
' it the field's culture category key and harvest year. IstMist also depends only on ReferenzTyp.
Namespace Betriebsmittel


    Public Class WirtschaftsDuenger
        Inherits BetriebsmittelElementMaster

        Public Property NGehalt As Double
        Public Property PGehalt As Double
        Public Property KGehalt As Double
        Public Property MgGehalt As Double
        Public Property NH4Gehalt As Double
        Public Property NwirkAcker As Double
        Public Property NwirkGruenland As Double
        Public Property TS As Double
        Public Property ReferenzTyp As Stammdaten.ReferenzTypen.ReferenzTyp

        Public Property NTier As Double
        Public Property WirtschaftsduengerTyp As Stammdaten.StammdatenMaster.StammdatenElement
        Public Property BiogasTSAbbau As Double = 1.0
        Public Property BiogasGaerrest As Double = 1.0
        Public Property Betrieb As GrundDaten.Betriebe.Betrieb
        Public Property Jahr As Integer

        Public Sub New(P As DatenMaster)
            parent = P
        End Sub

        ''' <summary>
        ''' WirksamkeitGruen applies only for Bereich "F" in years before 2025, which includes the
        ''' default Jahr 0. Example: NGehalt 5, WirksamkeitAcker 60 and NH4Gehalt 3.5 give 3.0,
        ''' which the NH4 floor raises to 3.5.
        ''' </summary>
        Public Function Nwirksam(Bereich As String, Optional Jahr As Integer = 0) As Double
            Dim Nw As Double

            If ReferenzTyp IsNot Nothing Then
                If Bereich = "F" AndAlso Jahr < 2025 Then
                    Nw = NGehalt * ReferenzTyp.WirksamkeitGruen / 100.0
                Else
                    Nw = NGehalt * ReferenzTyp.WirksamkeitAcker / 100.0
                End If
            Else
                Nw = NGehalt * 0.65
            End If

            If NH4Gehalt > Nw Then Nw = NH4Gehalt

            Return Nw
        End Function

        Public Function Nwirksam(Schlag As GrundDaten.Schlaege.Schlag) As Double
            ' Requires the field's Hauptkultur, Kulturgruppe and KulturKategorie to be set, since
            ' the chain is read without checks.
            Return Nwirksam(Schlag.Hauptkultur.Kulturgruppe.KulturKategorie.Key, Schlag.Erntejahr)
        End Function

        Public Overrides ReadOnly Property MittelTyp As MittelTypen
            Get
                Return MittelTypen.Wirtschaftsduenger
            End Get
        End Property

        ''' <summary>
        ''' True only for the eight ReferenzTyp Ids listed; without a ReferenzTyp it is False.
        ''' </summary>
        Public ReadOnly Property IstMist As Boolean
            Get
                If ReferenzTyp IsNot Nothing Then
                    Return ReferenzTyp.Id = "feka" OrElse ReferenzTyp.Id = "fepf" OrElse ReferenzTyp.Id = "fera" OrElse
                    ReferenzTyp.Id = "ferg" OrElse ReferenzTyp.Id = "fesa" OrElse ReferenzTyp.Id = "fesc" OrElse
                    ReferenzTyp.Id = "fesn" OrElse ReferenzTyp.Id = "fezi"
                Else
                    Return False
                End If
            End Get
        End Property

    End Class
End Namespace
