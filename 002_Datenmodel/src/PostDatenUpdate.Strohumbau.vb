' Post-update migrations for the data model that rewrite stored records in place and persist them
' through Data.Query. The largest one replaces a fixed set of obsolete crop Ids with their
' successor crops in fields, stock movements, yield models, planting records and harvest bookings.
' It then updates the successor crops and deletes the obsolete rows. The save statements are
' collected into one list and run together at the end, so every reference is moved before the
' DELETE statements that follow it. The smaller routines set the winter crop, permanent crop and
' pasture flags from existing data.
Option Strict Off
Imports System.IO.Path
Imports Datenmodel.Datenbank
Imports Datenmodel.Buchen.BaseClass
Imports Datenmodel.DBConst
Imports Datenmodel.Buchen
Imports Datenmodel.Methods
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.Kulturen
Imports Datenmodel.Classen


Partial Public Class PostDatenUpdate


    ''' <summary>
    ''' Each update, save and delete for the crop merge is queued in Loeschliste and handed to
    ''' Data.Query in a single call at the end. All referencing records are therefore rewritten
    ''' before the obsolete crop rows are removed.
    ''' </summary>
    Private Sub Strohumbau()
        ' Maps an obsolete crop Id (key) to its successor. The successor's Id, Name, Ernterest and
        ' AntragsCode are read later from the entry. Several keys can share one successor, for
        ' example three barley keys all pointing to the same Id. Assignment through the indexer
        ' means a repeated key, such as the Winterraps entry, just overwrites the earlier value
        ' instead of throwing.
        Dim Kulturen As New Dictionary(Of Guid, UpdateKultur)
        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000002}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000001}"), "Braugerste, 10% RP", True, 132)
        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000255}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000001}"), "Braugerste", True, 132)
        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000254}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000001}"), "Braugerste", True, 132)

        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000004}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000003}"), "Dinkel (m.Spelz)", True, 114)

        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000006}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000005}"), "Durum", True, 113)

        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000008}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000007}"), "Hafer", True, 143)
        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000259}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000007}"), "Hafer", True, 143)
        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000258}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000007}"), "Hafer", True, 143)

        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000010}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000009}"), "Sommerfuttergerste", True, 0)
        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000253}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000009}"), "Sommerfuttergerste", True, 0)
        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000252}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000009}"), "Sommerfuttergerste", True, 0)

        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000012}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000011}"), "Wintertriticale, 12% RP", True, 156)
        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000261}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000011}"), "Wintertriticale", True, 156)
        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000260}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000011}"), "Wintertriticale", True, 156)

        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000014}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000013}"), "Winterweizen, 12% RP", True, 0)
        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000016}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000015}"), "Winterweizen, 14% RP", True, 115)
        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000018}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000017}"), "Winterweizen, 16% RP", True, 0)

        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000020}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000019}"), "Wintergerste, 12% RP", True, 131)

        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000250}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000019}"), "Wintergerste", True, 131)
        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000251}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000019}"), "Wintergerste", True, 131)

        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000022}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000021}"), "Roggen, 11% RP", True, 121)
        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000257}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000021}"), "Roggen", True, 121)
        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000256}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000021}"), "Roggen", True, 121)

        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000034}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000033}"), "Gehaltsrüben", False, 413)
        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000037}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000036}"), "Massenrüben", False, 0)
        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000039}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000038}"), "Zuckerrüben", False, 603)
        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000077}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000076}"), "Tobinambur", False, 604)

        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000221}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000220}"), "Winterhafer", True, 142)
        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000225}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000224}"), "Sommertriticale", True, 157)
        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000227}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000226}"), "Sommerweizen, 12% RP", True, 0)
        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000229}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000228}"), "Sommerweizen, 14% RP", True, 116)
        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000231}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000230}"), "Sommerweizen, 16% RP", True, 0)
        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000262}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000031}"), "Winterraps", False, 311)
        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000263}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000233}"), "Sommerraps", False, 312)
        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000264}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000032}"), "Sonnenblumen", False, 320)
        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000265}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000030}"), "Öllein", False, 341)
        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000266}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000027}"), "Ackerbohnen", False, 220)
        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000267}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000028}"), "Erbsen", False, 210)
        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000269}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000268}"), "Süßlupinen", False, 230)

        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000262}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000031}"), "Winterraps", False, 311)
        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000270}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000029}"), "Soja", False, 330)
        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000271}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000024}"), "Körnermais", False, 171)

        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000273}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000024}"), "Körnermais", False, 171)

        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000272}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000024}"), "Körnermais", False, 171)
        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000274}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000035}"), "Kartoffeln", False, 600)

        Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000321}")) = New UpdateKultur(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000320}"), "Körnersenf", False, 390)

        Dim Loeschliste As New List(Of Query)
        ' Each field is checked in its main, previous and pre-previous crop slots, and each slot
        ' is mapped on its own.
        For Each Schlag In Data.Grunddaten.Schlaege.SchlagListe.Values
            ' Fields without a parent are left untouched, including their crop references.
            If Schlag.parent Is Nothing Then Continue For
            Dim tmp As Boolean

            If Schlag.Hauptkultur IsNot Nothing AndAlso Kulturen.Keys.Contains(Schlag.Hauptkultur.Id.Value) Then

                Dim dic As UpdateKultur = Kulturen(Schlag.Hauptkultur.Id.Value)
                ' When the mapping entry has no colour, or only the default one, it takes the
                ' obsolete crop's colour. The final loop can then pass that colour on to a
                ' successor still on the default.
                If dic.FarbWert = "" OrElse dic.FarbWert = "#FFDAA520" Then
                    dic.FarbWert = Schlag.Hauptkultur.FarbValue
                End If

                Schlag.Hauptkultur = GetKultur(dic.Id)
                ' Only the main crop drives StrohBergen, using the successor's Ernterest value.
                ' The previous-crop slots change the crop reference only.
                Schlag.StrohBergen = dic.Ernterest
                tmp = True
            End If

            If Schlag.Vorkultur IsNot Nothing AndAlso Kulturen.Keys.Contains(Schlag.Vorkultur.Id.Value) Then
                Dim dic As UpdateKultur = Kulturen(Schlag.Vorkultur.Id.Value)
                Schlag.Vorkultur = GetKultur(dic.Id)
                tmp = True
            End If

            If Schlag.VorVorkultur IsNot Nothing AndAlso Kulturen.Keys.Contains(Schlag.VorVorkultur.Id.Value) Then
                Dim dic As UpdateKultur = Kulturen(Schlag.VorVorkultur.Id.Value)
                Schlag.VorVorkultur = GetKultur(dic.Id)
                tmp = True
            End If

            ' Speichern(False) returns the queries for the change instead of running them, so they
            ' join the batch.
            If tmp Then Loeschliste.AddRange(Schlag.Speichern(False))

        Next

        For Each Einlagerung In Data.Lagerung.Einlagerungen.EinlagerListe.Values

            ' Stock movements store the product as a plain Guid, so the key is compared directly
            ' without .Value.
            If Kulturen.Keys.Contains(Einlagerung.ProduktId) Then

                Dim dic As UpdateKultur = Kulturen(Einlagerung.ProduktId)

                ' Only the Id is swapped. No successor object is looked up, so a missing successor
                ' still gets its Id written here.
                Einlagerung.ProduktId = dic.Id

                Loeschliste.AddRange(Einlagerung.Speichern(False))

            End If
        Next

        For Each Auslagerung In Data.Lagerung.Auslagerungen.AuslagerListe.Values

            If Kulturen.Keys.Contains(Auslagerung.ProduktId) Then

                Dim dic As UpdateKultur = Kulturen(Auslagerung.ProduktId)

                Auslagerung.ProduktId = dic.Id

                Loeschliste.AddRange(Auslagerung.Speichern(False))

            End If
        Next

        ' Annual yield models and crop yield records are remapped the same way: replace the crop
        ' object, then queue a save.
        For Each jem In Data.Grunddaten.JahresErtagsModell.JahresModellListe.Values

            If jem.Kultur IsNot Nothing AndAlso Kulturen.Keys.Contains(jem.Kultur.Id.Value) Then

                Dim dic As UpdateKultur = Kulturen(jem.Kultur.Id.Value)
                jem.Kultur = GetKultur(dic.Id)
                Loeschliste.AddRange(jem.Speichern(False))

            End If
        Next

        For Each jem In Data.Grunddaten.KulturJahresErtrag.ErtragsListe.Values

            If jem.Kultur IsNot Nothing AndAlso Kulturen.Keys.Contains(jem.Kultur.Id.Value) Then

                Dim dic As UpdateKultur = Kulturen(jem.Kultur.Id.Value)
                jem.Kultur = GetKultur(dic.Id)
                Loeschliste.AddRange(jem.Speichern(False))

            End If
        Next

        For Each satz In Data.Grunddaten.SatzDaten.SatzListe.Values

            If satz.Kultur Is Nothing Then

                ' A planting record without a crop inherits the field's main crop. Fields skipped above
                ' may still hold an obsolete one, so it is mapped to its replacement here.
                satz.Kultur = If(satz.Schlag.Hauptkultur IsNot Nothing AndAlso Kulturen.ContainsKey(satz.Schlag.Hauptkultur.Id.Value), GetKultur(Kulturen(satz.Schlag.Hauptkultur.Id.Value).Id), satz.Schlag.Hauptkultur)
                ' The record is saved and skipped, so the lookup below never reaches a Nothing
                ' Kultur.
                Loeschliste.AddRange(satz.Speichern(False))
                Continue For

            End If

            If Kulturen.Keys.Contains(satz.Kultur.Id.Value) Then

                Dim dic As UpdateKultur = Kulturen(satz.Kultur.Id.Value)
                satz.Kultur = GetKultur(dic.Id)
                Loeschliste.AddRange(satz.Speichern(False))

            End If

        Next

        For Each bu In Data.Buchungen.Sammelbuchungen.SammelbuchungsListe.Values
            ' Only harvest bookings are scanned. Details that are not ErDetail, or have no Mittel
            ' Id, drop out through the null-conditional check.
            If bu.Bereich <> BuchungsBereich.Ernte Then Continue For
            For Each detail In bu.Details
                Dim d As ErDetail = TryCast(detail, ErDetail)
                If d?.Mittel?.Id IsNot Nothing Then
                    If Kulturen.Keys.Contains(d.Mittel.Id.Value) Then

                        Dim dic As UpdateKultur = Kulturen(d.Mittel.Id.Value)
                        d.Mittel = GetKultur(dic.Id)
                        Loeschliste.AddRange(d.Speichern(False))

                    End If
                End If
            Next

        Next

        ' Collects each distinct successor crop, so it can be saved once more after all obsolete
        ' entries pointing to it have been applied.
        Dim Dics As New List(Of Kultur)
        For Each kName In Kulturen

            Dim kOld As Kultur = Data.Grunddaten.Kulturen(kName.Key)

            ' Skips a mapping whose obsolete crop is not loaded; its references above were still
            ' remapped.
            If kOld Is Nothing Then Continue For

            Dim k As Kultur = Data.Grunddaten.Kulturen(kName.Value.Id)
            If k Is Nothing Then Continue For

            If Not Dics.Contains(k) Then
                Dics.Add(k)
            End If

            ' A successor becomes undeleted if any of its obsolete crops was still active. Nothing
            ' here marks a successor as deleted, so an active one stays active.
            If kOld.geloescht = False Then
                k.geloescht = False
            End If
            k.Name = kName.Value.Name
            k.HatErnterest = kName.Value.Ernterest
            k.AntragsCode = kName.Value.AntragsCode
            ' A successor takes the recorded colour only while it still has the default colour and
            ' a colour was recorded. After one entry sets it, later entries for the same successor
            ' leave it alone.
            If k.FarbValue = "#FFDAA520" AndAlso kName.Value.FarbWert <> "" Then k.FarbValue = kName.Value.FarbWert
            Loeschliste.AddRange(k.Speichern(False))

            ' Removes the obsolete crop from the in-memory list only; its database row is removed
            ' by the DELETE queries built below.
            Data.Grunddaten.Kulturen.KulturListe.Remove(kOld.Id.Value)

        Next

        ' Saves each successor again, so its state after every merge step comes last in the batch.
        For Each d In Dics
            Loeschliste.AddRange(d.Speichern(False))
        Next

        Dim deleteListe As New List(Of Query)

        Dim dbArt As DatenbankArt = Data.Grunddaten.Kulturen.Tabelle.DatenbankArt
        For Each Kult In Kulturen
            ' Access needs the Guid literal wrapped in braces; other database types get the plain
            ' Guid string. One DELETE is built per mapping key, whether or not that crop was
            ' loaded.
            deleteListe.Add(New Query(String.Format("DELETE FROM kultur WHERE Id = '{0}'", If(Data.Grunddaten.Kulturen.Tabelle.DatenbankArt = DatenbankArt.Access, "{" &
                  Kult.Key.ToString & "}", Kult.Key)), Data.Grunddaten.Kulturen.Tabelle.DatenbankArt))
        Next

        ' Appending the deletes last keeps them after every update in the single Data.Query run.
        Loeschliste.AddRange(deleteListe)
        Data.Query(Loeschliste)
    End Sub

    ''' <summary>
    ''' Resolves a successor through the crop collection's indexer; the result is assigned wherever
    ''' a crop reference is replaced.
    ''' </summary>
    Private Function GetKultur(Id As Guid) As Kultur
        Return Data.Grunddaten.Kulturen(Id)
    End Function

    ''' <summary>
    ''' Sets WinterKultur on every crop whose AltId appears in the fixed list and queues its save.
    ''' The flag is only ever set to True here, never cleared.
    ''' </summary>
    Private Sub WinterKulturen()

        Dim WinterKulIds As New List(Of Integer) From {3,
                                                       4, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 31, 220, 221, 250, 251, 256, 257, 260, 261, 262, 277, 278}
        Dim loeschliste As New List(Of Query)

        For Each k In Data.Grunddaten.Kulturen.KulturListe.Values
            ' Matching goes by AltId, not by the Guid keys used in the crop merge.
            If WinterKulIds.Contains(k.AltId) Then
                k.WinterKultur = True
                loeschliste.AddRange(k.Speichern(False))

            End If
        Next
        Data.Query(loeschliste)

    End Sub

    Private Sub SilphieDauerkultur()

        ' Looks for the crop by AltId 363 first and falls back to a case-insensitive name search.
        ' If several names match, the first in list order is used.
        Dim silphie As Kultur = Data.Grunddaten.Kulturen.KulturListe.Values.FirstOrDefault(Function(k) k.AltId = 363)
        If silphie Is Nothing Then
            silphie = Data.Grunddaten.Kulturen.KulturListe.Values.FirstOrDefault(Function(k) k.Name.ToLower.Contains("silphi"))
        End If
        If silphie IsNot Nothing Then
            silphie.Dauerkultur = True
            ' Called without the False argument used elsewhere, and its result is not collected
            ' into a batch.
            silphie.Speichern()
        End If

    End Sub

    Private Sub WeidehaltungVorhanden()
        ' Counts collective bookings in the pasture area. Any count above zero switches the
        ' setting on and saves it; a count of zero leaves the existing setting unchanged.
        Dim c As Integer = Data.Buchungen.Sammelbuchungen.SammelbuchungsListe.Values.Where(Function(s) s.Bereich = BuchungsBereich.Weide).Count
        If c > 0 Then
            Data.AktuelleSettings.WeideHaltung = True
            Data.AktuelleSettings.Speichern()
        End If
    End Sub

End Class
