' Turns rows of the PSAuflagenZuordnung table into PSAuflagenZuordnung objects and hooks each one
' into the Auflagen collection of its owner. The constructor registers the element type, key kind
' and column map with the DatenMaster base. ElementIsCreated then runs for each created element,
' attaches it to its PsIndikation if one is set and otherwise to its PsMittel, and only then hands
' it to the base handler.
Imports Datenmodel.Betriebsmittel.Pflanzenschutz

Namespace Betriebsmittel
    Public Class PSAuflagenZuordnungen
        Inherits DatenMaster

        Public Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)
            Variablenname = NameOf(AuflagenListe)
            MyType = GetType(PSAuflagenZuordnung)
            _datenArt = Stuff.KeyFunktionen.UUIDArt.PSAuflage

            ' PSAuflage is stored as a VARCHAR(10) column tagged with the Stammdaten key kind,
            ' while PSMittel and PSIndikation are UUID columns that carry "Id" as fourth argument.
            Tabelle = New Datenbank.Tabelle(Me, "PSAuflagenZuordnung", "",
                                            New Dictionary(Of String, Spalte) From {
                                                {NameOf(PSAuflagenZuordnung.Id), New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.PSAuflage)},
                                                {NameOf(PSAuflagenZuordnung.PSAuflage), New Spalte("Auflage", Datenbank.DatenArt.VARCHAR(10), Stuff.KeyFunktionen.UUIDArt.Stammdaten)},
                                                {NameOf(PSAuflagenZuordnung.PSMittel), New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Pflanzenschutzmittel, "Id")},
                                                {NameOf(PSAuflagenZuordnung.PSIndikation), New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.PSIndikation, "Id")}
                                            }, False)


        End Sub

        Public Property AuflagenListe As New ObservableDictionary(Of Guid, PSAuflagenZuordnung)

        Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object

            Dim auflage As PSAuflagenZuordnung = o
            ' Without a PSAuflage the element is dropped: Nothing is returned and the base handler
            ' is never reached.
            If IsNothing(auflage.PSAuflage) Then Return Nothing

            If Not IsNothing(auflage.PSIndikation) Then
                Dim indikation As PsIndikation = auflage.PSIndikation
                If IsNothing(indikation) Then Return o

                ' Removing an entry with the same Id before adding keeps one object per Id: if Id
                ' X is already listed, the old object goes out and the new one comes in, so the
                ' count stays unchanged.
                Dim doppelt = indikation.Auflagen.FirstOrDefault(Function(e) e.Id = o.Id)
                If Not IsNothing(doppelt) Then indikation.Auflagen.Remove(doppelt)

                indikation.Auflagen.Add(auflage)
            Else

                ' An element with neither indication nor agent is returned as is and skips the
                ' base handler.
                If IsNothing(auflage.PSMittel) Then Return o

                ' Entries whose Id has no value are never treated as duplicates here.
                Dim doppelt = auflage.PSMittel.Auflagen.FirstOrDefault(Function(e) e.Id.HasValue AndAlso e.Id = o.Id)
                If Not IsNothing(doppelt) Then auflage.PSMittel.Auflagen.Remove(doppelt)

                auflage.PSMittel.Auflagen.Add(auflage)
            End If


            Return MyBase.ElementIsCreated(o, row)
        End Function

        Class PSAuflagenZuordnung
            Inherits DatenElemetMaster

            Public Sub New(P As DatenMaster)
                parent = P
            End Sub


            Public Property PSAuflage As Stammdaten.PSAuflagen.PSAuflage
            Public Property PSMittel As PsMittel
            Public Property PSIndikation As PsIndikation


        End Class


    End Class
End Namespace
