' Writes one employee's bookings into a worksheet that is passed in late-bound, so its range calls
' are resolved at run time. The constructor takes the employee from the model and selects that
' employee's visible collective bookings, sorted by first date. The scope decides which bookings
' count: calendar year, the harvest year of the first assignment's field, or a date range. It then
' writes the name to B3 and one row per booking.
Imports Datenmodel
Imports ImExport.Global_Variablen

Namespace ExportExcel
Public Class Mitarbeiter

    Inherits ViewModelMaster

    Sub New(ByVal xWS As Object, ByVal Modell As Global.ImExport.ZeitModell)

        Dim Mit As Datenmodel.GrundDaten.Mitarbeitende.Mitarbeiter = Modell.Element

        Dim subSet As IEnumerable(Of Datenmodel.Buchen.Sammelbuchung)
        If Modell.Umfang = ExportUmfang.Kalenderjahr Then
            subSet = From B In DModell.Buchungen.Sammelbuchungen.SammelbuchungsListe.Values
                     Where B.Anzeigen AndAlso B.FirstDate.Year = DModell.AktuellesJahr AndAlso (B.Mitarbeiter Is Mit)
                     Order By B.FirstDate
        ElseIf Modell.Umfang = ExportUmfang.Erntejahr Then
            ' AndAlso short-circuits, so bookings without assignments are skipped before
            ' Zuordnungen(0) could fail.
            subSet = From B In DModell.Buchungen.Sammelbuchungen.SammelbuchungsListe.Values
                     Where B.Anzeigen AndAlso B.Zuordnungen.Count > 0 AndAlso B.Zuordnungen(0).Schlag.Erntejahr = DModell.AktuellesJahr AndAlso (B.Mitarbeiter Is Mit)
                     Order By B.FirstDate
        Else
            ' Comparing only the date part makes both bounds inclusive regardless of time of day.
            subSet = From B In DModell.Buchungen.Sammelbuchungen.SammelbuchungsListe.Values
                     Where B.Anzeigen AndAlso B.FirstDate.Date >= Modell.Von AndAlso B.FirstDate.Date <= Modell.Bis AndAlso (B.Mitarbeiter Is Mit)
                     Order By B.FirstDate
        End If

        'Masterdaten
        xWS.range("B3").Value = Mit.Name

        'Buchungsdaten
        Dim Ind As Integer = 4
        For Each b As Buchen.Sammelbuchung In subSet
            ' The row is incremented before writing, so the first booking lands in row 5.
            Ind += 1
            xWS.range("B" & Ind).Value = b.FirstDate
            If b.Taetigkeit IsNot Nothing Then xWS.range("C" & Ind).Value = b.Taetigkeit.Name

            Dim flaeche As Double = 0.0
            For Each bz As Buchen.BuchungsZuordnung In b.Zuordnungen
                If bz.Anzeigen Then
                    ' With Dauer 2 and visible areas of 1.5 and 0.5, the total is 4.0; hidden
                    ' assignments add nothing.
                    flaeche += (b.Dauer * bz.Einsatzflaeche)
                End If
            Next

            xWS.range("F" & Ind).Value = flaeche

        Next

    End Sub

End Class
End Namespace
