''' <summary>
''' Dies ist die Basisklasse von allen UserControllern die View_XXX genannt werden. Sie kann auch zum anzeige von Fenstern benutzt werden wen im .NET Framework TEsk gegenentdickelt wird
''' </summary>
Public MustInherit Class DatenViewMaster
    Inherits ViewModellMaster

    Sub New()
        ' Embedded views show the menu at the top; Show switches it to the left.
        DModell.MenuPosition = MenuAnzeigePositionen.Oben
    End Sub
    ''' <summary>
    ''' Wird beim Anzeigen von einem Control InPlace angezeigt oder als Window.
    ''' </summary>
    Public Overridable Sub Show()
        ' Once shown through Show the view no longer counts as in place; the field starts as True.
        _istInplace = False
        DModell.MenuPosition = MenuAnzeigePositionen.Links
    End Sub
    ''' <summary>
    ''' Both parameters are ignored here; overrides decide what they mean.
    ''' </summary>
    Public Overridable Sub Show(Optional ByVal Parmeter As Object = Nothing, Optional ByVal Parmeter2 As Object = Nothing)
        Show()
    End Sub
    Public Event ChangesSaved(ByVal value As String)
    Public Event Reload(ByVal value As Object)
    Public Overridable Function GetControl(Optional ByVal Parmeter As Object = Nothing, Optional ByVal Parmeter2 As Object = Nothing) As System.Windows.Controls.UserControl
        Return GetControl()
    End Function
    Public MustOverride Function GetControl() As System.Windows.Controls.UserControl
    Public Overridable Property SpeichernAbfragen As Boolean = False
    ''' <summary>
    ''' This is initialized after the base constructor has set DModell, so it takes the main window
    ''' present at construction.
    ''' </summary>
    Public Property Owner As System.Windows.Window = DModell.MainWindow
    Public ReLoadType As Object
    Dim _istInplace As Boolean = True
    Public Overridable Sub Speichern(ByVal caller As String)
        ' The flag is cleared before ChangesSaved fires, so handlers see no pending changes.
        SpeichernAbfragen = False
        Call OnSaved(caller)
    End Sub

    ''' <summary>
    ''' Holt die Daten vom Server, bzw. vom Cache wiederum und löst einen Reload-Event
    ''' </summary>
    Public Overridable Sub ReloadData()
        If SpeichernAbfragen Then
            Dim res As System.Windows.MessageBoxResult = System.Windows.MessageBox.Show(DModell.MainWindow, "Möchten Sie die Änderungen verwerfen und auf den vorherigen Stand zurücksetzen?", "Änderungen verwerfen", System.Windows.MessageBoxButton.YesNo, System.Windows.MessageBoxImage.Question)
            ' Any answer other than Yes keeps both the changes and the flag.
            If res <> System.Windows.MessageBoxResult.Yes Then Exit Sub
            ' The flag is cleared before raising Reload, so a handler sees no pending changes.
            SpeichernAbfragen = False
        End If

        RaiseEvent Reload(ReLoadType)
    End Sub

    Public Overridable Sub Speichern()

    End Sub

    ''' <summary>
    ''' sender must not be Nothing, since ToString is called on it.
    ''' </summary>
    Private Sub OnSaved(ByVal sender As Object)
        RaiseEvent ChangesSaved(sender.ToString)
    End Sub

    ''' <summary>
    ''' Zeigt ob es ein InPlace Control ist oder nicht. Wen nicht die Control kann auch bei App.xaml angezeigt werden oder als Fenster. Wen Fenster liegt es dn im DatenModell.Windows
    ''' </summary>
    Public Overridable ReadOnly Property IstInplace As Boolean
        Get
            Return _istInplace
        End Get
    End Property


End Class
