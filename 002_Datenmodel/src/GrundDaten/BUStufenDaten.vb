Imports Datenmodel.Datenbank
Imports Datenmodel.Stuff.KeyFunktionen

Namespace GrundDaten

    ''' <summary>
    ''' Versorgungsstufen A bis E der Bodenuntersuchung: Obergrenzen für P, K und Mg je Bodenartgruppe
    ''' </summary>
    Public Class BUStufenDaten
        Inherits DatenMaster

        ''' <summary>
        ''' The table is set up directly in the constructor, with no ResetAll. NameOf keeps
        ''' Variablenname matching the property name if it is renamed. Stufe is at most two
        ''' characters, and BodenartGruppe is an INT key into Stammdaten.
        ''' </summary>
        Sub New(ByVal Datenmodel As Daten)
            MyBase.New(Datenmodel)
            Variablenname = NameOf(StufenListe)
            MyType = GetType(BUStufe)
            _datenArt = UUIDArt.BUStufe
            Tabelle = New Tabelle(Me, "BUStufen", "",
                 New Dictionary(Of String, Spalte) From {
                    {"Id", New Spalte("", DatenArt.UUID, UUIDArt.BUStufe)},
                    {"Stufe", New Spalte("", DatenArt.VARCHAR(2))},
                    {"PSchwelle", New Spalte("", DatenArt.DOUBLE_)},
                    {"KSchwelle", New Spalte("", DatenArt.DOUBLE_)},
                    {"MgSchwelle", New Spalte("", DatenArt.DOUBLE_)},
                    {"BodenartGruppe", New Spalte("", DatenArt.INT, UUIDArt.Stammdaten)}
                     }
            )
        End Sub

        ''' <summary>
        ''' LeerDBFuellen.AddBUStufe fills this map through addToMap. It adds 15 entries, five
        ''' stages for each of three soil groups.
        ''' </summary>
        Property StufenListe As New ObservableDictionary(Of Guid, BUStufe)

        Public Class BUStufe
            Inherits DatenElemetMaster

            Public Sub New(ByVal P As DatenMaster)
                parent = P
            End Sub
            ''' <summary>
            ''' A bis E, Schlüssel in Stammdaten.PKlasse
            ''' </summary>
            Public Property Stufe As String
            ''' <summary>
            ''' The three thresholds hold the stage's upper bounds. Stage E uses 20000.
            ''' </summary>
            Public Property PSchwelle As Double
            Public Property KSchwelle As Double
            Public Property MgSchwelle As Double
            Public Property BodenartGruppe As Stammdaten.StammdatenMaster.StammdatenElement
        End Class

    End Class

End Namespace
