' Defines the master for plant-protection agent conditions stored in the PSMauflagen table, with
' PSMAuflage as its element type and AuflagenListe, keyed by Guid, as the collection named through
' Variablenname. The constructor fixes the key kind and maps Id, PSKode, geloescht, Checksumme,
' Formel and Name to columns. No handlers are overridden, so loading relies on the DatenMaster
' behaviour.
Imports Datenmodel.Betriebsmittel.Pflanzenschutz
Namespace Betriebsmittel

    Public Class PSMAuflagen
        Inherits DatenMaster

        Public Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)
            HauptKlasse = True
            Variablenname = NameOf(AuflagenListe)
            MyType = GetType(PSMAuflage)
            _datenArt = Stuff.KeyFunktionen.UUIDArt.PSMittelAuflage


            ' Every Spalte gets an empty first argument; only Id carries the PSMittelAuflage key
            ' kind.
            Tabelle = New Datenbank.Tabelle(Me, "PSMauflagen", "",
                                            New Dictionary(Of String, Spalte) From {
                                            {NameOf(PSMAuflage.Id), New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.PSMittelAuflage)},
                                            {NameOf(PSMAuflage.PSKode), New Spalte("", Datenbank.DatenArt.VARCHAR(20))},
                                            {NameOf(PSMAuflage.geloescht), New Spalte("", Datenbank.DatenArt.BOOL)},
                                            {NameOf(PSMAuflage.Checksumme), New Spalte("", Datenbank.DatenArt.INT)},
                                            {NameOf(PSMAuflage.Formel), New Spalte("", Datenbank.DatenArt.VARCHAR(200))},
                                            {NameOf(PSMAuflage.Name), New Spalte("", Datenbank.DatenArt.VARCHAR(2000))}
                                            }, False)

        End Sub

        Public Property AuflagenListe As New ObservableDictionary(Of Guid, PSMAuflage)

        ''' <summary>
        ''' The parent is set to the creating master; geloescht and Id come from DatenElemetMaster.
        ''' </summary>
        Class PSMAuflage
            Inherits DatenElemetMaster

            Public Sub New(P As DatenMaster)
                parent = P
            End Sub

            Public Property Name As String
            Public Property Formel As String
            Public Property PSKode As String
            Public Property Checksumme As Integer

        End Class

    End Class

End Namespace
