' Sets up the contact data set on top of DatenMaster. The constructor names the list property, the
' element type, the UUID kind and the "Kontakt" table layout. In legacy Access mode Init binds
' MapObject straight to KontaktListe; otherwise it defers to the base Init. When an element is
' created, ElementIsCreated looks for the business contact: it has the name "Betriebsname" and the
' UUID derived from value 101. If a BetriebsId is set and support configuration is off, that
' contact's fields are overwritten with data fetched from the service before the element goes on
' to the base class.
Imports Datenmodel.GrundDaten.Kontakte
Imports Datenmodel.Stuff

Namespace GrundDaten
    Public Class Kontakte
        Inherits DatenMaster
        Public Property KontaktListe As New ObservableDictionary(Of Guid, Kontakte.Kontakt)
        Public Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)
            Variablenname = "KontaktListe"
            MyType = GetType(Kontakte.Kontakt)
            _datenArt = KeyFunktionen.UUIDArt.Kontakt
            ' Apart from Id, each column key matches a Kontakt property of the same name, and the
            ' VARCHAR sizes set the widths, e.g. 10 for Anrede and 5 for LandKurz.
            Tabelle = New Datenbank.Tabelle(Me, "Kontakt", "", New Dictionary(Of String, Spalte) From {
                {"Id", New Spalte("", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.PSIndikation)},
                {"KontaktType", New Spalte("", Datenbank.DatenArt.INT)},
                {"Anrede", New Spalte("", Datenbank.DatenArt.VARCHAR(10))},
                {"Vorname", New Spalte("", Datenbank.DatenArt.VARCHAR(50))},
                {"Name", New Spalte("", Datenbank.DatenArt.VARCHAR(50))},
                {"Strasse", New Spalte("", Datenbank.DatenArt.VARCHAR(50))},
                {"Teilort", New Spalte("", Datenbank.DatenArt.VARCHAR(30))},
                {"LandKurz", New Spalte("", Datenbank.DatenArt.VARCHAR(5))},
                {"PLZ", New Spalte("", Datenbank.DatenArt.VARCHAR(8))},
                {"Ort", New Spalte("", Datenbank.DatenArt.VARCHAR(50))},
                {"Telefon", New Spalte("", Datenbank.DatenArt.VARCHAR(20))},
                {"Fax", New Spalte("", Datenbank.DatenArt.VARCHAR(20))},
                {"Mobil", New Spalte("", Datenbank.DatenArt.VARCHAR(20))},
                {"Email", New Spalte("", Datenbank.DatenArt.VARCHAR(50))}
                                    })
        End Sub

        Protected Overrides Function ElementIsCreated(o2 As Object, row As DataRow) As Object
            Dim o = DirectCast(o2, Kontakt)
            ' AndAlso short-circuits, so the BetriebsId and UUID checks run only for a contact
            ' whose Name is exactly "Betriebsname"; every other contact goes straight to the base
            ' class unchanged.
            If o.Name = "Betriebsname" AndAlso Datenmodel.BetriebsId > 0 AndAlso o.Id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kontakt, 101) Then
                If Not Datenmodel.IstSupportConfig Then
                    BetriebsdatenAbrufen(o)
                End If
            End If
            Return MyBase.ElementIsCreated(o, row)
        End Function

        Public Overrides Function Init() As Boolean
            If Datenmodel.altesAccess Then

                ' In legacy Access mode the base Init is skipped entirely and the live
                ' KontaktListe itself serves as the map, so this branch can never return False.
                MapObject = KontaktListe
            Else
                If MyBase.Init = False Then Return False

            End If
            Return True
        End Function

        Friend Sub BetriebsdatenAbrufen(o As Kontakt)
            Dim antwort = Http.getHttp("Service/GetBetriebsDaten", Nothing, True, Nothing)
            Dim m As New MandantenClient
            m.fromJson(antwort.data)
            ' A response without a Name leaves the contact untouched; otherwise nine fields are
            ' copied over, while Teilort, Fax, LandKurz and KontaktType keep the values they
            ' already had.
            If Not m Is Nothing AndAlso Not String.IsNullOrEmpty(m.Name) Then
                With o
                    .Name = m.Name
                    .Vorname = m.Vorname
                    .Strasse = m.Strasse
                    .PLZ = m.PLZ
                    .Ort = m.Ort
                    .Mobil = m.Mobil
                    .Telefon = m.Telefon
                    .Email = m.Email
                    .Anrede = m.Anrede
                End With

            End If

        End Sub

        Public Class Kontakt
            Inherits DatenElemetMaster

            Public Sub New(P As DatenMaster, KontaktType As KontakType)
                Me.parent = P
                Me.KontaktType = KontaktType
            End Sub
            ''' <summary>
            ''' This overload leaves KontaktType at its default value, unlike the one above that
            ''' sets it.
            ''' </summary>
            Public Sub New(P As DatenMaster)
                Me.parent = P
            End Sub


            Public Property KontaktType As KontakType
            Public Property Anrede As String
            Public Property Vorname As String
            Public Property Name As String
            Public Property Strasse As String
            Public Property Teilort As String
            Public Property PLZ As String
            Public Property Ort As String
            Public Property Telefon As String
            Public Property Fax As String
            Public Property Mobil As String
            Public Property Email As String
            Public Property LandKurz As String

        End Class
    End Class
End Namespace
