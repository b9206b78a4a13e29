' Builds the management view for operating supplies. The mode picks a view model and a matching
' list control, and both are hosted in a ucBetriebsmittel container. The Show overloads can also
' open that container in a modal window. The overloads that take a parameter first store it in
' Modus and then call the parameterless versions, so the mode must be set before GetControl runs.
' Detail holds the view model chosen by the most recent GetControl call.
Namespace Betriebsmittel
Public Class BetriebsmittelVW
    Inherits Datenmodel.DatenViewMaster
    ''' <summary>
    ''' Until a parameterized Show or GetControl sets this field, it keeps the enum's zero value.
    ''' </summary>
    Dim Modus As BetriebsmittelModus
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Ownership is chained: the new window is owned by the main window, and this view is owned by
    ''' the window. ShowDialog blocks until the window closes.
    ''' </summary>
    Public Overrides Sub Show()
        MyBase.Show()
        Dim W As New DatenVerwaltung.fwpContainerWindow
        W.Title = "Betriebsmittelverwaltung"
        W.ChildContainer.Children.Add(GetControl())
        W.Owner = DModell.MainWindow
        Owner = W
        W.ShowDialog()
    End Sub
    Public Overrides Sub Show(Optional Parmeter As Object = Nothing, Optional Parmeter2 As Object = Nothing)
        ' Any parameter that is not a BetriebsmittelModus throws, and that includes Nothing,
        ' because TypeOf is False for Nothing.
        If TypeOf Parmeter Is BetriebsmittelModus Then
            ' CInt turns the boxed enum into an Integer, which is then converted back to
            ' BetriebsmittelModus on assignment.
            Modus = CInt(Parmeter)
            Show()
        Else
            Throw New Exception("Falscher Parameter für Betriebsmittelverwaltung")
        End If
    End Sub
    Public Overrides Function GetControl(Optional Parmeter As Object = Nothing, Optional Parmeter2 As Object = Nothing) As Windows.Controls.UserControl
        If TypeOf Parmeter Is BetriebsmittelModus Then
            Modus = CInt(Parmeter)
            Return GetControl()
        Else
            Throw New Exception("Falscher Parameter für Betriebsmittelverwaltung")
        End If
    End Function
    Public Overrides Function GetControl() As Windows.Controls.UserControl
        Dim Container As New ucBetriebsmittel


        ' There is no Case Else. A mode not listed here returns an empty container and leaves
        ' Detail as it was.
        Select Case Modus
            Case BetriebsmittelModus.Mineraldünger
                Dim P As New MineralDüngerVW
                Detail = New MineralDüngerVW
                Container.DataContext = P
                ' Only this inner control gets its own DataContext. The other branches rely on WPF
                ' passing the container's DataContext down to the child they add.
                Dim A As New ucMineraldünger
                A.DataContext = P
                Container.panCont.Children.Add(A)
                Detail = P
            Case BetriebsmittelModus.Wasser
                Dim P As New WasserVW
                ' For water sources, both the Bestand and Anfangsbestand flags are switched off.
                P.ZeigeBestand = False
                P.ZeigeAnfangsbestand = False
                Container.DataContext = P
                Dim A As New ucWasserquellen
                Container.panCont.Children.Add(A)
                Detail = P
            Case BetriebsmittelModus.Zwischenfrüchte
                Dim P As New ZwischenfruchtVW
                Container.DataContext = P
                Dim A As New ucZwischenfrüchte
                Container.panCont.Children.Add(A)
                Detail = P
            Case BetriebsmittelModus.Pflanzenschutz
                Dim P As New PSMittelVW
                Container.DataContext = P
                Dim A As New ucPSMliste
                Container.panCont.Children.Add(A)
                ' panNeu and panDetailInfo are cleared before adding, so whatever the container
                ' put there is replaced by the plant-protection controls.
                Container.panNeu.Children.Clear()
                Dim B As New ucNeuPS
                Container.panNeu.Children.Add(B)
                Container.panDetailInfo.Children.Clear()
                Dim C As New ucPSMinfo
                Container.panDetailInfo.Children.Add(C)

                Detail = P
            Case BetriebsmittelModus.Saatgut
                Dim P As New SaatgutVW
                Container.DataContext = P
                Dim A As New ucSaatgut
                Container.panCont.Children.Add(A)

                Detail = P
            Case BetriebsmittelModus.Wirtschaftsdünger
                Dim Vm As New Betriebsmittel.WirtschaftsdüngerVW
                ' Here the Bestand display follows the WDüVO setting in the program configuration
                ' instead of being fixed.
                Vm.ZeigeBestand = Vm.DModell.ProgrammConfig.WDüVO
                Vm.ZeigeAnfangsbestand = False
                Dim W As New ucNeuWD
                Container.panNeu.Children.Clear()
                Container.panNeu.Children.Add(W)
                Container.DataContext = Vm
                Dim A As New ucWirtschaftsduenger
                Container.panCont.Children.Add(A)
                Detail = Vm
        End Select
        Return Container
    End Function
    Public Detail As VMBetriebsmittelMaster
End Class
End Namespace
