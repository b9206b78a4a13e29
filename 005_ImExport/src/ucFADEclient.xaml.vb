Imports System.Windows
Imports Datenmodel.AgriRouter
Imports ImExport.ucFADEclient

Class ucFADEclient
    Sub DoppelClick()

    End Sub
    ''' <summary>
    ''' Runs for ApplicationCommands.Open and passes the command parameter on to the
    ''' AgriRouterClient DataContext.
    ''' </summary>
    Private Sub OnItemEdit(sender As Object, args As Input.ExecutedRoutedEventArgs)
        Dim cl As AgriRouterClient = TryCast(Me.DataContext, AgriRouterClient)
        cl.OnVerarbeiten(args.Parameter)

    End Sub

    Private Sub OnItemDelete(sender As Object, args As Input.ExecutedRoutedEventArgs)


    End Sub

    ''' <summary>
    ''' The Abmelden button wires this up in XAML, not through Handles.
    ''' </summary>
    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Dim cl As AgriRouterClient = TryCast(Me.DataContext, AgriRouterClient)
        cl.OnLogOut()
    End Sub
End Class
