' Holds the material-flow bookings of the data model in a Guid-keyed dictionary and maps each
' booking property to a column of tblStoffStrom for the base class. Rows from the old Access
' source are post-processed in ElementIsCreated, which resolves the material reference, sets the
' unit and rescales the quantity; other sources go straight to the base handling. Each booking
' stores its quantity as GrundMenge and exposes Menge as that value converted by the factor of its
' dosing unit, so DosierEH must be set before Menge is read or written.
Namespace GrundDaten
Public Class StoffStromBuchungen
    Inherits DatenMaster

    Public Property BuchungsListe As New ObservableDictionary(Of Guid, StoffStromBuchung)


    Public Sub New(Datenmodel As Daten)
        MyBase.New(Datenmodel)
        Variablenname = NameOf(BuchungsListe)
        MyType = GetType(StoffStromBuchung)
        _datenArt = Stuff.KeyFunktionen.UUIDArt.StoffstromBuchung
        ' Keys are property names of StoffStromBuchung; reference columns carry the UUID kind of
        ' their target, and EigenStoff and Betrieb also name the key property "Id".
        Tabelle = New Datenbank.Tabelle(Me, "StoffStromBuchung", "tblStoffStrom",
     New Dictionary(Of String, Spalte) From {
            {NameOf(StoffStromBuchung.Id), New Spalte("StoID", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.StoffstromBuchung,)},
            {NameOf(StoffStromBuchung.geloescht), New Spalte("", Datenbank.DatenArt.BOOL)},
            {NameOf(StoffStromBuchung.Datum), New Spalte("Datum", Datenbank.DatenArt.DATETIME)},
            {NameOf(StoffStromBuchung.Abgabe), New Spalte("Abgabe", Datenbank.DatenArt.BOOL)},
            {NameOf(StoffStromBuchung.RechnungsDatum), New Spalte("ReDatum", Datenbank.DatenArt.DATETIME)},
            {NameOf(StoffStromBuchung.StoffStromTyp), New Spalte("", Datenbank.DatenArt.VARCHAR(5), Stuff.KeyFunktionen.UUIDArt.Stammdaten,)},
            {NameOf(StoffStromBuchung.DosierEH), New Spalte("", Datenbank.DatenArt.INT, Stuff.KeyFunktionen.UUIDArt.Stammdaten,)},
            {NameOf(StoffStromBuchung.EigenStoff), New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.StoffstromEigenmaterial, "Id",)},
            {NameOf(StoffStromBuchung.Betrieb), New Spalte("Betrieb", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Betrieb, "Id",)},
            {NameOf(StoffStromBuchung.Bereich), New Spalte("Bereich", Datenbank.DatenArt.INT)},
            {NameOf(StoffStromBuchung.GrundMenge), New Spalte("", Datenbank.DatenArt.DOUBLE_)},
            {NameOf(StoffStromBuchung.Preis), New Spalte("Preis", Datenbank.DatenArt.DOUBLE_)},
            {NameOf(StoffStromBuchung.DetailWert), New Spalte("Detail1", Datenbank.DatenArt.DOUBLE_)},
            {NameOf(StoffStromBuchung.BioGas), New Spalte("BioGas", Datenbank.DatenArt.BOOL)}
       })

    End Sub
    Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object
        If Tabelle.AccessAlt Then

            Dim STPP As StoffStromBuchung = CType(o, StoffStromBuchung)
            ' In the old data StoffID holds either a numeric key of an own material or a key of a
            ' material-flow type; IsNumeric decides which reference is filled, so only one of the
            ' two is set here.
            Dim idobj = getDBItem(row, "StoffID")
            If IsNumeric(idobj) Then
                ' The numeric key is turned into an own-material UUID and looked up in
                ' MaterialListe.
                STPP.EigenStoff = Datenmodel.Grunddaten.StoffStromEigenmaterial.MaterialListe(Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.StoffstromEigenmaterial, idobj).Value)
            Else
                STPP.StoffStromTyp = Datenmodel.Stammdaten.StoffStromTyp.GetElement(idobj)

            End If

            ' Every old row gets the unit returned for 22, regardless of the row's content.
            STPP.DosierEH = Datenmodel.Stammdaten.DosierEH.getEinheit(22)
            ' The old Menge is multiplied by 1000 and rounded to three decimals, e.g. 1.2345678
            ' becomes 1234.568 in GrundMenge; Menge is then GrundMenge divided by the factor of
            ' the unit set just above.
            STPP.GrundMenge = Math.Round(getDBItem(row, "Menge") * 1000, 3)
            ' Rounds the Preis already on the element to two decimals, e.g. 3.14159 becomes 3.14.
            STPP.Preis = Math.Round(STPP.Preis, 2)
            Return STPP
        Else
            Return MyBase.ElementIsCreated(o, row)
        End If
    End Function

    Class StoffStromBuchung
        Inherits DatenElemetMaster
        Public Sub New(P As DatenMaster)
            parent = P
        End Sub
        Private _DosierEH As Stammdaten.Einheiten.Einheit
        Public Property DosierEH As Stammdaten.Einheiten.Einheit
            Get
                Return _DosierEH
            End Get
            Set(value As Stammdaten.Einheiten.Einheit)
                _DosierEH = value
                ' Menge is derived from DosierEH, so changing the unit notifies listeners of
                ' Menge.
                OnPropertyChanged(NameOf(Menge))
            End Set
        End Property
        Public Property Datum As Date
        Public Property RechnungsDatum As Date?
        Public Property StoffStromTyp As Stammdaten.StoffStromTypen.StoffStromTyp
        Public Property EigenStoff As StoffStromEigenmaterialien.StoffStromEingenmaterial
        Public Property Bereich As Integer
        Public Property Betrieb As Betriebe.Betrieb

        Public Property Preis As Double

        Public Property Abgabe As Boolean
        Public Property DetailWert As Double

        Public Property BioGas As Boolean

        Public Property GrundMenge As Double
        ''' <summary>
        ''' Converted view of GrundMenge: with a unit factor of 1000, a GrundMenge of 2500 reads as
        ''' 2.5, and setting 3 stores 3000. Throws if DosierEH is Nothing.
        ''' </summary>
        Public Property Menge As Double
            Get
                Return GrundMenge / DosierEH.Faktor

            End Get
            Set(value As Double)
                GrundMenge = value * DosierEH.Faktor
            End Set
        End Property
    End Class

End Class
End Namespace
