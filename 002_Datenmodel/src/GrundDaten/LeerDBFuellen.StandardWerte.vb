Imports Datenmodel.Prozesse
Imports Datenmodel.Stuff

Namespace GrundDaten
    Partial Public Class LeerDBFuellen

        ''' <summary>
        ''' Builds one standard crop from fixed values. When UpdateErtrag is set, it instead changes
        ''' only the yield of the crop already stored under that Id, and every other argument is
        ''' ignored.
        ''' </summary>
        Private Sub AddKultur(Id As String, Ertrag As Integer, Name As String, Bezug As String, KGruppe As String, BWcode As String, BWCodeNSV As String,
                              DoEH As Integer, PrEH As Integer, IstContainer As Boolean, IstZF As Boolean, IsStill As Boolean, IsFutter As Boolean, IsDauerK As Boolean, IsKohl As Boolean, IsWeide As Boolean, ACode As Integer,
                              BGTs As Double, BGrest As Double, N As Double, P As Double, K As Double, Mg As Double, Aus As Boolean, Winter As Boolean)

            ' Guid.Parse throws if Id is not a valid Guid. If no crop with that Id exists, nothing
            ' is updated.
            If UpdateErtrag Then
                Dim Kul As Kulturen.Kultur = GDaten.Kulturen.Item(Guid.Parse(Id))
                If Kul IsNot Nothing Then
                    Kul.Ertrag = Ertrag
                    ' The changed crop is saved at once through its own Speichern call with True,
                    ' True. New crops below instead have their save queries collected in Querys or
                    ' are added to the map.
                    Kul.Speichern(True, True, Nothing)
                End If
            Else
                ' The crop is created with GDaten.Kulturen as its owner. It joins that
                ' collection's map only through addToMap, when speichern is off.
                Dim Nk As New Kulturen.Kultur(GDaten.Kulturen)
                Nk.CreateNewId()
                ' AltId is the number obtained back from the fixed Guid. The list flags, the
                ' Valnonia mapping and the parent choice below all key on it, so it must be set
                ' before those lines.
                Nk.AltId = GetValueFromUUID(Guid.Parse(Id))
                Nk.Ertrag = Ertrag
                ' This overwrites the Id from CreateNewId, so the crop keeps the fixed Guid that
                ' was passed in.
                Nk.Id = Guid.Parse(Id)
                Nk.Name = Name
                Nk.Bezug = Bezug
                ' KGruppe is parsed as a Guid as well, so an invalid string throws here. The crop
                ' group is looked up in GDaten.KulturGruppen, not created.
                Nk.Kulturgruppe = GDaten.KulturGruppen.Item(Guid.Parse(KGruppe))
                Nk.BWCode = BWcode
                Nk.BWCodeNSV = BWCodeNSV
                ' DoEH and PrEH are integer keys resolved through the SDaten unit lists.
                Nk.DosierEH = SDaten.DosierEH.getEinheit(DoEH)
                Nk.PreisEH = SDaten.PreisEH.getEinheit(PrEH)
                Nk.IstContainer = IstContainer
                Nk.IstZF = IstZF
                Nk.IstStillLegung = IsStill
                Nk.Futterbau = IsFutter
                Nk.Dauerkultur = IsDauerK
                Nk.KohlGemuese = IsKohl
                Nk.Weide = IsWeide
                Nk.AntragsCode = ACode
                Nk.BiogasTSAbbau = BGTs
                Nk.BiogasGaerrest = BGrest
                Nk.NEntzug = N
                Nk.PEntzug = P
                Nk.KEntzug = K
                Nk.MgEntzug = Mg
                ' Aus puts the deleted flag on the standard crop from the start.
                Nk.geloescht = Aus
                Nk.Standard = True
                Nk.WinterKultur = Winter

                ' GetriedeIDListe and IDListe hold AltIds. Membership in either one turns the
                ' matching flag on.
                Nk.HatErnterest = GetriedeIDListe.Contains(Nk.AltId)
                Nk.MehrereBedarfswerte = IDListe.Contains(Nk.AltId)

                Nk.ValnoniaKultur = ValnoniaKult.GetValnoniaMapping(Nk.AltId)

                ' Crops with AltId 86, 367, 368 and 369 are given crop 366 as their parent.
                Select Case Nk.AltId
                    Case 86, 367, 368, 369
                        ' The parent is given as the Guid derived from 366. Whether that crop
                        ' exists is not checked here.
                        Nk.ParentKulturID = GetUUIDfromValue(UUIDArt.Kultur, 366, Nothing)
                End Select


                ' With speichern set, the crop is not put into the map and only its save queries
                ' are gathered in Querys. Otherwise it goes straight into the in-memory map and
                ' nothing is queued.
                If speichern = True Then
                    Querys.AddRange(Nk.Speichern(False, False, Nothing))
                Else
                    GDaten.Kulturen.addToMap(Nk)
                End If
            End If

        End Sub

        ''' <summary>
        ''' Creates the three fixed machine combinations.
        ''' </summary>
        Private Sub MaschinenKombi()

            ' Each combination sets exactly one of the three flags. The ids are 1, 2 and 4.
            AddMaschinenKombi(1, "[entfällt]", True, False, False)
            AddMaschinenKombi(2, "Dienstleister", False, True, False)
            AddMaschinenKombi(4, "Handarbeitsgänge", False, False, True)

        End Sub
        ''' <summary>
        ''' Follows the same create-then-queue-or-map pattern as the other Add methods. The fixed Id
        ''' from GetUUIDfromValue replaces the one CreateNewId produced.
        ''' </summary>
        Private Sub AddMaschinenKombi(Id As Integer, Name As String, Entf As Boolean, Dienst As Boolean, Hand As Boolean)

            Dim newM As New MaschinenKombinationen.MaschinenKombi(GDaten.MaschinenKombinationen)

            newM.CreateNewId()
            newM.Id = GetUUIDfromValue(UUIDArt.MaschinenKombi, Id, Nothing)
            newM.Name = Name
            newM.Entfaellt = Entf
            newM.Dienstleister = Dienst
            newM.Handarbeit = Hand

            If speichern = True Then
                Querys.AddRange(newM.Speichern(False, False, Nothing))
            Else

                GDaten.MaschinenKombinationen.addToMap(newM)
            End If
        End Sub
        ''' <summary>
        ''' Creates the fixed base records: one farm, two owners, two staff placeholders, two
        ''' terminals and one setting. Each gets a fixed Id and, depending on speichern, is queued
        ''' in Querys or added to its map.
        ''' </summary>
        Private Sub StandardWerte()
            Dim B1 As New Betriebe.Betrieb(GDaten.Betriebe)
            B1.CreateNewId()
            B1.Id = GetUUIDfromValue(UUIDArt.Betrieb, 1, Nothing)
            ' AddKontakt queues or maps the contact itself, so the contact is handled before the
            ' farm that refers to it.
            B1.Kontakt = AddKontakt(101, "Betriebsname", 2)
            ' The farm type is taken as element 0 of SDaten.BetriebsTyp.
            B1.BetriebsTyp = SDaten.BetriebsTyp.GetElement(0)

            If speichern = True Then
                Querys.AddRange(B1.Speichern(False, False, Nothing))
            Else
                GDaten.Betriebe.addToMap(B1)
            End If

            Dim E1 As New Eigentuemer.Eigner(GDaten.Eigentuemer)
            E1.CreateNewId()
            E1.Id = GetUUIDfromValue(UUIDArt.Eigner, 1, Nothing)
            ' Contact numbers 101 to 105 are each used once, so no two contacts share an Id. The
            ' farm and staff contacts get type 2, the owners type 3.
            E1.Kontakt = AddKontakt(103, "unbekannt", 3)
            If speichern = True Then
                Querys.AddRange(E1.Speichern(False, False, Nothing))
            Else
                GDaten.Eigentuemer.addToMap(E1)
            End If


            Dim E2 As New Eigentuemer.Eigner(GDaten.Eigentuemer)
            E2.CreateNewId()
            E2.Id = GetUUIDfromValue(UUIDArt.Eigner, 2, Nothing)
            ' The two owners differ only in Id and in their contact.
            E2.Kontakt = AddKontakt(102, "Eigenfläche", 3)
            If speichern = True Then
                Querys.AddRange(E2.Speichern(False, False, Nothing))
            Else
                GDaten.Eigentuemer.addToMap(E2)
            End If

            'Mitarbeiter
            Dim M1 As New Mitarbeitende.Mitarbeiter(GDaten.Mitarbeiter)
            M1.CreateNewId()
            M1.Id = GetUUIDfromValue(UUIDArt.Mitarbeiter, 1, Nothing)
            ' Both staff placeholders are created with the deleted flag set. Only 7777 is also
            ' marked universal.
            M1.geloescht = True
            M1.Kontakt = AddKontakt(104, "[entfällt]", 2)
            If speichern = True Then
                Querys.AddRange(M1.Speichern(False, False, Nothing))
            Else
                GDaten.Mitarbeiter.addToMap(M1)
            End If

            'CAT
            Dim M2 As New Mitarbeitende.Mitarbeiter(GDaten.Mitarbeiter)
            M2.CreateNewId()
            M2.Id = GetUUIDfromValue(UUIDArt.Mitarbeiter, 7777, Nothing)
            M2.geloescht = True
            M2.Universal = True
            M2.Kontakt = AddKontakt(105, "alle", 2)
            If speichern = True Then
                Querys.AddRange(M2.Speichern(False, False, Nothing))
            Else
                GDaten.Mitarbeiter.addToMap(M2)
            End If

            ' Name, device type and Kennung are set before the Id here, unlike the other records.
            ' The fixed Id is still assigned last, with 0 for the Keine terminal and 1 for the USB
            ' stick.
            Dim T1 As New Terminals.Terminal(GDaten.Terminal)
            T1.Name = "Keine Daten Schreiben"
            T1.GeraeteTyp = GeraeteTypen.Keine
            T1.Kennung = "keine"
            T1.CreateNewId()
            T1.Id = GetUUIDfromValue(UUIDArt.Terminal, 0, Nothing)
            If speichern = True Then
                Querys.AddRange(T1.Speichern(False, False, Nothing))
            Else
                GDaten.Terminal.addToMap(T1)
            End If

            Dim T1x As New Terminals.Terminal(GDaten.Terminal)
            T1x.Name = "Gerätestick"
            T1x.GeraeteTyp = GeraeteTypen.USBstick
            T1x.Kennung = "USBstick"
            T1x.CreateNewId()
            T1x.Id = GetUUIDfromValue(UUIDArt.Terminal, 1, Nothing)
            If speichern = True Then
                Querys.AddRange(T1x.Speichern(False, False, Nothing))
            Else
                GDaten.Terminal.addToMap(T1x)
            End If

            Dim Setting As New Settings.Setting(GDaten.Settings)
            Setting.CreateNewId()
            ' Setting 1 is the only setting created here.
            Setting.Id = GetUUIDfromValue(UUIDArt.Setting, 1, Nothing)
            ' Stores the current PostDatenUpdate.Version as setting 1.
            Setting.Wert = PostDatenUpdate.Version

            If speichern = True Then
                Querys.AddRange(Setting.Speichern(False, False, Nothing))
            Else
                GDaten.Settings.addToMap(Setting)
            End If
        End Sub

        ''' <summary>
        ''' Creates a contact whose fixed Id is derived from the given number. It is queued or
        ''' mapped like the other records and returned so the caller can link it to its owner
        ''' record.
        ''' </summary>
        Private Function AddKontakt(Id As Integer, Name As String, Art As Integer) As Kontakte.Kontakt
            Dim K As New Kontakte.Kontakt(GDaten.Kontakte)
            K.CreateNewId()
            K.Id = GetUUIDfromValue(UUIDArt.Kontakt, Id, Nothing)
            ' Only contact 101 is affected. With a positive BetriebsId outside the support config,
            ' the farm data is fetched instead, and Name is not set here.
            If Id = 101 AndAlso DModell.BetriebsId > 0 AndAlso DModell.IstSupportConfig = False Then
                GDaten.Kontakte.BetriebsdatenAbrufen(K)

            Else
                K.Name = Name
            End If
            ' KontaktType is set after the farm data fetch in both branches, so Art replaces any
            ' type that fetch may have set.
            K.KontaktType = Art
            If speichern = True Then
                Querys.AddRange(K.Speichern(False, False, Nothing))
            Else
                GDaten.Kontakte.addToMap(K)
            End If
            ' The contact is returned whether it was queued or mapped.
            Return K
        End Function


        ''' <summary>
        ''' Creates the kg packagings and the piece packagings, each with an Id derived from its
        ''' unit's Id and its amount. Three of the kg packagings are then linked to two crops.
        ''' </summary>
        Private Sub VerpackungenAnlegen()

            ' Every amount needs a different whole-number part, because ids are built from
            ' Floor(M).
            Dim Mengen As New List(Of Double) From {1, 5, 7.5, 10, 12.5, 15, 20, 150, 300}
            Dim K20 As Verpackungen.Verpackung
            Dim K300 As Verpackungen.Verpackung
            Dim K5 As Verpackungen.Verpackung

            ' The unit is looked up by its name. Every packaging Id in the first loop is built
            ' from this unit's Id.
            Dim KgExEH As Stammdaten.Einheiten.Einheit = DModell.Stammdaten.DosierEH.getEinheit("kg")

            For Each M In Mengen
                Dim nV As New Verpackungen.Verpackung(DModell.Grunddaten.Verpackungen)
                nV.CreateNewId()
                ' Id = unit id * 10000 + Floor(M). For a unit id of 3, 7.5 gives 30007 and 300
                ' gives 30300. Amounts must stay below 10000 so they do not reach the next unit's
                ' range.
                nV.Id = GetUUIDfromValue(UUIDArt.Verpackung, CInt(KgExEH.Id * 10000 + Math.Floor(M)), Nothing)
                nV.DosierEH = KgExEH
                ' Menge keeps the exact amount, such as 7.5, while the Id uses only its whole
                ' part.
                nV.Menge = M
                ' Amounts over 60, which here means 150 and 300, are named Großkiste.
                nV.Name = If(M > 60, "Großkiste", "Kiste")

                ' These three packagings are linked to crops below, so 5, 20 and 300 must stay in
                ' Mengen.
                If M = 5 Then K5 = nV
                If M = 20 Then K20 = nV
                If M = 300 Then K300 = nV

                If speichern = True Then
                    Querys.AddRange(nV.Speichern(False, False, Nothing))
                Else
                    DModell.Grunddaten.Verpackungen.addToMap(nV)
                End If
            Next

            ' The piece packagings 10, 12 and 15 repeat amounts from the kg list. They avoid Id
            ' clashes only while the two units have different Ids.
            Dim Mengen1 As New List(Of Double) From {6, 8, 9, 10, 11, 12, 15, 18}
            ' Looked up by name like the kg unit. Its Id sets the 10000 block for all piece
            ' packagings.
            Dim StueckEh As Stammdaten.Einheiten.Einheit = DModell.Stammdaten.DosierEH.getEinheit("Stk.")
            For Each M In Mengen1
                Dim nV As New Verpackungen.Verpackung(DModell.Grunddaten.Verpackungen)
                nV.CreateNewId()
                ' No Floor is applied here. The piece counts are whole numbers, so 12 with a unit
                ' id of 4 gives 40012.
                nV.Id = GetUUIDfromValue(UUIDArt.Verpackung, CInt(StueckEh.Id * 10000 + M), Nothing)
                nV.DosierEH = StueckEh
                nV.Menge = M
                ' All piece packagings take the name Kiste, whatever their size.
                nV.Name = "Kiste"


                If speichern = True Then
                    Querys.AddRange(nV.Speichern(False, False, Nothing))
                Else
                    DModell.Grunddaten.Verpackungen.addToMap(nV)
                End If
            Next

            ' Crops 401 and 67 are read from DModell.Grunddaten.Kulturen, so they must already be
            ' there when this runs.
            Dim Feldmist As Kulturen.Kultur = DModell.Grunddaten.Kulturen.Item(GetUUIDfromValue(UUIDArt.Kultur, 401, Nothing).Value)
            Dim Gruen As Kulturen.Kultur = DModell.Grunddaten.Kulturen.Item(GetUUIDfromValue(UUIDArt.Kultur, 67, Nothing).Value)

            ' Crop 401 gets the 300 and 20 packagings, and crop 67 gets the 5 packaging.
            Dim KV1 As New KulturVerpackungen.KulturVerpackung(DModell.Grunddaten.KulturVerpackungen)
            ' The link records get a fresh Id from CreateNewId only, not a fixed one.
            KV1.CreateNewId()
            KV1.Verpackung = K300
            KV1.Kultur = Feldmist

            Dim KV2 As New KulturVerpackungen.KulturVerpackung(DModell.Grunddaten.KulturVerpackungen)
            KV2.CreateNewId()
            KV2.Verpackung = K20
            KV2.Kultur = Feldmist

            Dim KV3 As New KulturVerpackungen.KulturVerpackung(DModell.Grunddaten.KulturVerpackungen)
            KV3.CreateNewId()
            KV3.Verpackung = K5
            KV3.Kultur = Gruen
            ' The three links are queued or mapped only after all of them are built. Each must
            ' refer to a packaging from the loop above.
            If speichern = True Then
                Querys.AddRange(KV1.Speichern(False, False, Nothing))
                Querys.AddRange(KV2.Speichern(False, False, Nothing))
                Querys.AddRange(KV3.Speichern(False, False, Nothing))

            Else
                DModell.Grunddaten.KulturVerpackungen.addToMap(KV1)
                DModell.Grunddaten.KulturVerpackungen.addToMap(KV2)
                DModell.Grunddaten.KulturVerpackungen.addToMap(KV3)

            End If

        End Sub

    End Class
End Namespace
