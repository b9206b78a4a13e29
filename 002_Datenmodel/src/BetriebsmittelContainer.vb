''' <summary>
''' Holds one Betriebsmittel's Anfangsbestand, Endbestand and Ausbringung as optional values, plus
''' its dated movements, each tagged with Partner, Schlag, Satz, Menge and a BewegnungsTypen kind.
''' </summary>
Public Class BetriebsmittelContainer
    Public Property BMittel As Betriebsmittel.BetriebsmittelElementMaster
    Public Property Anfangsbestand As Double?
    Public Property Endbestand As Double?
    Public Property Ausbringung As Double?
    ''' <summary>
    ''' Starts as an empty list, so movements can be added without creating it first.
    ''' </summary>
    Public Property BewegungsListe As New List(Of BewegungsDetail)

    Public Class BewegungsDetail
        Public Property Datum As Date
        Public Property Partner As GrundDaten.Betriebe.Betrieb
        Public Property Schlag As GrundDaten.Schlaege.Schlag
        Public Property Satz As GrundDaten.Saetze.Satz
        Public Property Menge As Double
        Public Property BewegungsTyp As BewegnungsTypen
    End Class

    ''' <summary>
    ''' The explicit numbers 0 to 2 tie each kind to a fixed value regardless of member order.
    ''' </summary>
    Public Enum BewegnungsTypen
        Ausbringung = 0
        Zugang = 1
        Abgabe = 2
    End Enum

End Class
