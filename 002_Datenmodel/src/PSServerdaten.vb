' Loads the plant protection product catalogue from the PSMittel MySQL schema as soon as an
' instance is built. ReadDatenstand reads one settings value as the data date. ReadMittlelListe
' first indexes manufacturers by Id, then reads every product, files its name into one of four
' sorted category lists and attaches manufacturer name and country. A last pass links variant
' products to their base product through the first nine characters of their number.
Imports Datenmodel.Datenbank

Public Class PSServerdaten
    ''' <summary>
    ''' Declared without a type, so calls on it and on the query results are resolved at run time.
    ''' </summary>
    Private DModell = Datenmodel.Daten.Instance()
    Public Property DatenStand As Date
    Public Class HerstellerInfo
        Public Property Name As String
        Public Property LandKurz As String
    End Class
    Public Property ServerMittelListe As New ObjectModel.ObservableCollection(Of PSMittelServer)
    Public PSMArchivListe As New List(Of String)
    Public ZugelassenePSMListe As New List(Of String)
    Public ZusatzstoffListe As New List(Of String)
    Public StaerkungsmittelListe As New List(Of String)

    Sub New()
        ReadDatenstand()
        ReadMittlelListe()
    End Sub

    Public Sub ReadDatenstand()
        Dim sql As String = "SELECT Wert FROM PSMittel.settings where Id='aaaaaaaa-aaaa-aaaa-0041-000000001028'"

        Dim Ergebnis As Object = DModell.Query(New Datenbank.Query(sql, DatenbankArt.Mysql))
        If Ergebnis IsNot Nothing Then
            ' Takes the first cell of the first row; when the query returns Nothing, DatenStand
            ' keeps its default.
            DatenStand = CDate(Ergebnis.Rows(0)(0))
        End If

    End Sub

    Public Sub ReadMittlelListe()
        PSMArchivListe.Clear()
        ZugelassenePSMListe.Clear()
        ZusatzstoffListe.Clear()
        StaerkungsmittelListe.Clear()

        Dim referenzDict As New Dictionary(Of String, PSMittelServer)
        ' Manufacturers are cached by Id so each product row resolves its manufacturer with a
        ' single lookup.
        Dim herstellerListe As New Dictionary(Of Guid, HerstellerInfo)
        Dim sql As String = "SELECT Id, Name, LandKurz FROM PSMittel.kontakt"
        Dim Ergebnis As Object = DModell.Query(New Datenbank.Query(sql, DatenbankArt.Mysql))
        If Ergebnis IsNot Nothing Then
            For Each zeile In Ergebnis.Rows
                Dim h As New HerstellerInfo
                If Not IsDBNull(zeile(1)) Then h.Name = zeile(1)
                If Not IsDBNull(zeile(2)) Then h.LandKurz = zeile(2)
                herstellerListe.Add(Guid.Parse(zeile(0)), h)
            Next
        End If

        sql = "SELECT Id, Name, PSNummer, PSMEndeStatus, Zulassungsende, Wirkbereichswert, Hersteller FROM PSMittel.psmittel"
        Ergebnis = DModell.Query(New Datenbank.Query(sql, DatenbankArt.Mysql))
        If Ergebnis IsNot Nothing Then
            For Each zeile In Ergebnis.Rows
                Dim p As New PSMittelServer
                p.Id = Guid.Parse(zeile(0))
                p.Name = zeile(1)
                p.PSNummer = zeile(2)
                ' Only nine-character numbers ending in "-00", such as "006895-00", are registered
                ' as base products.
                If p.PSNummer.Length = 9 AndAlso p.PSNummer.EndsWith("-00") Then
                    referenzDict(p.PSNummer) = p
                End If
                If Not IsDBNull(zeile(3)) Then p.PSMEndeStatus = zeile(3)
                p.Wirkbereichswert = zeile(5)
                ' 1024 files the name as a strengthening agent and 4096 as an additive; any other
                ' value goes to the approved list when PSMEndeStatus is empty, otherwise to the
                ' archive.
                If p.Wirkbereichswert = 1024 Then
                    If Not StaerkungsmittelListe.Contains(p.Name) Then
                        StaerkungsmittelListe.Add(p.Name)
                    End If
                ElseIf p.Wirkbereichswert = 4096 Then
                    If Not ZusatzstoffListe.Contains(p.Name) Then
                        ZusatzstoffListe.Add(p.Name)
                    End If
                Else
                    If Not p.PSMEndeStatus.HasValue Then
                        If Not ZugelassenePSMListe.Contains(p.Name) Then
                            ZugelassenePSMListe.Add(p.Name)
                        End If
                    Else
                        If Not PSMArchivListe.Contains(p.Name) Then
                            PSMArchivListe.Add(p.Name)
                        End If
                    End If
                End If
                If Not IsDBNull(zeile(4)) Then p.Zulassungsende = CDate(zeile(4))
                If Not IsDBNull(zeile(6)) Then
                    Dim hid = Guid.Parse(zeile(6))
                    ' A manufacturer Id missing from the cache leaves Hersteller and Land empty.
                    If herstellerListe.ContainsKey(hid) Then
                        p.Hersteller = herstellerListe(hid).Name
                        p.Land = herstellerListe(hid).LandKurz
                    End If

                End If

                ' Every product row is kept here, whatever list its name went into; name lists
                ' skip duplicates only within each list.
                ServerMittelListe.Add(p)
            Next
        End If

        For Each m In ServerMittelListe
            ' A number longer than nine characters whose first nine are "006895-00" gets the
            ' product with that base number as ReferenzMittel.
            If m.PSNummer.Length > 9 Then
                Dim nummer = m.PSNummer.Substring(0, 9)
                If referenzDict.ContainsKey(nummer) Then
                    m.ReferenzMittel = referenzDict(nummer)
                End If
            End If
        Next
        ZugelassenePSMListe.Sort()
        PSMArchivListe.Sort()
        ZusatzstoffListe.Sort()
        StaerkungsmittelListe.Sort()


    End Sub

End Class
