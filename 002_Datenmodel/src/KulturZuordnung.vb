' Registers plant-protection culture assignments, each linking a PSKultur to a PsIndikation. From
' them it builds the Betriebsmittel lookup tables that map a culture code to products usable or
' excluded for it. When an element is created, it is attached to its indication's KulturListe.
' addToMap then picks the seed-dressing, general or exclusion table and files the indication's
' product there, together with the products referring to it. KulturAusschluesse runs the same flow
' on a second table whose elements are all exclusions.
Imports Datenmodel.Datenbank
Imports Datenmodel.Stuff.KeyFunktionen

Public Class KulturZuOrdnungen
    Inherits DatenMaster
    Public Property ZuordnungsListe As New ObservableDictionary(Of Guid, KulturZuOrdnung)


    Public Sub New(Datenmodel As Daten)
        MyBase.New(Datenmodel)
        Variablenname = "ZuordnungsListe"
        MyType = GetType(KulturZuOrdnung)
        _datenArt = UUIDArt.KulturZO

        Tabelle = New Datenbank.Tabelle(Me, "KulturZO", "",
                                        New Dictionary(Of String, Spalte) From {
                                            {"Id", New Spalte("", DatenArt.UUID, UUIDArt.KulturZO)},
                                            {"PSKultur", New Spalte("KulturCode", DatenArt.VARCHAR(8), UUIDArt.Stammdaten)},
                                            {"Ausschluss", New Spalte("", DatenArt.BOOL)},
                                            {"Indikation", New Spalte("IndNr", DatenArt.UUID, UUIDArt.PSIndikation, "Id")}
                                        })
    End Sub

    Public Overrides Function addToMap(o2 As Object) As Object
        Dim KZO = CType(o2, KulturZuOrdnung)

        Dim ListeMittel = Datenmodel.Betriebsmittel

        ' The Beize flag, or any of the timing codes BL, VL and VS, selects
        ' kulturCodeToBeizmittel. When a timing code is present, any listed culture whose
        ' PSKultur.Id starts with "NNN" forces the general table instead. The result depends on
        ' which assignments of the indication are already in KulturListe.
        Dim beizeFlag = KZO.Indikation.Beize

        If KZO.Indikation.ZeitpunktCODEs.Contains("BL") OrElse KZO.Indikation.ZeitpunktCODEs.Contains("VL") OrElse KZO.Indikation.ZeitpunktCODEs.Contains("VS") Then
            beizeFlag = True
            For Each k In KZO.Indikation.KulturListe
                If k.PSKultur.Id.StartsWith("NNN") Then
                    beizeFlag = False
                End If
            Next
        End If

        Dim tb As Dictionary(Of String, Dictionary(Of Guid, Betriebsmittel.PsMittel))
        If beizeFlag Then
            tb = ListeMittel.kulturCodeToBeizmittel
        Else
            tb = ListeMittel.kulturCodeToPflanzenschutzmittel
        End If


        ' An exclusion overrides both tables and also records the culture on the indication's
        ' lazily created AusschlussListe.
        If KZO.Ausschluss Then
            If KZO.Indikation.AusschlussListe Is Nothing Then
                KZO.Indikation.AusschlussListe = New List(Of Stammdaten.PSKulturen.PSKultur)
            End If

            If KZO.PSKultur IsNot Nothing Then KZO.Indikation.AusschlussListe.Add(KZO.PSKultur)

            tb = ListeMittel.kulturCodeToAusschluss
        End If

        ' Without a culture nothing is indexed and the base addToMap is skipped.
        If KZO.PSKultur Is Nothing Then
            Return KZO
        End If

        ' Each culture code gets its own inner dictionary keyed by product Id, so repeated
        ' assignments never file a product twice.
        If tb.ContainsKey(KZO.PSKultur.Id) = False Then
            tb(KZO.PSKultur.Id) = New Dictionary(Of Guid, Datenmodel.Betriebsmittel.PsMittel)
        End If

        Try
            ' Indexing needs the indication in IndikationsListe and its product in PSListe. If the
            ' indication is missing, its product is Nothing, or the product is not in PSListe, the
            ' method returns Nothing without base registration.
            If ListeMittel.PSIndikationen.IndikationsListe.ContainsKey(KZO.Indikation.Id) Then
                If ListeMittel.PSIndikationen.IndikationsListe(KZO.Indikation.Id).PSmittel IsNot Nothing Then
                    If ListeMittel.Pflanzenschutzmittel.PSListe.ContainsKey(ListeMittel.PSIndikationen.IndikationsListe(KZO.Indikation.Id).PSmittel.Id) Then


                        Dim mittel = ListeMittel.Pflanzenschutzmittel.PSListe(ListeMittel.PSIndikationen.IndikationsListe(KZO.Indikation.Id).PSmittel.Id)

                        If tb(KZO.PSKultur.Id).ContainsKey(mittel.Id) = False Then
                            tb(KZO.PSKultur.Id)(mittel.Id) = mittel

                            ' wenn das PSmittel ist ein Referenzmittel - alte oder neue Zulassung
                            For Each ps In ListeMittel.Pflanzenschutzmittel.PSListe.Values

                                ' Adds every other product whose ReferenzMittel is this one,
                                ' leaving out products that refer to themselves. The scan runs
                                ' only when the product is first filed under this culture.
                                If Not ps.Id = ps.ReferenzMittelId AndAlso (ps.ReferenzMittel Is mittel) Then

                                    ' schauen ob es schon in der Liste ist.
                                    If Not tb(KZO.PSKultur.Id).ContainsKey(ps.Id) Then
                                        tb(KZO.PSKultur.Id)(ps.Id) = ps
                                    End If
                                End If
                            Next
                        End If

                        ' Base registration happens whenever the product is found, even if it was
                        ' already filed.
                        Return MyBase.addToMap(KZO)
                    End If
                Else
                    Debug.WriteLine($"Indikation: {KZO.Indikation.Id} {KZO.Indikation.ZulassungNr}")
                End If
            Else
                Print.Fehler($"KulturZuOrdnung -> kein PSMittel zu dieser Zuordnung vorhanden {KZO.Indikation.Id.ToString}")
            End If
        Catch ex As Exception
            ' On any exception the element is logged and returned without base registration.
            Print.Fehler($"Try Cacht: KulturZuOrdnung -> kein PSMittel zu dieser Zuordnung vorhanden {KZO.Indikation.Id.ToString}")
            Return KZO
        End Try

        Return Nothing
    End Function


    Protected Overrides Function ElementIsCreated(o2 As Object, row As DataRow) As Object
        Dim kzo As KulturZuOrdnung = CType(o2, KulturZuOrdnung)

        If kzo.Indikation IsNot Nothing Then
            ' Adds the element only when no entry with the same Id is already in KulturListe, so
            ' loading a row twice leaves one entry.
            If kzo.Indikation.KulturListe.FirstOrDefault(Function(k) k IsNot Nothing AndAlso k.Id.HasValue AndAlso k.Id = kzo.Id) Is Nothing Then
                kzo.Indikation.KulturListe.Add(kzo)
            End If

        Else
            Return Nothing

        End If

        Return kzo
    End Function

    ''' <summary>
    ''' Reads a second table into the same structure and flags every element it creates as
    ''' Ausschluss, so addToMap files it under kulturCodeToAusschluss.
    ''' </summary>
    Friend Class KulturAusschluesse
        Inherits KulturZuOrdnungen
        Public Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)
            Tabelle.AccessName = "tblPSKulturIndiAus"
        End Sub

        Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object
            o.Ausschluss = True
            Return MyBase.ElementIsCreated(o, row)
        End Function
    End Class

    ''' <summary>
    ''' One culture-to-indication link; Ausschluss marks it as an exclusion rather than an approval.
    ''' </summary>
    Public Class KulturZuOrdnung
        Inherits DatenElemetMaster
        Public Sub New(P As DatenMaster)
            parent = P
        End Sub
        Public Property PSKultur As Stammdaten.PSKulturen.PSKultur
        Public Property Indikation As Betriebsmittel.PsIndikation
        Public Property Ausschluss As Boolean
    End Class
End Class
