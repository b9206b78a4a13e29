Imports System.Windows
''' <summary>
''' Each button calls the matching method of the WelvaViaFunktionen in DataContext. Any other
''' DataContext makes TryCast give Nothing, and the call then throws.
''' </summary>
Public Class ucWelvavia


    ''' <summary>
    ''' Routes seven buttons to the WelvaViaFunktionen object bound as DataContext, one handler per
    ''' button. Each handler looks up DataContext again at click time, so the control keeps no
    ''' reference or state of its own, and a DataContext replaced after loading is used on the next
    ''' click.
    ''' </summary>
    Private Sub btMaschinen_Click(sender As Object, e As RoutedEventArgs) Handles btMaschinen.Click


        ' Every handler below repeats this lookup-then-call pattern, so a new button needs its own
        ' handler, tied by Handles to the button named in XAML.
        Dim Seite As WelvaVia.WelvaViaFunktionen = TryCast(DataContext, WelvaVia.WelvaViaFunktionen)
        Seite.OnMaschinen()

    End Sub

    Private Sub btPoseidon_Click(sender As Object, e As RoutedEventArgs) Handles btPoseidon.Click


        Dim Seite As WelvaVia.WelvaViaFunktionen = TryCast(DataContext, WelvaVia.WelvaViaFunktionen)
        Seite.OnPoseidon()

    End Sub

    Private Sub btSorten_Click(sender As Object, e As RoutedEventArgs) Handles btSorten.Click


        Dim Seite As WelvaVia.WelvaViaFunktionen = TryCast(DataContext, WelvaVia.WelvaViaFunktionen)
        Seite.OnSorten()

    End Sub

    Private Sub btVorschlag_Click(sender As Object, e As RoutedEventArgs) Handles btVorschlag.Click

        Dim Seite As WelvaVia.WelvaViaFunktionen = TryCast(DataContext, WelvaVia.WelvaViaFunktionen)
        ' This button opens the product suggestion through OnPSMittel.
        Seite.OnPSMittel()

    End Sub

    Private Sub btWeitere_Click(sender As Object, e As RoutedEventArgs) Handles btWeitere.Click

        Dim Seite As WelvaVia.WelvaViaFunktionen = TryCast(DataContext, WelvaVia.WelvaViaFunktionen)
        Seite.OnWeitere()

    End Sub

    Private Sub btKontrollen_Click(sender As Object, e As RoutedEventArgs) Handles btKontrollen.Click

        Dim Seite As WelvaVia.WelvaViaFunktionen = TryCast(DataContext, WelvaVia.WelvaViaFunktionen)
        ' btKontrollen maps to OnKontrollenAuswerten, and btProg below maps to OnPrognoseModelle,
        ' so search for those method names rather than the button names.
        Seite.OnKontrollenAuswerten()

    End Sub

    Private Sub btProg_Click(sender As Object, e As RoutedEventArgs) Handles btProg.Click

        Dim Seite As WelvaVia.WelvaViaFunktionen = TryCast(DataContext, WelvaVia.WelvaViaFunktionen)
        Seite.OnPrognoseModelle()

    End Sub
End Class
