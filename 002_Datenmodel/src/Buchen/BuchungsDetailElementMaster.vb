' Holds one booking detail line: an amount and a price for a Betriebsmittel, stored in base units
' and shown in the Mittel's dosing and price units. Menge and Preis convert on every get and set
' through the Faktor of DosierEH and PreisEH. Changing Mittel later therefore changes what Menge
' and Preis return, while GrundMenge and GrundPreis stay as they were.
Namespace Buchen
Public MustInherit Class BuchungsDetailElementMaster
    Inherits DatenElemetMaster
    Private _Mittel As Betriebsmittel.BetriebsmittelElementMaster
    ''' <summary>
    ''' Menge in Dosier_EH in /ha 
    ''' e.g. 2 kg/ha
    ''' </summary>
    Public Overridable Property Menge As Double
        Get
            If _Mittel IsNot Nothing AndAlso _Mittel.DosierEH IsNot Nothing Then
                Return GrundMenge / Mittel.DosierEH.Faktor
            Else
                Return GrundMenge
            End If


        End Get
        Set(ByVal value As Double)
            If _Mittel IsNot Nothing AndAlso _Mittel.DosierEH IsNot Nothing Then
                GrundMenge = value * Mittel.DosierEH.Faktor
            Else
                GrundMenge = value
            End If
        End Set
    End Property
    Public Property GrundMenge As Double
    Public Property GesamtMenge As Double?
    ''' <summary>
    ''' Faktor * Menge
    ''' </summary>
    Default Public ReadOnly Property FaktorMenge(ByVal Faktor As Double) As Double
        Get
            Return Menge * Faktor
        End Get
    End Property
    Public Property Bereich As BuchungsBereich

    ''' <summary>
    ''' Converts the opposite way to Menge: GrundPreis is multiplied by PreisEH.Faktor on get and
    ''' divided by it on set. A value of Nothing stays Nothing.
    ''' </summary>
    Public Overridable Property Preis As Double?
        Get
            If _Mittel IsNot Nothing AndAlso _Mittel.PreisEH IsNot Nothing Then
                Return GrundPreis * Mittel.PreisEH.Faktor
            Else

                Return GrundPreis
            End If
        End Get
        Set(ByVal value As Double?)
            If _Mittel IsNot Nothing AndAlso _Mittel.PreisEH IsNot Nothing Then
                GrundPreis = value / Mittel.PreisEH.Faktor
            Else
                GrundPreis = value
            End If

        End Set
    End Property


    Public Property GrundPreis As Double?

    Public Property Mittel As Betriebsmittel.BetriebsmittelElementMaster
        Get
            Return If(_Mittel Is Nothing, Nothing, _Mittel)

        End Get
        Set(ByVal value As Betriebsmittel.BetriebsmittelElementMaster)
            _Mittel = value
        End Set
    End Property
    Private Function GetNullMittel() As Betriebsmittel.BetriebsmittelElementMaster
        Dim nm As New Betriebsmittel.BetriebsmittelElementMaster
        nm.Name = "?"
        nm.DosierEH = Datenmodel.Stammdaten.DosierEH.getEinheit(0)
        Return nm
    End Function
    Public Property Anteil As Double = 1


    Public Overridable Property Sammelbuchung As Sammelbuchung
    Public Property BasisIdAlt As Guid


    ReadOnly Property BezugMenge As String
        Get
            Return "/ha"
        End Get
    End Property
    Public Overridable ReadOnly Property DungDetailInfo As DungDetailsInfo
End Class
End Namespace
