Namespace ExportExcel
    ''' <summary>
    ''' Planting report for the quality-assurance register: the plantings of the current farm and
    ''' year (all, or those planted or changed within the last week), shown in fwpSymedex and
    ''' written as the SymedexAnbau spreadsheet.
    ''' </summary>
    Public Class SymeDexMelden
        Inherits ViewModelMaster

        Public Class MeldeDetail
            Public Property QS As Integer
            Public Property Parzelle As String
            Public Property Satznummer As String
            Public Property Kultur As String
            Public Property Sorte As String
            Public Property Pflanzdatum As Date?
            Public Property Fläche As Double
            Public Property Pflanzen_ha As Integer?
            Public Property Pflanzen As Integer?
            Public Property Topf As String
            Public Property Verfrüht As Boolean
            Public Property Gelöscht As Boolean
            Public Property Längengrad As String = ""
            Public Property Breitengrad As String = ""
        End Class

        ''' <summary>True reports every planting of the year, False only those of the last seven days.</summary>
        Public Property AllesMelden As Boolean
        Public Property MeldungsView As New List(Of MeldeDetail)

        Public Sub Wochenmeldung()
            MeldungsView.Clear()
            Dim Sätze = DModell.Grunddaten.SatzDaten.SatzListe.Values.Where(Function(S) S.Schlag IsNot Nothing AndAlso S.Schlag.Betrieb Is DModell.AktuellerBetrieb AndAlso S.Schlag.Erntejahr = DModell.AktuellesJahr)
            For Each S In Sätze
                If Not AllesMelden AndAlso If(S.Version, Date.MinValue) < Now.AddDays(-7) Then Continue For
                Dim D As New MeldeDetail With {.QS = S.QSNummer, .Parzelle = S.Schlag.Name, .Satznummer = S.SatzCode, .Kultur = S.Kultur?.Name,
                    .Sorte = S.Sorte?.Name, .Pflanzdatum = S.BestellBeginn, .Fläche = S.Flaeche, .Pflanzen_ha = S.PflHa, .Pflanzen = S.Baumzahl,
                    .Topf = S.PflanzgutTyp?.Name, .Verfrüht = S.IstVerfrueht, .Gelöscht = S.geloescht}
                If S.GeoDaten IsNot Nothing AndAlso Not String.IsNullOrEmpty(S.GeoDaten.GData) Then
                    D.Längengrad = S.GeoDaten.CenterPoint.X.ToString
                    D.Breitengrad = S.GeoDaten.CenterPoint.Y.ToString
                End If
                MeldungsView.Add(D)
            Next
        End Sub

        ''' <summary>Shows the week's report; "Melden" writes it as the spreadsheet.</summary>
        Public Sub ShowSymedex()
            Wochenmeldung()
            Dim F As New fwpSymedex With {.DataContext = Me}
            If F.ShowDialog() Then
                Dim Ausgabe As New ExportToExcel
                Ausgabe.Exportieren(ExportModus.SymedexAnbau)
            End If
        End Sub
    End Class
End Namespace
