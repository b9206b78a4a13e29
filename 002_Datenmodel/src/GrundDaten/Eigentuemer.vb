' Holds the owners keyed by Guid and maps them to tblEigentümer. The constructor sets the shared
' base-class settings and a column map from Eigner property names to table columns. Kontakt is
' stored there as an Id reference to a contact. For rows in the older Access layout,
' ElementIsCreated builds a contact from the row's address columns, links it to the new owner and
' adds it to the shared contact list, from which Eigner takes its display name.
Imports STF = Datenmodel.Stuff.KeyFunktionen

Namespace GrundDaten
    Public Class Eigentuemer : Inherits DatenMaster
        Public Property EigentuemerListe As New ObservableDictionary(Of Guid, Eigner)
        Public Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)
            HauptKlasse = True
            Variablenname = NameOf(EigentuemerListe)
            MyType = GetType(Eigner)
            _datenArt = Stuff.KeyFunktionen.UUIDArt.Eigner
            Tabelle = New Datenbank.Tabelle(Me, "Eigentuemer", "tblEigentümer",
                   New Dictionary(Of String, Spalte) From {
            {"Id", New Spalte("EigentümerID", Datenbank.DatenArt.UUID, STF.UUIDArt.Eigner, Nothing, False, False)},
            {"geloescht", New Spalte("Ausblenden", Datenbank.DatenArt.BOOL)},
            {"Bank", New Spalte("Bank", Datenbank.DatenArt.VARCHAR(50))},
            {"BLZ", New Spalte("BLZ", Datenbank.DatenArt.VARCHAR(10))},
            {"KontoNr", New Spalte("KontoNr", Datenbank.DatenArt.VARCHAR(15))},
            {"IBAN", New Spalte("IBAN", Datenbank.DatenArt.VARCHAR(25))},
            {"BIC", New Spalte("BIC", Datenbank.DatenArt.VARCHAR(12))},
            {"Kontakt", New Spalte("", Datenbank.DatenArt.UUID, STF.UUIDArt.Kontakt, "Id", False, False)}
            }, False, Nothing)
        End Sub


        ''' <summary>
        ''' Runs with o as the newly created owner and row as its source row; outside altesAccess
        ''' mode o comes back unchanged. Otherwise the name, address and phone fields come from the
        ''' owner row itself and are copied into a new contact of type Eigentuemer. The Id is
        ''' created first because it is the key under which the contact goes into KontaktListe.
        ''' o.Kontakt is set by late binding, since o is typed Object.
        ''' </summary>
        Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object
            If Not Datenmodel.altesAccess Then Return o
            Dim neuerKontakt As Kontakte.Kontakt = New Kontakte.Kontakt(Datenmodel.Grunddaten.Kontakte, KontakType.Eigentuemer)
            neuerKontakt.CreateNewId()
            neuerKontakt.Name = getDBItem(row, "Name", Nothing)
            neuerKontakt.Ort = getDBItem(row, "Ort", Nothing)
            neuerKontakt.PLZ = getDBItem(row, "PLZ", Nothing)
            neuerKontakt.Strasse = getDBItem(row, "Adresse", Nothing)
            neuerKontakt.Telefon = getDBItem(row, "Telefon", Nothing)
            neuerKontakt.Fax = getDBItem(row, "Fax", Nothing)
            o.Kontakt = neuerKontakt
            Datenmodel.Grunddaten.Kontakte.KontaktListe(neuerKontakt.Id) = neuerKontakt
            Return o
        End Function

        Partial Public Class Eigner : Inherits DatenElemetMaster
            Public Sub New(P As DatenMaster)
                parent = P
            End Sub
            ''' <summary>
            ''' Werte von EigentumTyp
            ''' </summary>
            Public Enum EigentumsFormen
                Verpächter = 0
            End Enum
            Public Property Kontakt As Kontakte.Kontakt
            Public Property BLZ As String
            Public Property KontoNr As String
            Public Property Bank As String
            Public Property IBAN As String
            Public Property BIC As String

            Public ReadOnly Property Name As String
                Get
                    ' Without a contact the name is an empty string; otherwise surname and first
                    ' name are joined by a space, so Name X and Vorname Y give "X Y".
                    If Kontakt Is Nothing Then Return ""
                    Return Kontakt.Name & " " & Kontakt.Vorname
                End Get
            End Property

            Public ReadOnly Property EigentumTyp As Integer
                Get

                    Try
                        Dim v = Stuff.KeyFunktionen.GetValueFromUUID(Id)

                        ' The numeric value encoded in Id is used only when it is below 2, so 1
                        ' gives 1 while 5 gives 0. Non-numeric values and any exception from the
                        ' lookup also give 0.
                        If IsNumeric(v) AndAlso v < 2 Then Return CInt(v)

                        Return 0

                    Catch ex As Exception

                        Return 0
                    End Try

                End Get
            End Property
        End Class


    End Class
End Namespace
