Imports Datenmodel.GrundDaten

Namespace Duengebedarf
    ''' <summary>
    ''' Fertiliser need by the Rheinland-Pfalz model. The program holds no rule set for this state,
    ''' so every field gets a result whose detail says that it cannot be calculated.
    ''' </summary>
    Public Class BedarfRLP
        Inherits DuengebedarfMaster

        Public Overrides ReadOnly Property DateiPfad As String
            Get
                Return ""
            End Get
        End Property

        Public Overrides Sub EinzelRechnung(value As Schlaege.Schlag, Optional Satz As Saetze.Satz = Nothing)
            Rechnen(value, Satz)
            MyBase.EinzelRechnung(value, Satz)
        End Sub

        Protected Friend Overrides Sub Rechnen(Schlag As Schlaege.Schlag, Optional Satz As Saetze.Satz = Nothing)
            Dim Erg As New BerechnungErgebnis(Ergebnis, Schlag) With {.Datum = Now, .Modell = DuengungsModelle.RLP, .RoteZone = Schlag.Nitratgebiet, .Satz = Satz}
            Erg.Details.Add(New BerechnungErgebnis.Detailwert(Erg) With {.DetailTyp = BerechnungErgebnis.Detailwert.DetailTypen.Fehler,
                            .Kategorie = BerechnungErgebnis.Detailwert.Kategorien.Systemfehler,
                            .Info = "Das Modell Rheinland-Pfalz kann nicht berechnet werden"})
            Ergebnis.Ergebnisse.Add(Erg)
        End Sub
    End Class
End Namespace
