' Describes how tracking traces are stored: TrackingSpuren registers itself as a main data class
' with the four-column table "TrackingSpur", and each TrackingSpur carries its positions and
' beacon assignments as raw byte arrays.
Namespace Buchen
    Public Class TrackingSpuren
        Inherits DatenMaster

        Public Property SpurListe As New ObservableDictionary(Of Guid, TrackingSpur)
        Public Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)
            HauptKlasse = True
            ' The string repeats the name of the SpurListe property, so renaming one without the
            ' other breaks the match.
            Variablenname = "SpurListe"
            MyType = GetType(TrackingSpur)
            _datenArt = Stuff.KeyFunktionen.UUIDArt.TrackingSpur
            Tabelle = New Datenbank.Tabelle(Me, "TrackingSpur", "",
                                     New Dictionary(Of String, Spalte) From {
                                     {"Id", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.TrackingSequenz)},
                                     {"Positionen", New Spalte("", Datenbank.DatenArt.MEDIUMBLOB)},
                                     {"beaconZuordnungen", New Spalte("", Datenbank.DatenArt.MEDIUMBLOB)},
                                     {"geloescht", New Spalte("", Datenbank.DatenArt.BOOL)}
                                    })
        End Sub
    End Class
    Public Class TrackingSpur
        Inherits DatenElemetMaster
        Public Sub New(P As DatenMaster)
            parent = P
        End Sub
        ''' <summary>
        ''' Both byte arrays map to the MEDIUMBLOB columns of the same names, and nothing in this
        ''' class interprets their content.
        ''' </summary>
        Public Property Positionen As Byte()
        Public Property beaconZuordnungen As Byte()
    End Class
End Namespace
