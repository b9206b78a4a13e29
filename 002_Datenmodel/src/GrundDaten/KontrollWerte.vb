' Loads control definitions from the table tblKontrollWerte into KontrollListe, keyed by Guid. The
' constructor registers Kontrolle as the item type and maps each of its properties to a column.
' ElementIsCreated then completes each freshly built element: it links matching Schadschwellen
' entries from the shared Stammdaten. When the table's AccessAlt flag is set, it also derives the
' culture link, the lock flag and the unit from raw row columns. All lookups go through the
' Datenmodel passed to the constructor, reading Stammdaten and Grunddaten.KulturGruppen.
Imports Datenmodel.Stammdaten
Imports Datenmodel.Datenbank
Imports Datenmodel.Stuff
Imports Datenmodel.Betriebsmittel


Namespace GrundDaten


    Public Class KontrollWerte
        Inherits DatenMaster


        Public Property KontrollListe As New ObservableDictionary(Of Guid, Kontrolle)


        Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)

            Me.HauptKlasse = True
            Me.Variablenname = NameOf(KontrollListe)

            Me.MyType = GetType(Kontrolle)

            _datenArt = KeyFunktionen.UUIDArt.Kontrolle

            ' Id and ReferenzID both read the KontID column, Id as a Kontrolle UUID and ReferenzID
            ' as its plain integer, which ElementIsCreated uses to match Schadschwellen.
            Tabelle = New Tabelle(Me, "KontrollWerte", "tblKontrollWerte", New Dictionary(Of String, Spalte) From {{"Id", New Spalte("KontID", DatenArt.UUID, KeyFunktionen.UUIDArt.Kontrolle, Nothing, False, False)},
                                                                        {"ReferenzID", New Spalte("KontID", DatenArt.INT)},
                                                                        {"Name", New Spalte("Schaderreger", DatenArt.VARCHAR(80))},
                                                                        {"KontrollEH", New Spalte("", DatenArt.INT, KeyFunktionen.UUIDArt.Stammdaten, Nothing, False, False)},
                                                                        {"KontrollKategorie", New Spalte("Katalog", DatenArt.INT, KeyFunktionen.UUIDArt.Stammdaten, Nothing, False, False)},
                                                                        {"KulturKategorie", New Spalte("", DatenArt.INT, KeyFunktionen.UUIDArt.Stammdaten, Nothing, False, False)},
                                                                        {"KulturGruppe", New Spalte("", DatenArt.UUID, KeyFunktionen.UUIDArt.KulturGruppe, "Id", False, False)},
                                                                        {"Gesperrt", New Spalte("", DatenArt.BOOL)},
                                                                        {"geloescht", New Spalte("Ausblenden", DatenArt.BOOL)}}, False, Nothing)

        End Sub


        ''' <summary>
        ''' Post-processes an element already filled from its mapped columns, adding links that the
        ''' column map alone cannot express.
        ''' </summary>
        Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object
            Dim KT As Kontrolle = o
            Dim referenzId As Integer
            Dim kontId As Integer
            Dim einheitText As String
            referenzId = o.ReferenzID
            ' Schadschwellen are scanned only when ReferenzID is in the group list; the list is
            ' created on the first loop pass, so a match-free scan leaves it empty rather than
            ' Nothing.
            If Datenmodel.Stammdaten.Schadschwelle.GruppenListe.Contains(referenzId) Then
                For Each SSW As Schadschwellen.Schadschwelle In Datenmodel.Stammdaten.Schadschwelle.MapObject.Values
                    If KT.BoniturListe Is Nothing Then KT.BoniturListe = New List(Of Schadschwellen.Schadschwelle)
                    If SSW.KontrollId = referenzId Then KT.BoniturListe.Add(SSW)
                Next

            End If


            If Tabelle.AccessAlt Then


                ' The sign of Kultur chooses the target: positive links a KulturGruppe, negative a
                ' KulturKategorie, and zero sets neither.
                Dim KultId As Integer = getDBItem(row, "Kultur", Nothing)

                If KultId > 0 Then
                    Dim _UnterArt = row.Item("Unterart")

                    ' A non-numeric Unterart falls back to Kultur itself, e.g. Kultur 12 with a
                    ' text Unterart looks up the KulturGruppe for value 12.
                    Dim UnterArt = If(IsNumeric(_UnterArt), _UnterArt, KultId)
                    If UnterArt = 72 Then UnterArt = 401 'alt
                    If UnterArt = 74 Then UnterArt = 413 'ap
                    KT.KulturGruppe = Datenmodel.Grunddaten.KulturGruppen.Item(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.KulturGruppe, UnterArt, Nothing).Value)

                ElseIf KultId < 0 Then

                    ' The negative value is flipped before lookup, so Kultur -5 fetches
                    ' KulturKategorie element 5.
                    KT.KulturKategorie = Datenmodel.Stammdaten.KulturKategorie.GetElement(KultId * -1)

                End If


                kontId = getDBItem(row, "KontID", Nothing)
                ' Both bounds are exclusive: 991 through 1347 are locked, while 990 and 1348 stay
                ' unlocked.
                If kontId > 990 AndAlso kontId < 1348 Then

                    KT.Gesperrt = True
                End If
                einheitText = getDBItem(row, "Einheit", Nothing)
                ' The Einheit text must match one case exactly; any other text, such as "Stück",
                ' falls to element 30.
                Select Case einheitText
                    Case ""
                        KT.KontrollEH = Datenmodel.Stammdaten.KontrollEH.GetElement(29)
                    Case "% Befall"
                        KT.KontrollEH = Datenmodel.Stammdaten.KontrollEH.GetElement(32)

                    Case "% Ausfall"
                        KT.KontrollEH = Datenmodel.Stammdaten.KontrollEH.GetElement(33)

                    Case "% Schädigung"
                        KT.KontrollEH = Datenmodel.Stammdaten.KontrollEH.GetElement(34)

                    Case "%"
                        KT.KontrollEH = Datenmodel.Stammdaten.KontrollEH.GetElement(31)
                    Case Else
                        KT.KontrollEH = Datenmodel.Stammdaten.KontrollEH.GetElement(30)

                End Select


            End If

            ' The same instance is returned, changed in place.
            Return o

        End Function

#Region "Nested classes"

        ''' <summary>
        ''' One control value with its unit, culture group or category, and its optional
        ''' Schadschwellen list.
        ''' </summary>
        Public Class Kontrolle
            Inherits BetriebsmittelElementMaster

            Sub New(P As DatenMaster)
                parent = P
            End Sub
            Public Property KontrollEH As Stammdaten.Einheiten.Einheit
            Public Property KulturGruppe As KulturGruppen.KulturGruppe
            Public Property KontrollKategorie As Stammdaten.StammdatenMaster.StammdatenElement
            Public Property KulturKategorie As Stammdaten.KulturKategorien.KulturKategorie
            Public Property ReferenzID As Integer

            ''' <summary>
            ''' True only when the list exists and holds at least one entry, covering both the
            ''' Nothing and the empty case.
            ''' </summary>
            Public ReadOnly Property HatBoniturliste As Boolean
                Get
                    Return BoniturListe IsNot Nothing AndAlso BoniturListe.Count > 0

                End Get
            End Property
            Public Property BoniturListe As List(Of Schadschwellen.Schadschwelle)

            Public Property Gesperrt As Boolean

        End Class

#End Region


    End Class

End Namespace
