' Holds the fertilizer-requirement calculations per Schlag and Satz from tblDungBedarfSchlag and
' keeps each Schlag's Duegebedarfsrechnugen list in step with them. Outside AccessAlt mode, each
' created element goes straight into its Schlag's list. In AccessAlt mode, Init then loads
' DungBedarfZuordnungen, which attaches copies through the separate mapping table. After an
' update, the linked Schlag and Satz refresh their fertilizer info.
Imports Datenmodel.Datenbank
Imports Datenmodel.Stuff.KeyFunktionen
Imports Datenmodel.Stammdaten

Namespace GrundDaten

    Public Class DungBedarfswerte
        Inherits DatenMaster

        Sub New(ByVal Datenmodel As Daten)
            MyBase.New(Datenmodel)
            HauptKlasse = True
            Variablenname = NameOf(BedarfswerteListe)
            MyType = GetType(DuengeBedarf)
            _datenArt = UUIDArt.Düngebedarf
            ' NBedarf100 is stored in the NBed100 column and DuengeModell in Modell as an integer
            ' Stammdaten reference. NBedarf itself has no column, since it is derived.
            Tabelle = New Tabelle(Me, "Duengebedarf", "tblDungBedarfSchlag",
                 New Dictionary(Of String, Spalte) From {
                    {"Id", New Spalte("RechnungID", DatenArt.UUID, UUIDArt.Düngebedarf)},
                    {"geloescht", New Spalte("", DatenArt.BOOL)},
                    {"Schlag", New Spalte("", DatenArt.UUID, UUIDArt.Schlag, "Id")},
                    {"Satz", New Spalte("", DatenArt.UUID, UUIDArt.Satz, "Id")},
                    {"Datum", New Spalte("Datum", DatenArt.DATETIME)},
                    {"PdfN", New Spalte("PdfN", DatenArt.VARCHAR(110))},
                    {"PdfPK", New Spalte("PdfPK", DatenArt.VARCHAR(110))},
                    {"DuengeModell", New Spalte("Modell", DatenArt.INT, UUIDArt.Stammdaten)},
                    {"BedarfsArt", New Spalte("", DatenArt.INT, UUIDArt.Stammdaten)},
                    {"PBedarf", New Spalte("PBedarf", DatenArt.INT)},
                    {"KBedarf", New Spalte("KBedarf", DatenArt.INT)},
                    {"MgBedarf", New Spalte("MgBedarf", DatenArt.INT)},
                    {"NBedarf100", New Spalte("NBed100", DatenArt.INT)},
                    {"Nopt", New Spalte("Nopt", DatenArt.INT)},
                    {"Nmin", New Spalte("Nmin", DatenArt.INT)},
                    {"Reduzierung", New Spalte("Reduzierung", DatenArt.INT)},
                    {"AbfuhrP", New Spalte("AbfuhrP", DatenArt.INT)},
                    {"AbfuhrK", New Spalte("AbfuhrK", DatenArt.INT)},
                    {"AbfuhrMg", New Spalte("AbfuhrMg", DatenArt.INT)}
                 }
            )
        End Sub

        Property BedarfswerteListe As New ObservableDictionary(Of Guid, DuengeBedarf)

        Public Class DuengeBedarf
            Inherits DatenElemetMaster

            Sub New(ByVal P As DatenMaster)
                parent = P
            End Sub

            ''' <summary>
            ''' This value is derived, and the setter discards whatever is assigned. With NBedarf100
            ''' = 180 and Reduzierung = 80, the result is 180*80/100 = 144, and a fractional
            ''' quotient is rounded back to an Integer. When NBedarf100 is 0 or negative, the getter
            ''' falls through and returns Nothing.
            ''' </summary>
            Property NBedarf As Integer?
                Get
                    If NBedarf100 > 0 Then
                        Return NBedarf100 * Reduzierung / 100
                    End If
                End Get
                Set(value As Integer?)

                End Set
            End Property
            Property NBedarf100 As Integer
            Property PBedarf As Integer?
            Property KBedarf As Integer?
            Property MgBedarf As Integer?
            Property Nopt As Integer
            Property Nmin As Integer?
            Property Datum As DateTime
            Property DuengeModell As DuengeModelle.DuengeModell
            Property BedarfsArt As StammdatenMaster.StammdatenElement
            Property PdfN As String
            Property PdfPK As String
            ''' <summary>
            ''' This is the percentage applied to NBedarf100. The default of 100 leaves the
            ''' requirement unreduced.
            ''' </summary>
            Property Reduzierung As Integer = 100
            Property AbfuhrP As Integer?
            Property AbfuhrK As Integer?
            Property AbfuhrMg As Integer?
            Property Satz As Saetze.Satz
            Property Schlag As Schlaege.Schlag
        End Class

        Protected Overrides Function ElementIsCreated(o2 As Object, row As DataRow) As Object
            Dim pn As DuengeBedarf = o2
            ' Older Access tables may lack NBed100, so when that column gives nothing the value is
            ' taken from the NBedarf column instead.
            If Tabelle.AccessAlt Then
                If getDBItem(row, "NBed100", Nothing) = Nothing Then
                    pn.NBedarf100 = getDBItem(row, "NBedarf", Nothing)
                End If
            Else
                ' Registers the calculation with its Schlag, first removing any entry with the
                ' same Id so a reload replaces it rather than adding a duplicate. Without a
                ' Schlag, the element stays unattached.
                If pn.Schlag IsNot Nothing Then
                    Dim dub As DuengeBedarf = pn.Schlag.Duegebedarfsrechnugen.FirstOrDefault(Function(e) e.Id = pn.Id)
                    If dub IsNot Nothing Then
                        pn.Schlag.Duegebedarfsrechnugen.Remove(dub)
                    End If
                    pn.Schlag.Duegebedarfsrechnugen.Add(pn)
                End If
            End If
            Return pn
        End Function

        Public Overrides Function Init() As Boolean
            If MyBase.Init = False Then Return False

            ' In AccessAlt mode the Schlag links come from the mapping table, which is loaded only
            ' after this master's own data.
            If Tabelle.AccessAlt Then
                Dim z As New DungBedarfZuordnungen(Datenmodel)
                z.Init()
            End If
            Return True
        End Function

        ''' <summary>
        ''' Runs the base update first, then lets the linked Schlag and Satz refresh their
        ''' fertilizer info from the changed values.
        ''' </summary>
        Friend Overrides Sub UpdateElement(o As Object)
            MyBase.UpdateElement(o)
            Dim pn As DuengeBedarf = o
            If pn.Schlag IsNot Nothing Then
                pn.Schlag.RefreshDungInfo
            End If
            If pn.Satz IsNot Nothing Then
                pn.Satz.RefreshDungInfo
            End If

        End Sub

    End Class

End Namespace
