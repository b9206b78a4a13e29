Namespace Anbauplan
    ''' <summary>
    ''' Checks the crop plan of the year against the conditionality rules on arable land (GLÖZ):
    ''' the crop must change on at least a third of the arable area (GLÖZ 7), and at least 4 % of
    ''' it must lie fallow (GLÖZ 8). Shares refer to the first uses of the plan.
    ''' </summary>
    Public Class VmGLOEZ
        Inherits ViewModellMaster

        Public Property Parent As AnbauVW

        Public Property Ackerflaeche As Double
        Public Property FruchtwechselAnteil As Double
        Public Property BracheAnteil As Double

        Public ReadOnly Property FruchtwechselOK As Boolean
            Get
                Return Ackerflaeche = 0 OrElse FruchtwechselAnteil >= 33.0
            End Get
        End Property

        Public ReadOnly Property BracheOK As Boolean
            Get
                Return Ackerflaeche = 0 OrElse BracheAnteil >= 4.0
            End Get
        End Property

        ''' <summary>
        ''' Recomputes the shares after a change of the plan; the argument is not used.
        ''' </summary>
        Public Sub OnAnbauWechsel(value As Object)
            Dim Acker = Parent.GesamtSchlagListe.Where(Function(S) S.Anzeigen AndAlso S.NutzNummer = 0 AndAlso S.Hauptkultur IsNot Nothing _
                AndAlso S.Hauptkultur.Kulturgruppe?.KulturKategorie?.Key = "A").ToList
            Ackerflaeche = Acker.Sum(Function(S) S.Flaeche)
            If Ackerflaeche > 0 Then
                FruchtwechselAnteil = Math.Round(Acker.Where(Function(S) S.Vorkultur Is Nothing OrElse S.Vorkultur.Id <> S.Hauptkultur.Id).Sum(Function(S) S.Flaeche) / Ackerflaeche * 100, 1)
                BracheAnteil = Math.Round(Acker.Where(Function(S) S.Hauptkultur.IstStillLegung).Sum(Function(S) S.Flaeche) / Ackerflaeche * 100, 1)
            Else
                FruchtwechselAnteil = 0
                BracheAnteil = 0
            End If
            OnPropertyChanged("")
        End Sub
    End Class
End Namespace
