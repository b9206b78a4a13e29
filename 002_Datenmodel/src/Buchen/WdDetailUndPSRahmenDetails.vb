' Defines the farm-manure booking detail, which computes nitrogen figures from its agent and
' quantity, and the collection of crop-protection framework details. The collection follows the
' manure collection's pattern. It uses one shared instance on the desktop and a new one per call
' on the server. It maps its elements onto PflanzenschutzRahmen and its legacy table, and it drops
' legacy rows of other booking areas.
Imports Datenmodel.Betriebsmittel

Imports Datenmodel.Stammdaten

Imports System.ComponentModel
Imports Datenmodel.Stuff

Imports Datenmodel.Translation

Namespace Buchen

    Public Class WdDetail
        Inherits BuchungsDetailElementMaster


        Sub New(P As DatenMaster)
            Me.parent = P
            Bereich = BuchungsBereich.Wirtschaftsdünger
        End Sub

        ''' <summary>
        ''' A new info object is built on each read: total nitrogen is the agent's N content times
        ''' Menge, e.g. 0.5 × 20 = 10, while the effective value comes from Nwirksam("A", 0) and
        ''' does not depend on Menge; Mittel must be a WirtschaftsDuenger, otherwise CType throws.
        ''' </summary>
        Public Overrides ReadOnly Property DungDetailInfo As DungDetailsInfo
            Get
                Dim DI = New DungDetailsInfo
                Dim m = CType(Mittel, WirtschaftsDuenger)
                DI.Ngesamt = m.NGehalt * Menge
                DI.Nwirksam = m.Nwirksam("A", 0)
                Return DI
            End Get
        End Property

    End Class


    Public Class PSRahmenDetails
        Inherits BuchungsDetailMaster

        Private Shared ReadOnly _instance As New Lazy(Of PSRahmenDetails)(Function() New PSRahmenDetails(Daten.Instance), System.Threading.LazyThreadSafetyMode.ExecutionAndPublication)
        ''' <summary>
        ''' Server calls get a new collection for the given data model; desktop calls share one
        ''' lazily built instance and ignore the argument.
        ''' </summary>
        Public Shared Function Instance(Optional datenmodel As Daten = Nothing) As PSRahmenDetails

            If Daten.isServer Then
                'Für Web
                Return New PSRahmenDetails(datenmodel)
            Else
                'Für Desktop
                Return _instance.Value
            End If

        End Function
        Private Sub New(datenmodel As Daten)
            MyBase.New(datenmodel)
            realParent = False
            Variablenname = "BuchungsDetailListe"
            MyType = GetType(PSRahmenDetail)
            _datenArt = Stuff.KeyFunktionen.UUIDArt.PsRahmen
            ResetAll()
        End Sub
        Public Overrides Sub ResetAll()
            ' Keys are element property names paired with column names, e.g. Restmenge with
            ' Befahrbar; Bewertung and ZusatzInfo are INT columns referring to master data.
            Tabelle = New Datenbank.Tabelle(Me, "PflanzenschutzRahmen", "tblPSMasnahmen", New Dictionary(Of String, Spalte) From {
            {"Id", New Spalte("PsID", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.PsRahmen, Nothing)},
            {"geloescht", New Spalte("", Datenbank.DatenArt.BOOL)},
            {"Duesen", New Spalte("Düsen", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Maschine, Nothing)},
            {"Wasserfuehrung", New Spalte("Wasserführung", Datenbank.DatenArt.INT)},
            {"Bewertung", New Spalte("Bewertung", Datenbank.DatenArt.INT, Stuff.KeyFunktionen.UUIDArt.Stammdaten, Nothing)},
            {"ZusatzInfo", New Spalte("xL20", Datenbank.DatenArt.INT, Stuff.KeyFunktionen.UUIDArt.Stammdaten, Nothing)},
            {"BewertungsDatum", New Spalte("BewertungsDatum", Datenbank.DatenArt.DATETIME)},
            {"Druck", New Spalte("Druck", Datenbank.DatenArt.DOUBLE_)},
            {"Restmenge", New Spalte("Befahrbar", Datenbank.DatenArt.BOOL)},
            {"Fahrgeschwindigkeit", New Spalte("Fahrgeschw", Datenbank.DatenArt.DOUBLE_)},
            {"GrundPreis", New Spalte("", Datenbank.DatenArt.DOUBLE_)},
            {"GrundMenge", New Spalte("WasserMenge", Datenbank.DatenArt.DOUBLE_)},
            {"GesamtMenge", New Spalte("", Datenbank.DatenArt.DOUBLE_)},
            {"Sammelbuchung", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Sammelbuchung, "Id")}
            })

        End Sub
        Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object
            Dim element = MyBase.ElementIsCreated(o, row)
            If Tabelle.AccessAlt Then
                ' In legacy mode only rows whose collective booking is in the crop-protection area
                ' become elements; unlike manure rows, no unit scaling is applied.
                If Not o.Sammelbuchung?.Bereich = BuchungsBereich.Pflanzenschutz Then Return Nothing
            End If
            Return element
        End Function
    End Class
End Namespace
