Imports Datenmodel
Imports UglyToad.PdfPig

''' <summary>
''' Records the tests share, and the reading back of a written PDF.
''' </summary>
Friend Module PdfLesen

    Friend ReadOnly Property DModell As Daten
        Get
            Return Daten.createInstance(False)
        End Get
    End Property

    ''' <summary>
    ''' The settings of this user and machine, as the data model finds them once its list holds them.
    ''' </summary>
    Friend Function Einstellungen() As GrundDaten.UserSettings.UserSetting
        If Not DModell.HasAktuelleSettings Then
            DModell.Grunddaten.UserSettings = New GrundDaten.UserSettings(DModell)
            Dim s As New GrundDaten.UserSettings.UserSetting(DModell.Grunddaten.UserSettings) With {
                .Id = Guid.NewGuid, .Zuordnungen = Environment.UserName & ":" & Environment.MachineName}
            DModell.Grunddaten.UserSettings.SettingsListe.Add(s.Id.Value, s)
        End If
        Return DModell.AktuelleSettings
    End Function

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
    ''' A crop of a crop group of the category key given ("A" arable, "G" vegetables, "O" fruit).
    ''' </summary>
    Friend Function NeueKultur(name As String, kategorie As String) As GrundDaten.Kulturen.Kultur
        Dim gruppe As New GrundDaten.KulturGruppen.KulturGruppe(Nothing) With {
            .Id = Guid.NewGuid, .Name = name, .PSCode = "PS" & name.Substring(0, 2),
            .KulturKategorie = New Stammdaten.KulturKategorien.KulturKategorie(1, kategorie, kategorie)}
        Return New GrundDaten.Kulturen.Kultur(Nothing) With {.Id = Guid.NewGuid, .Name = name, .Kulturgruppe = gruppe}
    End Function

    ''' <summary>
    ''' A field of the farm in the main use (NutzNummer 0), listed in the data model's field list.
    ''' </summary>
    Friend Function NeuerSchlag(betrieb As GrundDaten.Betriebe.Betrieb, name As String, jahr As Integer, flaeche As Double, kultur As GrundDaten.Kulturen.Kultur) As GrundDaten.Schlaege.Schlag
        Einstellungen()
        If DModell.Grunddaten.Schlaege Is Nothing Then DModell.Grunddaten.Schlaege = New GrundDaten.Schlaege(DModell)
        Dim s As New GrundDaten.Schlaege.Schlag(DModell.Grunddaten.Schlaege) With {
            .Id = Guid.NewGuid, .Betrieb = betrieb, .Name = name, .SchlagNr = 7, .Erntejahr = jahr, .Flaeche = flaeche, .Hauptkultur = kultur}
        DModell.Grunddaten.Schlaege.SchlagListe.Add(s.Id.Value, s)
        Return s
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
