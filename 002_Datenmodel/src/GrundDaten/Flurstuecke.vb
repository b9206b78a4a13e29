' Holds the parcels keyed by Guid and maps them to tblFlurstücksliste. The constructor sets the
' shared base-class settings and a column map whose keys are Flurstueck property names and whose
' values give the table column and its type. Gemarkung and Eigentuemer are stored as Id references
' to the other two lists. On top of the stored fields, Flurstueck derives an ownership type from
' its owner's Id, the free area left after Belegt, and two text forms of the parcel number.
Imports STF = Datenmodel.Stuff.KeyFunktionen

Namespace GrundDaten
    Public Class Flurstuecke : Inherits DatenMaster
        Public Property FlurstuecksListe As New ObservableDictionary(Of Guid, Flurstueck)

        Public Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)
            HauptKlasse = True
            Variablenname = NameOf(FlurstuecksListe)
            MyType = GetType(Flurstueck)
            _datenArt = Stuff.KeyFunktionen.UUIDArt.Flurstück
            ' Bemerkung, Belegt and Zugeordnet have no entry in this map, so they exist only on
            ' the object. Fläche maps to KatasterFlaeche and Bezeichnung maps to Name.
            Tabelle = New Datenbank.Tabelle(Me, "Flurstueck", "tblFlurstücksliste",
                   New Dictionary(Of String, Spalte) From {
            {"Id", New Spalte("FlurstücksID", Datenbank.DatenArt.UUID, STF.UUIDArt.Flurstück, Nothing, False, False)},
            {"geloescht", New Spalte("Ausblenden", Datenbank.DatenArt.BOOL)},
            {"FlurNr", New Spalte("FlurNr", Datenbank.DatenArt.INT)},
            {"FlurstuecksNr", New Spalte("FlurstücksNr", Datenbank.DatenArt.INT)},
            {"UnterNr", New Spalte("UnterNr", Datenbank.DatenArt.INT)},
            {"LosNr", New Spalte("LosNr", Datenbank.DatenArt.VARCHAR(8))},
            {"KatasterFlaeche", New Spalte("Fläche", Datenbank.DatenArt.DOUBLE_)},
            {"NutzFlaeche", New Spalte("NutzFläche", Datenbank.DatenArt.DOUBLE_)},
            {"BruttoFlaeche", New Spalte("BruttoFläche", Datenbank.DatenArt.DOUBLE_)},
            {"Pachtpreis", New Spalte("Pachtpreis", Datenbank.DatenArt.DOUBLE_)},
            {"Name", New Spalte("Bezeichnung", Datenbank.DatenArt.VARCHAR(50))},
            {"PachtEnde", New Spalte("Pachtende", Datenbank.DatenArt.DATETIME)},
            {"Pachtfaelligkeit", New Spalte("Pachtfälligkeit", Datenbank.DatenArt.VARCHAR(20))},
            {"Gemarkung", New Spalte("Gemarkung", Datenbank.DatenArt.UUID, STF.UUIDArt.Gemarkung, "Id", False, False)},
          {"Eigentuemer", New Spalte("Eigentümer", Datenbank.DatenArt.UUID, STF.UUIDArt.Eigner, "Id", False, False)}}, False, Nothing)

        End Sub
        Partial Public Class Flurstueck : Inherits DatenElemetMaster
            Public Sub New(P As DatenMaster)
                parent = P
            End Sub
            ''' <summary>
            ''' Werte von EigentumTyp
            ''' </summary>
            Public Enum EigentumsTypen
                Verpächterflurstück = 3
            End Enum
            Public Property Gemarkung As Gemarkungen.Gemarkung

            Public Property FlurNr As Integer?
            Public Property FlurstuecksNr As Integer
            Public Property UnterNr As Integer?

            Public Property LosNr As String
            Public Property Name As String

            Public Property BruttoFlaeche As Double
            Public Property KatasterFlaeche As Double
            Public Property NutzFlaeche As Double

            Public Property Bemerkung As String
            Public Property Pachtpreis As Double?
            Public Property PachtEnde As Date?
            Public Property Pachtfaelligkeit As String
            Public Property Eigentuemer As Eigentuemer.Eigner

            ''' <summary>
            ''' Compares the owner's Id with the Eigner UUIDs generated for values 1 and 2 and
            ''' returns the matching value. Any other owner gives 3, matching Verpächterflurstück,
            ''' and a parcel with no owner counts as 1.
            ''' </summary>
            Public ReadOnly Property EigentumTyp As Integer
                Get
                    If Eigentuemer IsNot Nothing Then
                        If Eigentuemer.Id = Stuff.KeyFunktionen.GetUUIDfromValue(STF.UUIDArt.Eigner, 1, Nothing) Then
                            Return 1
                        ElseIf Eigentuemer.Id = Stuff.KeyFunktionen.GetUUIDfromValue(STF.UUIDArt.Eigner, 2, Nothing) Then
                            Return 2
                        Else
                            Return 3
                        End If
                    Else
                        Return 1
                    End If

                End Get
            End Property

            Public Property Belegt As Double
            Public ReadOnly Property FreieFlaeche As Double
                Get
                    ' Can go negative when Belegt exceeds NutzFlaeche, so 2.0 minus 2.5 gives
                    ' -0.5, while 2.5 minus 1.0 gives 1.5.
                    Return NutzFlaeche - Belegt
                End Get
            End Property

            Public Property Zugeordnet As Double


            ''' <summary>
            ''' Joins Gemarkung name, Flur, parcel number, sub-number and lot, leaving out a null or
            ''' zero Flur or sub-number and a blank LosNr. Gemarkung G, FlurNr 3, FlurstuecksNr 12,
            ''' UnterNr 4 and LosNr A give "G 3|12/4-A". With no Gemarkung the result starts with a
            ''' space.
            ''' </summary>
            Public Overrides Function ToString() As String
                Dim r As String = Gemarkung?.Name & " "
                If FlurNr IsNot Nothing Then
                    If FlurNr <> 0 Then r &= FlurNr & "|"
                End If
                r &= FlurstuecksNr
                If UnterNr IsNot Nothing Then
                    If UnterNr <> 0 Then r &= "/" & UnterNr
                End If
                If Not String.IsNullOrWhiteSpace(LosNr) Then r &= "-" & LosNr

                Return r
            End Function
            ''' <summary>
            ''' Follows the same pattern as ToString but drops the Gemarkung and puts "Flur " before
            ''' the Flur number, so the example above gives "Flur 3 12/4-A". A FlurNr of 0 gives
            ''' just "12/4-A".
            ''' </summary>
            Public Property FSName
                Get
                    Dim r As String = ""
                    If FlurNr IsNot Nothing Then
                        If FlurNr <> 0 Then r &= "Flur " & FlurNr & " "
                    End If
                    r &= FlurstuecksNr
                    If UnterNr IsNot Nothing Then
                        If UnterNr <> 0 Then r &= "/" & UnterNr
                    End If
                    If Not String.IsNullOrWhiteSpace(LosNr) Then r &= "-" & LosNr

                    Return r
                End Get
                Set(ByVal value)

                End Set
            End Property
        End Class
    End Class
End Namespace
