Imports System.Windows.Input

Public Class ucSchlagSkizze

    Public Sub OnItemRemove(ByVal sender As Object, ByVal args As ExecutedRoutedEventArgs)
        Dim vm As Skizzen.vmSchlag = TryCast(DataContext, Skizzen.vmSchlag)
        ' The parameter is late-bound, so it must expose a Schlag member.
        vm.Schlag = args.Parameter.Schlag
        vm.OnSchlagSkizzeRemove()
    End Sub

    Public Sub OnSatzSkizzeRemove(ByVal sender As Object, ByVal args As ExecutedRoutedEventArgs)
        Dim vm As Skizzen.vmSchlag = TryCast(DataContext, Skizzen.vmSchlag)
        ' Here the parameter itself is the Satz.
        vm.AktuellerSatz = args.Parameter
        vm.OnSatzSkizzeRemove()
    End Sub
End Class
