' Holds records keyed by Guid and maps them to the table tblObstUnterlagen through the Tabelle
' built in the constructor. Init runs the base initialisation first and, only when
' Tabelle.AccessAlt is set, adds one hard-coded entry. ElementIsCreated receives each created
' element with its row and fills its Kultur from its Gruppe number through the Kultur UUID lookup,
' so Gruppe and Kultur stay linked.
Imports Datenmodel.Datenbank

Namespace Betriebsmittel
    Public Class ObstUnterlagen

        Inherits DatenMaster


        Public Property UnterlagenListe As New ObservableDictionary(Of Guid, ObstUnterlage)
        Public Sub New(ByVal Datenmodel As Daten)
            MyBase.New(Datenmodel)
            HauptKlasse = True
            Variablenname = "UnterlagenListe"
            MyType = GetType(ObstUnterlage)
            _datenArt = Stuff.KeyFunktionen.UUIDArt.ObstUnterlage
            ' Dictionary keys name the element properties and each Spalte gives the column name
            ' and type; Id and Kultur are UUID columns of their own UUID kinds.
            Me.Tabelle = New Datenbank.Tabelle(Me, "Obstunterlagen", "tblObstUnterlagen", New Dictionary(Of String, Spalte) From {
                {"Id", New Spalte("UID", DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.ObstUnterlage, Nothing, False, False)},
                {"geloescht", New Spalte("", DatenArt.BOOL)},
                {"Name", New Spalte("Unterlage", DatenArt.VARCHAR(30))},
                {"Kultur", New Spalte("Kultur", DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Kultur, "Id", False, False)},
                {"Gruppe", New Spalte("Katalog", DatenArt.INT)}
       }, False, Nothing)

        End Sub
        Public Overrides Function Init() As Boolean
            ' Returning False here skips the default entry.
            If Not MyBase.Init Then Return False
            If Tabelle.AccessAlt Then
                Dim t As New ObstUnterlage(Me)
                t.CreateNewId()
                t.Name = "Dospina 235"
                ' Uses the same number later stored in Gruppe, matching how ElementIsCreated
                ' rebuilds Kultur.
                t.Kultur = Datenmodel.Grunddaten.Kulturen(Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.Kultur, 413, Nothing).Value)
                t.Gruppe = 413
                UnterlagenListe.Add(t.Id, t)
            End If
            Return True
        End Function
        Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object


            Dim obstunterlage As ObstUnterlage = o
            ' A Gruppe of zero or less leaves Kultur untouched; a Gruppe of 413 fetches the Kultur
            ' whose UUID GetUUIDfromValue derives from 413.
            If obstunterlage.Gruppe > 0 Then
                obstunterlage.Kultur = Datenmodel.Grunddaten.Kulturen(Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.Kultur, obstunterlage.Gruppe, Nothing).Value)
            End If


            Return o
        End Function

        Public Class ObstUnterlage
            Inherits DatenElemetMaster

            Public Sub New(p As DatenMaster)
                MyBase.New()
                ' The owning collection is kept in parent.
                parent = p
            End Sub

            Public Property Name As String

            Public Property Kultur As GrundDaten.Kulturen.Kultur

            Public Property Gruppe As Integer
        End Class

    End Class
End Namespace
