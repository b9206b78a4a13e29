' Loads booking comments and seed order details from database tables into the shared data model.
' Kommentare reads comment rows and, in addToMap, copies each comment's text onto the
' Sammelbuchung of the BuchungsZuordnung whose key has the same numeric value. BEDetails maps
' tblSaat columns to BeDetail properties, and ElementIsCreated post-processes each loaded row. For
' tables in the old format (Tabelle.AccessAlt) it links the booking, rescales quantities, adds
' seed-treatment PsDetail entries and resolves catch-crop varieties. The Kommentare constructor
' reads Buchungen.Sammelbuchungen.BuchungsZuordnungen, so that structure must exist before
' comments are built.
Imports Datenmodel.Datenbank
Imports Datenmodel.Stuff.KeyFunktionen


Namespace Buchen
Public Class Kommentare
    Inherits DatenMaster

    Public Property KommentarListe As Dictionary(Of Guid, Kommentar)

    ''' <summary>
    ''' Keeps the dictionary reference taken in the constructor, so addToMap sees entries added to
    ''' that dictionary later.
    ''' </summary>
    Dim BuchungsZuordnungen As Dictionary(Of Guid, BuchungsZuordnung)

    Public Sub New(Datenmodel As Daten)
        MyBase.New(Datenmodel)
        BuchungsZuordnungen = Me.Datenmodel.Buchungen.Sammelbuchungen.BuchungsZuordnungen.BuchungsZuordnungsListe

        Variablenname = "KommentarListe"
        MyType = GetType(Kommentar)
        _datenArt = UUIDArt.Kommentar
        Tabelle = New Datenbank.Tabelle(Me, "",
                                        "tblKommentare",
                                         New Dictionary(Of String, Spalte) From {
                                            {"Id", New Spalte("KOID", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Sammelbuchung)},
                                            {"Text", New Spalte("Kommentar", Datenbank.DatenArt.VARCHAR(100))}
                                             }, False)
    End Sub


    ''' <summary>
    ''' Returns Nothing when the id is missing or cannot be converted. Otherwise it returns o,
    ''' whether or not a matching assignment exists. The comment's numeric value is rebuilt as a
    ''' Guid of type 28, so a comment reaches the assignment that shares that value.
    ''' </summary>
    Public Overrides Function addToMap(o As Object) As Object
        If o?.Id = Nothing Then Return Nothing
        Dim Basis As Guid? = Stuff.KeyFunktionen.GetUUIDfromValue(28, Stuff.KeyFunktionen.GetValueFromUUID(o.Id))
        If Not Basis.HasValue Then Return Nothing

        If BuchungsZuordnungen.ContainsKey(Basis.Value) Then
            BuchungsZuordnungen(Basis.Value).Sammelbuchung.Kommentar = o.Text
        End If

        Return o

    End Function
End Class


Public Class Kommentar
    Inherits DatenElemetMaster

    ''' <summary>
    ''' Only the parent collection is set here. Id and Text are filled in when the row is mapped.
    ''' </summary>
    Public Sub New(P As DatenMaster)
        parent = P
    End Sub

    Public Property Text As String
End Class

Public Class BEDetails
    Inherits BuchungsDetailMaster

    Private Shared ReadOnly _instance As New Lazy(Of BEDetails)(Function() New BEDetails(Daten.Instance))

    ''' <summary>
    ''' On the server each call builds a fresh instance from the given model. Elsewhere the argument
    ''' is ignored and the lazily built instance over Daten.Instance is shared.
    ''' </summary>
    Public Shared Function Instance(Optional datenmodel As Daten = Nothing) As BEDetails
        If Daten.isServer Then
            Return New BEDetails(datenmodel)
        End If
        Return _instance.Value
    End Function

    Private Sub New(datenmodel As Daten)
        MyBase.New(datenmodel)
        realParent = False
        Variablenname = "BuchungsDetailListe"

        MyType = GetType(BeDetail)
        _datenArt = UUIDArt.BeDetail
        ResetAll()
    End Sub

    ''' <summary>
    ''' Called by the constructor after the type settings are made. Calling it again replaces
    ''' Tabelle, which discards any change made to the column map.
    ''' </summary>
    Public Overrides Sub ResetAll()
        Tabelle = New Datenbank.Tabelle(Me, "BestellDetail",
                                        "tblSaat",
                                         New Dictionary(Of String, Spalte) From {
                                            {"Id", New Spalte("SaatID", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.BeDetail)},
                                            {"geloescht", New Spalte("", Datenbank.DatenArt.BOOL)},
                                            {"Mittel", New Spalte("Sorte", DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Sorte, "Id")},
                                            {"IstZwischenfrucht", New Spalte("ZF", Datenbank.DatenArt.BOOL)},
                                            {"ZwischenfruchtAbfuhr", New Spalte("", Datenbank.DatenArt.BOOL)},
                                            {"KennNr", New Spalte("KennNr", Datenbank.DatenArt.VARCHAR(20))},
                                            {"SaatgutTyp", New Spalte("Saatguttyp", Datenbank.DatenArt.INT, Stuff.KeyFunktionen.UUIDArt.Stammdaten)},
                                            {"GrundPreis", New Spalte("Saatgutkosten", Datenbank.DatenArt.DOUBLE_)},
                                            {"TKG", New Spalte("TKG", Datenbank.DatenArt.DOUBLE_)},
                                            {"Keimfaehigkeit", New Spalte("KF", Datenbank.DatenArt.DOUBLE_)},
                                            {"GrundMenge", New Spalte("Saatmenge", Datenbank.DatenArt.DOUBLE_)},
                                            {"GesamtMenge", New Spalte("", Datenbank.DatenArt.DOUBLE_)},
                                            {"Anteil", New Spalte("", Datenbank.DatenArt.DOUBLE_)},
                                            {"Sammelbuchung", New Spalte("", DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Sammelbuchung, "Id")},
                                            {"IstFremdgebeizt", New Spalte("", Datenbank.DatenArt.BOOL)}
                                             }, False)
    End Sub


    ''' <summary>
    ''' Returning Nothing drops the row. Only old-format rows can be dropped, and rows in the newer
    ''' format come back unchanged unless a catch-crop variety is missing.
    ''' </summary>
    Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object

        If Tabelle.AccessAlt Then
            o.BasisIdAlt = GetUUIDfromValue(UUIDArt.BuchungsZuordnung, getDBItem(row, "BasisID", Datenbank.DatenArt.UUID))
            o.SammelBuchung = Me.Datenmodel.Buchungen.BuchungsZuordnungen.BuchungsZuordnungsListe(o.BasisIdAlt)?.Sammelbuchung
            If Not o.SammelBuchung?.Bereich = BuchungsBereich.Bestellung Then Return Nothing
            ' Only the detail that belongs to the booking's first assignment is kept, so a booking
            ' with several assignments yields a single detail.
            If Not o.SammelBuchung.Zuordnungen(0).Id = o.BasisIdAlt Then Return Nothing
            ' A missing variety falls back to the Sorte with value 1.
            If o.Mittel Is Nothing Then
                o.Mittel = Me.Datenmodel.Betriebsmittel.Saatgut(GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.Sorte, 1))
            End If

            ' When the unit code is 2, quantity is multiplied by 100 and price divided by 100, so
            ' the total stays the same: 1.5 at 40 becomes 150 at 0.4. The variety's dosing unit is
            ' also switched to unit 24, which changes the shared Mittel object for later rows.
            Dim Epreis As Nullable(Of Integer) = getDBItem(row, "Saatguteineheit")
            If Epreis.HasValue Then
                Dim isdz As Nullable(Of Boolean) = Epreis = 2
                If isdz Then
                    o.GrundMenge *= 100
                    o.GrundPreis /= 100

                    o.Mittel.DosierEH = Datenmodel.Stammdaten.DosierEH.getEinheit(24)

                End If
            Else
                ' Rows without a unit value apply the same scaling when the variety already uses
                ' unit 24.
                If Not o.Mittel Is Nothing Then
                    If o.Mittel.DosierEH.Id = 24 Then
                        o.GrundMenge *= 100
                        o.GrundPreis /= 100
                    End If
                End If
            End If

            ' "-1" marks externally treated seed, and blank or "0" means no treatment. Any other
            ' value is read as a plant-protection product key, and a treatment detail is created
            ' on the same booking.
            Dim Beize As Object = getDBItem(row, "Beize")
            If Not Beize Is Nothing Then
                Dim BeizeWert As String = CStr(Beize).ToString.Trim
                If BeizeWert = "-1" Then
                    o.IstFremdgebeizt = True
                ElseIf String.IsNullOrWhiteSpace(BeizeWert) Or BeizeWert = "0" Then
                Else
                    Dim d As New PsDetail(PSDetails.Instance(Datenmodel))
                    d.CreateNewId()
                    d.Sammelbuchung = o.SammelBuchung
                    Dim m As Double = getDBItem(row, "BeizMenge", Datenbank.DatenArt.DOUBLE_)
                    ' Values above 30 are divided by 1000 and then scaled by the seed quantity per
                    ' 100. For example, m = 50 with GrundMenge 200 gives 0.05 × 2 = 0.1.
                    If m > 30 Then
                        d.GrundMenge = m / 1000
                    Else
                        d.GrundMenge = m
                    End If
                    d.GrundMenge *= (o.GrundMenge / 100)
                    d.Mittel = Datenmodel.Betriebsmittel.Pflanzenschutzmittel(GetUUIDfromValue(UUIDArt.Pflanzenschutzmittel, BeizeWert))
                    ' The new treatment detail goes through this collection's addToMap.
                    addToMap(d)
                End If

            End If

            Dim ZFSorte As Object = getDBItem(row, "ZFSorte")
            If Not ZFSorte Is Nothing Then
                ' A numeric ZFSorte replaces the variety with that catch-crop entry.
                If IsNumeric(ZFSorte) Then
                    o.Mittel = Datenmodel.Betriebsmittel.Zwischenfruechte(GetUUIDfromValue(UUIDArt.Zwischenfrucht, ZFSorte))
                End If
            End If
        ElseIf o.Mittel Is Nothing AndAlso o.IstZwischenfrucht Then
            ' For catch crops whose variety was not resolved, the raw Mittel column is looked up
            ' in ZFListe.
            o.Mittel = Datenmodel.Betriebsmittel.Zwischenfruechte?.ZFListe(getDBItem(row, "Mittel", Datenbank.DatenArt.UUID))
        End If

        Return o
    End Function

End Class


Public Class BeDetail
    Inherits BuchungsDetailElementMaster

    ''' <summary>
    ''' Every seed detail is placed in the Bestellung area at construction.
    ''' </summary>
    Public Sub New(P As DatenMaster)
        parent = P
        Bereich = BuchungsBereich.Bestellung
    End Sub


    Public Property TKG As Double?
    Public Property Keimfaehigkeit As Double?
    Public Property SaatgutTyp As Stammdaten.StammdatenMaster.StammdatenElement
    Public Property IstZwischenfrucht As Boolean
    Public Property ZwischenfruchtAbfuhr As Boolean
    Public Property KennNr As String

    Public Property IstFremdgebeizt As Boolean
    Public Property KoeM2 As Double

End Class
End Namespace
