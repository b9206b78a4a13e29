Imports Datenmodel
Imports UglyToad.PdfPig

''' <summary>
''' Records the tests share, and the reading back of a written PDF.
''' </summary>
Friend Module PdfLesen

    ''' <summary>
    ''' The shared data model without its catalogs (Stammdaten would read Excel\Gülle2020.csv).
    ''' </summary>
    Friend ReadOnly Property DModell As Daten
        Get
            Return Daten.Instance
        End Get
    End Property

    Friend Function NeuerBetrieb(name As String) As GrundDaten.Betriebe.Betrieb
        Dim b As New GrundDaten.Betriebe.Betrieb(DModell.Grunddaten.Betriebe)
        b.Kontakt = New GrundDaten.Kontakte.Kontakt(DModell.Grunddaten.Kontakte) With {
            .Name = name, .Vorname = "Anna", .Strasse = "Feldweg 3", .PLZ = "79100", .Ort = "Freiburg"}
        b.BLand = 8
        b.Ortsnummer = "1234"
        b.LfdNr = "77"
        Return b
    End Function

    ''' <summary>
    ''' A unit of the program's catalog, e.g. 21 = "m³", 2 = "kg".
    ''' </summary>
    Friend Function Einheit(id As Integer) As Stammdaten.Einheiten.Einheit
        Return New Stammdaten.Einheiten().GetElement(id)
    End Function

    ''' <summary>
    ''' The list of manure movements the account sheet reads, emptied.
    ''' </summary>
    Friend Function LeereBewegungsListe() As ObservableDictionary(Of Guid, Betriebsmittel.ZuAbgaengeMengen.ZuAbgangMenge)
        If DModell.Betriebsmittel.ZuAbGaenge Is Nothing Then DModell.Betriebsmittel.ZuAbGaenge = New Betriebsmittel.ZuAbgaengeMengen(DModell)
        DModell.Betriebsmittel.ZuAbGaenge.BewegungsListe.Clear()
        Return DModell.Betriebsmittel.ZuAbGaenge.BewegungsListe
    End Function

    ''' <summary>
    ''' The pages' words, joined by blanks, one string per page. The file is deleted after reading.
    ''' </summary>
    Friend Function Seiten(pfad As String) As List(Of String)
        Assert.True(IO.File.Exists(pfad), "no PDF at " & pfad)
        Try
            Using doc = PdfDocument.Open(pfad)
                Return doc.GetPages().Select(Function(p) String.Join(" ", p.GetWords().Select(Function(w) w.Text))).ToList()
            End Using
        Finally
            IO.File.Delete(pfad)
        End Try
    End Function

End Module
