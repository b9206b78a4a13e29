' Resolves an imported worker record to an employee in the master data, first by an id parsed from
' MaId, then by matching surname and first name; Erkannt reports whether either succeeded.
Namespace ISOXML.Lesen
    Public Class WKRinfo : Inherits InfoMaster
        Public Property Vorname As String
        Public Property MaId As String
        Public Property Mitarbeiter As Datenmodel.GrundDaten.Mitarbeitende.Mitarbeiter

        Public Overrides Sub OnErkennen()
            ' If the id parses but no employee has it, the name comparison below still runs.
            Dim MId = Datenmodel.Stuff.KeyFunktionen.GetUUIDfrom32String(Me.MaId)
            If MId.HasValue Then
                If DModell.Grunddaten.Mitarbeiter.MitarbeiterListe.ContainsKey(MId.Value) Then
                    Me.Mitarbeiter = DModell.Grunddaten.Mitarbeiter.MitarbeiterListe.Item(MId.Value)
                    Exit Sub
                End If
            End If
            For Each MA In DModell.Grunddaten.Mitarbeiter.MitarbeiterListe.Values
                ' The first employee whose surname and first name both match exactly wins, in the
                ' list's enumeration order.
                If MA.Kontakt.Name = Me.Name AndAlso MA.Kontakt.Vorname = Me.Vorname Then
                    Me.Mitarbeiter = MA
                    Exit Sub
                End If
            Next
        End Sub

        Public Overrides Function Erkannt() As Boolean
            Return Mitarbeiter IsNot Nothing
        End Function

    End Class
End Namespace
