' Row view model for the list of movements of one Betriebsmittel, seen from the parent's current
' Betrieb. A row wraps either a quantity movement (BewegungsDaten) or a booking (BuchungsDaten
' with BuchungsMenge and BetMittel). Every property checks BewegungsDaten first and falls back to
' the booking data. Parent.AktuellerBetrieb is compared by reference to work out direction,
' partner name and Betrieb.
Imports System.Windows
Imports Datenmodel
Imports Datenmodel.Betriebsmittel

Namespace Betriebsmittel
Public Class VmWDZuAbgang
    Inherits ViewModellMaster

    ''' <summary>
    ''' Supplies AktuellerBetrieb, against which every direction and name decision is made.
    ''' </summary>
    Private Parent As VMBetriebsmittelMaster
    Public Sub New(P As VMBetriebsmittelMaster)
        Parent = P
    End Sub

    Property AusbringDetails As List(Of Datenmodel.Buchen.Sammelbuchung.MengenInfo.MengenDetail)
    Property BewegungsDaten As Datenmodel.Betriebsmittel.ZuAbgaengeMengen.ZuAbgangMenge
    Property BuchungsDaten As Datenmodel.Buchen.Sammelbuchung
    ''' <summary>
    ''' Amount shown for booking rows; movement rows take their quantity from BewegungsDaten.
    ''' </summary>
    Public BuchungsMenge As Double
    Public BetMittel As BetriebsmittelElementMaster

    Private _Betrieb As Datenmodel.GrundDaten.Betriebe.Betrieb

    ReadOnly Property BetriebsMittel As BetriebsmittelElementMaster
        Get
            Return BetMittel
        End Get
    End Property

    ''' <summary>
    ''' Booking rows need BuchungsDaten, because it is read whenever BewegungsDaten is Nothing.
    ''' </summary>
    ReadOnly Property Datum As Date
        Get
            If BewegungsDaten IsNot Nothing Then
                Return BewegungsDaten.Datum
            Else
                Return BuchungsDaten.FirstDate
            End If
        End Get
    End Property

    ''' <summary>
    ''' Identity comparison: if the movement's Lieferant is the current Betrieb, the row is an
    ''' Abgabe; any other supplier, including Nothing, makes it a Zugang; rows without a movement
    ''' are Ausbringung.
    ''' </summary>
    ReadOnly Property BuchungsTyp() As BuchunsTypen
        Get
            If BewegungsDaten IsNot Nothing Then
                If BewegungsDaten.Lieferant Is Parent.AktuellerBetrieb Then
                    Return BuchunsTypen.Abgabe
                Else
                    Return BuchunsTypen.Zugang
                End If
            Else
                Return BuchunsTypen.Ausbringung
            End If
        End Get
    End Property

    ReadOnly Property Geloescht As Boolean
        Get
            If BewegungsDaten IsNot Nothing Then
                Return BewegungsDaten.geloescht
            Else
                Return BuchungsDaten.geloescht
            End If
        End Get
    End Property

    ''' <summary>
    ''' Rounded to two decimals for display; for example 3.14159 becomes 3.14.
    ''' </summary>
    ReadOnly Property Menge As Double
        Get
            If BewegungsDaten IsNot Nothing Then
                Return Math.Round(BewegungsDaten.Menge, 2)
            Else
                Return Math.Round(BuchungsMenge, 2)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Shows the other party. The Aufnehmer is chosen first if it is set and is not the current
    ''' Betrieb; otherwise the Lieferant, under the same test. Booking rows, and movements whose
    ''' sides are both Nothing or the current Betrieb, give "".
    ''' </summary>
    ReadOnly Property Name As String
        Get
            If BewegungsDaten IsNot Nothing Then
                If BewegungsDaten.Aufnehmer IsNot Nothing AndAlso BewegungsDaten.Aufnehmer IsNot Parent.AktuellerBetrieb Then
                    Return BewegungsDaten.Aufnehmer.Name
                ElseIf BewegungsDaten.Lieferant IsNot Nothing AndAlso BewegungsDaten.Lieferant IsNot Parent.AktuellerBetrieb Then
                    Return BewegungsDaten.Lieferant.Name
                End If
            End If
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Returns the current Betrieb when it is either side of the movement. Otherwise it returns the
    ''' value last stored by the setter, which is Nothing if never set.
    ''' </summary>
    Public Property Betrieb() As Datenmodel.GrundDaten.Betriebe.Betrieb
        Get
            If BewegungsDaten IsNot Nothing Then
                If BewegungsDaten.Lieferant Is Parent.AktuellerBetrieb Then
                    Return Parent.AktuellerBetrieb
                ElseIf BewegungsDaten.Aufnehmer Is Parent.AktuellerBetrieb Then
                    Return Parent.AktuellerBetrieb
                End If
            End If
            Return _Betrieb
        End Get
        Set(value As Datenmodel.GrundDaten.Betriebe.Betrieb)
            _Betrieb = value
        End Set
    End Property

    ''' <summary>
    ''' True only for movement rows whose Mittel is a WirtschaftsDuenger.
    ''' </summary>
    Public ReadOnly Property IstWD As Boolean
        Get
            Return BewegungsDaten IsNot Nothing AndAlso BewegungsDaten.Mittel IsNot Nothing AndAlso TypeOf BewegungsDaten.Mittel Is WirtschaftsDuenger
        End Get
    End Property

    ''' <summary>
    ''' Unlike BetriebsMittel, which always returns BetMittel, this prefers the movement's own
    ''' Mittel.
    ''' </summary>
    Public ReadOnly Property Mittel As BetriebsmittelElementMaster
        Get
            If BewegungsDaten IsNot Nothing Then
                Return BewegungsDaten.Mittel
            Else
                Return BetMittel
            End If
        End Get
    End Property

    ''' <summary>
    ''' Only movement rows can be edited; booking rows are read-only.
    ''' </summary>
    Public ReadOnly Property Editable As Boolean
        Get
            Return BewegungsDaten IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property ButtonMode As Visibility
        Get

            ' Only editable rows show the button; Collapsed also removes its layout space.
            If Editable Then Return Visibility.Visible Else Return Visibility.Collapsed
        End Get
    End Property

End Class
End Namespace
