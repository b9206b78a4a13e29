' Plain data holders for a yearly N, P and K balance. DungInfo keeps Weide, Plan and Real values
' per element and derives N totals from them. DungWert is a single N/P/K triple, and
' VmJahresDungMengen groups the year's triples with the VmZuAbgang lists. VmZuAbgang computes what
' remains of one BetriebsmittelElementMaster.
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.SharedTypes.DungJahr
Namespace SharedTypes.DungJahr

    Public Class DungInfo
        Public Property WeideN As Double
        Public Property WeideP As Double
        Public Property WeideK As Double
        Public Property PlanN As Double
        Public Property PlanP As Double
        Public Property PlanK As Double
        Public Property RealN As Double
        Public Property RealP As Double
        Public Property RealK As Double
        ''' <summary>
        ''' Adds WeideN and RealN and leaves PlanN out, so WeideN 20 and RealN 50 give 70 whatever
        ''' PlanN holds.
        ''' </summary>
        Public Property NGesamtAus As Double
            Get
                Return WeideN + RealN
            End Get
            Set(value As Double)

            End Set
        End Property

        ''' <summary>
        ''' Adds all three N parts, so PlanN 30, RealN 50 and WeideN 20 give 100, which is PlanN
        ''' above NGesamtAus.
        ''' </summary>
        Public Property NGesamt As Double
            Get
                Return PlanN + RealN + WeideN
            End Get
            Set(value As Double)

            End Set
        End Property
    End Class

    Public Class DungWert
        Public Property N As Double
        Public Property P As Double
        Public Property K As Double
    End Class

    Public Class VmJahresDungMengen
        ''' <summary>
        ''' Members with an initializer start as objects whose values are zero; AbgangsListe and
        ''' Weide have no initializer.
        ''' </summary>
        Public Property AusMenge As DungInfo = New DungInfo
        Public Property JahresAnfall As DungWert = New DungWert
        Public Property Aufnahme As DungWert = New DungWert
        Public Property Abgabe As DungWert = New DungWert
        Public Property Verfuegbar As DungWert = New DungWert
        Public Property Ausgberacht As DungWert = New DungWert
        Public Property Geplant As DungWert = New DungWert
        Public Property Saldo As DungWert = New DungWert
        Public Property ZugangsListe As List(Of VmZuAbgang) = New List(Of VmZuAbgang)
        Public Property AbgangsListe As List(Of VmZuAbgang)
        Public Property WeideReal As DungWert = New DungWert
        Public Property WeideErrechnet As DungWert = New DungWert
        Public Property Weide As DungWert
        Public Property WeideZeigen As Boolean
        Public Property Jahr As Integer
    End Class

    Public Class VmZuAbgang
        Public Property Mittel As BetriebsmittelElementMaster
        Public Property Menge As Double
        Public Property Ausgebracht As Double
        Public Property Geplant As Double
        ''' <summary>
        ''' Rest and PlanRest are recomputed on every read, so they follow later changes to Menge,
        ''' Ausgebracht or Geplant.
        ''' </summary>
        Public ReadOnly Property Rest As Double
            Get
                Return Menge - Ausgebracht
            End Get
        End Property

        Public ReadOnly Property PlanRest As Double
            Get
                ' Menge 100, Ausgebracht 40 and Geplant 25 give Rest 60 and PlanRest 35. Either
                ' value turns negative once more than Menge is applied or planned.
                Return Menge - Ausgebracht - Geplant
            End Get
        End Property
    End Class

End Namespace
