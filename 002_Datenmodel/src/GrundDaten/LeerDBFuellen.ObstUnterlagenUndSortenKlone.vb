' Seeds an empty database with fixed reference records for fruit rootstocks and for clones of
' varieties. The two list methods make one hard-coded call per record and pass the values to a
' matching Add helper. Both helpers build the object, force its fixed GUID, and look up the
' referenced culture in collections that are already loaded; the clone helper also looks up the
' parent variety. Depending on the shared speichern flag, each helper then either queues the
' record's save statements in Querys or only puts the record in the in-memory map. Because of
' those lookups, cultures and varieties must be filled before either list runs.
Imports Datenmodel.Betriebsmittel.Sorten
Imports Datenmodel.GrundDaten.Kulturen
Imports Datenmodel.Betriebsmittel.ObstUnterlagen
Imports Datenmodel.Datenbank

Namespace GrundDaten
Partial Public Class LeerDBFuellen

#Region "Unterlagen"

    ''' <summary>
    ''' Lists rootstocks block by block per culture. The last argument becomes the record's Gruppe.
    ''' In every block except the one for culture ...0073, Gruppe equals the numeric tail of the
    ''' culture GUID: M9 goes to culture ...0401 with Gruppe 401, and Gruppe 401 is what gets
    ''' stored. Names are not unique across cultures. St. Julien A appears under ...0413 and again
    ''' under ...0414 as two records. The GUIDs in this list are all distinct, so the id is the key
    ''' to rely on.
    ''' </summary>
    Private Sub ObstUnterlagen()
        ' The ids use the braced form that Guid.Parse accepts. The 0021 group is used here for
        ' rootstock ids, and the 0007 group for the culture ids they point to.
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001001}", "M9", "{AAAAAAAA-AAAA-AAAA-0007-000000000401}", 401)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001002}", "M9ZV", "{AAAAAAAA-AAAA-AAAA-0007-000000000401}", 401)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001003}", "M26", "{AAAAAAAA-AAAA-AAAA-0007-000000000401}", 401)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001004}", "MM106", "{AAAAAAAA-AAAA-AAAA-0007-000000000401}", 401)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001005}", "MM111", "{AAAAAAAA-AAAA-AAAA-0007-000000000401}", 401)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001006}", "M25", "{AAAAAAAA-AAAA-AAAA-0007-000000000401}", 401)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001007}", "A2", "{AAAAAAAA-AAAA-AAAA-0007-000000000401}", 401)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001008}", "Geneva 11", "{AAAAAAAA-AAAA-AAAA-0007-000000000401}", 401)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001009}", "M27", "{AAAAAAAA-AAAA-AAAA-0007-000000000401}", 401)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001016}", "M 9 Fleuren 56", "{AAAAAAAA-AAAA-AAAA-0007-000000000401}", 401)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001085}", "M11", "{AAAAAAAA-AAAA-AAAA-0007-000000000401}", 401)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001086}", "P22", "{AAAAAAAA-AAAA-AAAA-0007-000000000401}", 401)

        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001087}", "Pyrodwarf", "{AAAAAAAA-AAAA-AAAA-0007-000000000402}", 402)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001088}", "Quitte BA 29", "{AAAAAAAA-AAAA-AAAA-0007-000000000402}", 402)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001089}", "EMH", "{AAAAAAAA-AAAA-AAAA-0007-000000000402}", 402)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001011}", "Quitte A", "{AAAAAAAA-AAAA-AAAA-0007-000000000402}", 402)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001012}", "Quitte C", "{AAAAAAAA-AAAA-AAAA-0007-000000000402}", 402)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001013}", "OHF 51", "{AAAAAAAA-AAAA-AAAA-0007-000000000402}", 402)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001014}", "OHF 33", "{AAAAAAAA-AAAA-AAAA-0007-000000000402}", 402)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001017}", "Quitte Eline", "{AAAAAAAA-AAAA-AAAA-0007-000000000402}", 402)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001101}", "Quitte Adams", "{AAAAAAAA-AAAA-AAAA-0007-000000000402}", 402)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001102}", "Quitte Sydo", "{AAAAAAAA-AAAA-AAAA-0007-000000000402}", 402)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001103}", "Quitte C132", "{AAAAAAAA-AAAA-AAAA-0007-000000000402}", 402)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001104}", "Quitte BA29", "{AAAAAAAA-AAAA-AAAA-0007-000000000402}", 402)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001105}", "Refia 1", "{AAAAAAAA-AAAA-AAAA-0007-000000000402}", 402)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001106}", "Refia 2", "{AAAAAAAA-AAAA-AAAA-0007-000000000402}", 402)

        ' For the rootstocks of culture ...0073, -1 is passed as Gruppe instead of a number
        ' matching the culture id, so code reading Gruppe sees -1 for all eight of them.
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001020}", "5 BB", "{AAAAAAAA-AAAA-AAAA-0007-000000000073}", -1)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001021}", "SO 4", "{AAAAAAAA-AAAA-AAAA-0007-000000000073}", -1)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001022}", "26 G", "{AAAAAAAA-AAAA-AAAA-0007-000000000073}", -1)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001023}", "125 AA", "{AAAAAAAA-AAAA-AAAA-0007-000000000073}", -1)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001024}", "Binova", "{AAAAAAAA-AAAA-AAAA-0007-000000000073}", -1)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001025}", "Börner", "{AAAAAAAA-AAAA-AAAA-0007-000000000073}", -1)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001026}", "Teleki 5C", "{AAAAAAAA-AAAA-AAAA-0007-000000000073}", -1)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001027}", "Teleki 5B", "{AAAAAAAA-AAAA-AAAA-0007-000000000073}", -1)

        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001040}", "St. Julien A", "{AAAAAAAA-AAAA-AAAA-0007-000000000413}", 413)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001041}", "Wavit", "{AAAAAAAA-AAAA-AAAA-0007-000000000413}", 413)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001042}", "WeiWa", "{AAAAAAAA-AAAA-AAAA-0007-000000000413}", 413)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001043}", "Wangenheimer", "{AAAAAAAA-AAAA-AAAA-0007-000000000413}", 413)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001044}", "St. Julien 655/2", "{AAAAAAAA-AAAA-AAAA-0007-000000000413}", 413)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001045}", "Myroblalane", "{AAAAAAAA-AAAA-AAAA-0007-000000000413}", 413)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001046}", "Docera 6", "{AAAAAAAA-AAAA-AAAA-0007-000000000413}", 413)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001092}", "Dospina 235", "{AAAAAAAA-AAAA-AAAA-0007-000000000413}", 413)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001107}", "Torinel", "{AAAAAAAA-AAAA-AAAA-0007-000000000413}", 413)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001108}", "Cadaman", "{AAAAAAAA-AAAA-AAAA-0007-000000000413}", 413)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001109}", "Krymsk VVA-1", "{AAAAAAAA-AAAA-AAAA-0007-000000000413}", 413)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001110}", "Krymsk VSV-1", "{AAAAAAAA-AAAA-AAAA-0007-000000000413}", 413)

        ' Repeats several names from the block above, now for culture ...0414, each with its own
        ' id. A lookup by name alone would therefore find two records.
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001050}", "St. Julien A", "{AAAAAAAA-AAAA-AAAA-0007-000000000414}", 414)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001051}", "Wavit", "{AAAAAAAA-AAAA-AAAA-0007-000000000414}", 414)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001052}", "WeiWa", "{AAAAAAAA-AAAA-AAAA-0007-000000000414}", 414)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001053}", "Wangenheimer", "{AAAAAAAA-AAAA-AAAA-0007-000000000414}", 414)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001054}", "St. Julien 655/2", "{AAAAAAAA-AAAA-AAAA-0007-000000000414}", 414)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001055}", "Myroblalane", "{AAAAAAAA-AAAA-AAAA-0007-000000000414}", 414)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001056}", "Docera", "{AAAAAAAA-AAAA-AAAA-0007-000000000414}", 414)

        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001060}", "Gisela 5", "{AAAAAAAA-AAAA-AAAA-0007-000000000411}", 411)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001061}", "Gisela 6", "{AAAAAAAA-AAAA-AAAA-0007-000000000411}", 411)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001062}", "Sämling/Alkavo", "{AAAAAAAA-AAAA-AAAA-0007-000000000411}", 411)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001063}", "Colt", "{AAAAAAAA-AAAA-AAAA-0007-000000000411}", 411)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001090}", "GiSelA 3", "{AAAAAAAA-AAAA-AAAA-0007-000000000411}", 411)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001091}", "GiSelA 13", "{AAAAAAAA-AAAA-AAAA-0007-000000000411}", 411)

        ' Same four names as the first four entries of the ...0411 block, but with culture ...0412
        ' and Gruppe 412.
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001065}", "Gisela 5", "{AAAAAAAA-AAAA-AAAA-0007-000000000412}", 412)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001066}", "Gisela 6", "{AAAAAAAA-AAAA-AAAA-0007-000000000412}", 412)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001067}", "Sämling/Alkavo", "{AAAAAAAA-AAAA-AAAA-0007-000000000412}", 412)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001068}", "Colt", "{AAAAAAAA-AAAA-AAAA-0007-000000000412}", 412)

        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001080}", "Wavit", "{AAAAAAAA-AAAA-AAAA-0007-000000000417}", 417)
        AddUnterlageObst("{AAAAAAAA-AAAA-AAAA-0021-000000001081}", "Citation", "{AAAAAAAA-AAAA-AAAA-0007-000000000417}", 417)
    End Sub

    ''' <summary>
    ''' Builds one rootstock record. Id, Name and Gruppe are taken as given, while Kultur is
    ''' resolved by parsing the GUID string and looking it up in GDaten.Kulturen. A malformed GUID
    ''' string makes Guid.Parse throw a FormatException before anything is queued or mapped.
    ''' </summary>
    Private Sub AddUnterlageObst(Id As String, Name As String, Kultur As String, Gruppe As Integer)
        ' The Unterlagen collection is handed to the constructor, and the same collection receives
        ' the object in the non-saving branch below.
        Dim Unterlage = New ObstUnterlage(BDaten.Unterlagen)
        ' CreateNewId runs first and its id is then overwritten by the fixed one. As a result the
        ' record gets the same id on every seeding run, and other seed data can refer to it by
        ' that GUID.
        Unterlage.CreateNewId()
        Unterlage.Id = Guid.Parse(Id)
        Unterlage.Name = Name
        ' Relies on the culture already being in GDaten.Kulturen, so cultures must be seeded
        ' before this list.
        Unterlage.Kultur = GDaten.Kulturen.Item(Guid.Parse(Kultur))
        Unterlage.Gruppe = Gruppe
        ' speichern is shared class state. When it is set, the record's Speichern is called with
        ' ausfuehren:=False and childs:=False, and the returned statements are appended to Querys.
        If speichern Then
            Querys.AddRange(Unterlage.Speichern(ausfuehren:=False, childs:=False))
        Else
            ' In the non-saving case the record only goes into the in-memory map of
            ' BDaten.Unterlagen, and nothing is added to Querys.
            BDaten.Unterlagen.addToMap(Unterlage)
        End If
    End Sub

#End Region

#Region "Sorten-Klone"

    ''' <summary>
    ''' Lists clones of varieties. All of them use culture ...0072, and the fourth argument picks
    ''' the parent variety, so each block holds the clones of one variety. For example, Jonagored
    ''' through Novajo all point to variety ...1020. Clone ids use the 0020 group, separate from the
    ''' 0021 group of the rootstocks.
    ''' </summary>
    Private Sub SortenKlone()
        AddKloneSorte("{AAAAAAAA-AAAA-AAAA-0020-000000001001}", "Jonagored", "{AAAAAAAA-AAAA-AAAA-0007-000000000072}", "{AAAAAAAA-AAAA-AAAA-0005-000000001020}")
        AddKloneSorte("{AAAAAAAA-AAAA-AAAA-0020-000000001002}", "Marnica", "{AAAAAAAA-AAAA-AAAA-0007-000000000072}", "{AAAAAAAA-AAAA-AAAA-0005-000000001020}")
        AddKloneSorte("{AAAAAAAA-AAAA-AAAA-0020-000000001003}", "Rubinstar", "{AAAAAAAA-AAAA-AAAA-0007-000000000072}", "{AAAAAAAA-AAAA-AAAA-0005-000000001020}")
        AddKloneSorte("{AAAAAAAA-AAAA-AAAA-0020-000000001004}", "Red Prince", "{AAAAAAAA-AAAA-AAAA-0007-000000000072}", "{AAAAAAAA-AAAA-AAAA-0005-000000001020}")
        AddKloneSorte("{AAAAAAAA-AAAA-AAAA-0020-000000001005}", "Jonica", "{AAAAAAAA-AAAA-AAAA-0007-000000000072}", "{AAAAAAAA-AAAA-AAAA-0005-000000001020}")
        AddKloneSorte("{AAAAAAAA-AAAA-AAAA-0020-000000001007}", "Novajo", "{AAAAAAAA-AAAA-AAAA-0007-000000000072}", "{AAAAAAAA-AAAA-AAAA-0005-000000001020}")

        AddKloneSorte("{AAAAAAAA-AAAA-AAAA-0020-000000001051}", "Elshof", "{AAAAAAAA-AAAA-AAAA-0007-000000000072}", "{AAAAAAAA-AAAA-AAAA-0005-000000001012}")
        AddKloneSorte("{AAAAAAAA-AAAA-AAAA-0020-000000001052}", "Red Elswout", "{AAAAAAAA-AAAA-AAAA-0007-000000000072}", "{AAAAAAAA-AAAA-AAAA-0005-000000001012}")
        AddKloneSorte("{AAAAAAAA-AAAA-AAAA-0020-000000001053}", "Red Elstar", "{AAAAAAAA-AAAA-AAAA-0007-000000000072}", "{AAAAAAAA-AAAA-AAAA-0005-000000001012}")
        AddKloneSorte("{AAAAAAAA-AAAA-AAAA-0020-000000001054}", "Excellent Star", "{AAAAAAAA-AAAA-AAAA-0007-000000000072}", "{AAAAAAAA-AAAA-AAAA-0005-000000001012}")
        AddKloneSorte("{AAAAAAAA-AAAA-AAAA-0020-000000001055}", "Elrosa", "{AAAAAAAA-AAAA-AAAA-0007-000000000072}", "{AAAAAAAA-AAAA-AAAA-0005-000000001012}")
        AddKloneSorte("{AAAAAAAA-AAAA-AAAA-0020-000000001056}", "PCP", "{AAAAAAAA-AAAA-AAAA-0007-000000000072}", "{AAAAAAAA-AAAA-AAAA-0005-000000001012}")

        AddKloneSorte("{AAAAAAAA-AAAA-AAAA-0020-000000001081}", "Royal", "{AAAAAAAA-AAAA-AAAA-0007-000000000072}", "{AAAAAAAA-AAAA-AAAA-0005-000000001015}")
        AddKloneSorte("{AAAAAAAA-AAAA-AAAA-0020-000000001082}", "Galaxy", "{AAAAAAAA-AAAA-AAAA-0007-000000000072}", "{AAAAAAAA-AAAA-AAAA-0005-000000001015}")
        AddKloneSorte("{AAAAAAAA-AAAA-AAAA-0020-000000001083}", "Mondial", "{AAAAAAAA-AAAA-AAAA-0007-000000000072}", "{AAAAAAAA-AAAA-AAAA-0005-000000001015}")
        AddKloneSorte("{AAAAAAAA-AAAA-AAAA-0020-000000001084}", "Schniga", "{AAAAAAAA-AAAA-AAAA-0007-000000000072}", "{AAAAAAAA-AAAA-AAAA-0005-000000001015}")
        AddKloneSorte("{AAAAAAAA-AAAA-AAAA-0020-000000001085}", "Schnico", "{AAAAAAAA-AAAA-AAAA-0007-000000000072}", "{AAAAAAAA-AAAA-AAAA-0005-000000001015}")
        AddKloneSorte("{AAAAAAAA-AAAA-AAAA-0020-000000001086}", "Brookfield", "{AAAAAAAA-AAAA-AAAA-0007-000000000072}", "{AAAAAAAA-AAAA-AAAA-0005-000000001015}")

        AddKloneSorte("{AAAAAAAA-AAAA-AAAA-0020-000000001101}", "Sissired", "{AAAAAAAA-AAAA-AAAA-0007-000000000072}", "{AAAAAAAA-AAAA-AAAA-0005-000000001009}")

        AddKloneSorte("{AAAAAAAA-AAAA-AAAA-0020-000000001121}", "Rosso", "{AAAAAAAA-AAAA-AAAA-0007-000000000072}", "{AAAAAAAA-AAAA-AAAA-0005-000000001027}")

        AddKloneSorte("{AAAAAAAA-AAAA-AAAA-0020-000000001141}", "Evelina", "{AAAAAAAA-AAAA-AAAA-0007-000000000072}", "{AAAAAAAA-AAAA-AAAA-0005-000000001024}")
        ' Cauflight has its own variety, ...1143, although it sits in the block after Evelina.
        AddKloneSorte("{AAAAAAAA-AAAA-AAAA-0020-000000001151}", "Cauflight", "{AAAAAAAA-AAAA-AAAA-0007-000000000072}", "{AAAAAAAA-AAAA-AAAA-0005-000000001143}")

    End Sub

    ''' <summary>
    ''' Mirrors AddUnterlageObst for clones but takes no group number and resolves two references.
    ''' The culture comes from GDaten.Kulturen and the parent variety from BDaten.Saatgut, so both
    ''' collections must be filled before this runs.
    ''' </summary>
    Private Sub AddKloneSorte(Id As String, Name As String, Kultur As String, Sorte As String)
        ' The clone is constructed with BDaten.Klone, the same collection that receives it in the
        ' non-saving branch.
        Dim Klon = New Betriebsmittel.SortenKlone.SortenKlon(BDaten.Klone)
        Klon.CreateNewId()
        ' The fixed id replaces the one from CreateNewId, as for rootstocks, so clone ids stay
        ' stable between seeding runs.
        Klon.Id = Guid.Parse(Id)
        Klon.Name = Name
        Klon.Kultur = GDaten.Kulturen.Item(Guid.Parse(Kultur))
        ' The variety is taken from BDaten.Saatgut, and the GUID string must match a record that
        ' is already there.
        Klon.Sorte = BDaten.Saatgut.Item(Guid.Parse(Sorte))
        ' Same save-or-map switch as for rootstocks. In the saving case this method does not call
        ' addToMap and only adds the statements to Querys.
        If speichern Then
            Querys.AddRange(Klon.Speichern(ausfuehren:=False, childs:=False))
        Else
            BDaten.Klone.addToMap(Klon)
        End If
    End Sub

#End Region

End Class

End Namespace
