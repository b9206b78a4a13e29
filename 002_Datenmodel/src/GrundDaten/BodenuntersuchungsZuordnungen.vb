Imports Datenmodel.Datenbank
Imports Datenmodel.Stuff.KeyFunktionen

Namespace GrundDaten

    ''' <summary>
    ''' Zuordnung der Bodenproben zu den Schlägen, mit Gewichtung der Probe
    ''' </summary>
    Public Class BodenuntersuchungsZuordnungen
        Inherits DatenMaster

        ''' <summary>
        ''' Schlag and Probe are UUID references resolved by Id. Gewichtung is a plain double with
        ''' no range check in this class.
        ''' </summary>
        Sub New(ByVal Datenmodel As Daten)
            MyBase.New(Datenmodel)
            Variablenname = NameOf(ZuodrdnungsListe)
            MyType = GetType(BUZuodnung)
            _datenArt = UUIDArt.BodenProbeZuordnung
            Tabelle = New Tabelle(Me, "BUZuordnung", "",
                 New Dictionary(Of String, Spalte) From {
                    {"Id", New Spalte("", DatenArt.UUID, UUIDArt.BodenProbeZuordnung)},
                    {"Schlag", New Spalte("", DatenArt.UUID, UUIDArt.Schlag, "Id")},
                    {"Probe", New Spalte("", DatenArt.UUID, UUIDArt.BodenProbe, "Id")},
                    {"Gewichtung", New Spalte("", DatenArt.DOUBLE_)}
                     }
            )
        End Sub

        Property ZuodrdnungsListe As New ObservableDictionary(Of Guid, BUZuodnung)

        Public Class BUZuodnung
            Inherits DatenElemetMaster

            Public Sub New(ByVal P As DatenMaster)
                parent = P
            End Sub
            Public Property Schlag As Schlaege.Schlag
            Public Property Probe As BodenProben.BUWert
            Public Property Gewichtung As Double
        End Class

        ''' <summary>
        ''' Hängt die Zuordnung an ihren Schlag; eine ältere mit derselben Id wird ersetzt.
        ''' </summary>
        Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object
            ' TryCast yields Nothing for any other type. In that case, or when Schlag is missing,
            ' o is returned without being attached to any Schlag.
            Dim bz As BUZuodnung = TryCast(o, BUZuodnung)
            If bz Is Nothing OrElse bz.Schlag Is Nothing Then Return o
            ' The search by Id makes a reloaded row replace its earlier copy instead of adding a
            ' duplicate.
            Dim alt = bz.Schlag.BodenUntersuchungsZuordnungen.FirstOrDefault(Function(e) e.Id = bz.Id)
            If alt IsNot Nothing Then bz.Schlag.BodenUntersuchungsZuordnungen.Remove(alt)
            ' A deleted row only removes the old copy. For example, if Id X is loaded again with
            ' geloescht True, X ends up absent from the Schlag.
            If Not bz.geloescht Then bz.Schlag.BodenUntersuchungsZuordnungen.Add(bz)
            ' This method always returns o, never Nothing.
            Return o
        End Function

    End Class

End Namespace
