' Defines a collection of beacon assignments and its element type, each element linking a tracking
' sequence to a beacon string and an integer time point. The constructor marks the collection as a
' main class, names its list property and element type, and maps it to the BeaconZuordnung table,
' whose Id and Sequenz columns carry different UUID kinds.
Imports System.Data.Common
Imports System.Windows.Automation.Peers

Namespace Buchen
    Public Class BeaconZuordnungen
        Inherits DatenMaster
        Public Property BeaconZuordnungListe As New ObservableDictionary(Of Guid, BeaconZuordnung)

        Public Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)
            HauptKlasse = True
            Variablenname = "BeaconZuordnungListe"

            MyType = GetType(BeaconZuordnung)
            _datenArt = Stuff.KeyFunktionen.UUIDArt.BeaconZuordnung
            Tabelle = New Datenbank.Tabelle(Me, "BeaconZuordnung", "",
            New Dictionary(Of String, Spalte) From {
            {"Id", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.BeaconZuordnung, Nothing)},
            {"Sequenz", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.TrackingSequenz)},
            {"Beacon", New Spalte("", Datenbank.DatenArt.VARCHAR(12))},
            {"Zeitpunkt", New Spalte("", Datenbank.DatenArt.INT)}
            })
        End Sub

        Public Class BeaconZuordnung
            Inherits DatenElemetMaster
            Public Property Sequenz As TrackingSequenzen.TrackingSequenz
            Public Property Beacon As String
            Public Property Zeitpunkt As Integer
            ''' <summary>
            ''' Only the owning collection is stored; Sequenz, Beacon and Zeitpunkt keep their
            ''' defaults until set.
            ''' </summary>
            Public Sub New(P As DatenMaster)
                parent = P
            End Sub

        End Class

    End Class

End Namespace
