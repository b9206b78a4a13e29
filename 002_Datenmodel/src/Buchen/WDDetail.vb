' Provides the collection of farm-manure booking details and the element type for crop-protection
' framework details. The collection maps its elements onto the WirtschaftsduengerDetail table and
' its legacy table. It filters and rescales legacy rows as they are created. After each update it
' refreshes the fertiliser information linked to the element's collective booking.
Imports System.ComponentModel
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.Stuff
Imports Datenmodel.Translation

Namespace Buchen
Public Class WDDetails
    Inherits BuchungsDetailMaster

    Private Shared ReadOnly _instance As New Lazy(Of WDDetails)(Function() New WDDetails(Daten.Instance), System.Threading.LazyThreadSafetyMode.ExecutionAndPublication)
    ''' <summary>
    ''' On the server every call builds a new collection bound to the given data model; on the
    ''' desktop the argument is ignored and one instance bound to Daten.Instance is created on first
    ''' use, exactly once even if threads race.
    ''' </summary>
    Public Shared Function Instance(Optional datenmodel As Daten = Nothing) As WDDetails

        If Daten.isServer Then
            'Für Web
            Return New WDDetails(datenmodel)
        Else
            'Für Desktop
            Return _instance.Value
        End If

    End Function
    Private Sub New(datenmodel As Daten)
        MyBase.New(datenmodel)
        Variablenname = "BuchungsDetailListe"
        MyType = GetType(WdDetail)
        _datenArt = Stuff.KeyFunktionen.UUIDArt.WdDetail
        realParent = False
        ' ResetAll runs last, so the table definition is built after the base constructor and the
        ' type settings above.
        ResetAll()
    End Sub
    Public Overrides Sub ResetAll()
        Tabelle = New Datenbank.Tabelle(Me, "WirtschaftsduengerDetail", "tblWDüngerEinsatz",
                                    New Dictionary(Of String, Spalte) From {
                                        {"Id", New Spalte("WDID", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.WdDetail, Nothing)},
                                        {"geloescht", New Spalte("", Datenbank.DatenArt.BOOL)},
                                        {"Mittel", New Spalte("WDüngemittel", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Wirtschaftdünger, "Id")},
                                        {"GrundPreis", New Spalte("PreisWD", Datenbank.DatenArt.DOUBLE_)},
                                        {"GrundMenge", New Spalte("Menge", Datenbank.DatenArt.DOUBLE_)},
                                        {"GesamtMenge", New Spalte("", Datenbank.DatenArt.DOUBLE_)},
                                        {"Sammelbuchung", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Sammelbuchung, "Id")}
                                        })
    End Sub

    Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object
        Dim element = MyBase.ElementIsCreated(o, row)
        If Tabelle.AccessAlt Then
            ' Legacy rows whose collective booking belongs to another booking area yield Nothing
            ' instead of an element.
            If Not o.Sammelbuchung?.Bereich = BuchungsBereich.Wirtschaftsdünger Then Return Nothing
            ' Legacy quantities are multiplied and prices divided by 1000, so their product is
            ' unchanged, e.g. 2.5 at 40 becomes 2500 at 0.04, both giving 100.
            o.GrundMenge *= 1000
            o.GrundPreis /= 1000
        End If
        Return element
    End Function

    Friend Overrides Sub UpdateElement(o As Object)
        MyBase.UpdateElement(o)
        Dim det = CType(o, WdDetail)
        ' The field and set of every assignment in the element's collective booking get their
        ' fertiliser info refreshed; missing Schlag or Satz entries are skipped.
        For Each z In det.Sammelbuchung.Zuordnungen
            z.Schlag?.RefreshDungInfo()
            z.Satz?.RefreshDungInfo()
        Next

    End Sub

End Class
Public Class PSRahmenDetail
    Inherits BuchungsDetailElementMaster

    Public Sub New(P As DatenMaster)
        Me.parent = P
        Me.Bereich = BuchungsBereich.PSRahmen
        ' The default agent is the data model's Spritbruehe entry.
        Mittel = Me.Datenmodel.Betriebsmittel.Spritbruehe
    End Sub
    Public Property Bewertung As Stammdaten.StammdatenMaster.StammdatenElement
    Public Property BewertungsDatum As Date?

    Public Property PorgrammKey As String
    Public Property Duesen As Guid
    Public Property Druck As Double
    Public Property Fahrgeschwindigkeit As Double
    Public Property Wasserfuehrung As Integer
    Public Property ZusatzInfo As Stammdaten.StammdatenMaster.StammdatenElement

    Public Property Restmenge As Boolean

End Class

End Namespace
