' Runs the soil sample management window and swaps its detail area between capture, assignment and
' map views. Show builds the main control through GetControl, adds it to a new container window
' and then sets VerwaltungsModus. That setter writes into ucBoden, so GetControl must run first.
' GetControlDetail builds the same views without touching the panel and records their view model
' in ViewMaster. OnShowZuodrnung opens assignment as a separate maximized dialog.
Imports Datenmodel
Imports System.Windows
Imports System.Windows.Controls
Namespace Boden
Public Class vmBodenuntersuchung
    Inherits DatenViewMaster
    Public Jahr As Integer

    Private _VerwaltungsModus As BodenprobenModus
    Property VerwaltungsModus As BodenprobenModus
        Get
            Return _VerwaltungsModus
        End Get
        Set(value As BodenprobenModus)
            ' The panel is cleared before the switch, so Alter and Gehaltsklassen leave it empty.
            ucBoden.panDetail.Children.Clear()
            _VerwaltungsModus = value
            Dim UC As UserControl = Nothing
            Select Case _VerwaltungsModus
                Case BodenprobenModus.Erfassen
                    Dim VM As New vmProbenErfassen
                    UC = New ucProbenErfassen
                    UC.DataContext = VM
                Case BodenprobenModus.Zuordnen
                    ' Uses the model's current year, while OnShowZuodrnung uses the Jahr field.
                    Dim VM As New vmProbenZuordnen(DModell.AktuellesJahr)
                    UC = New ucProbenZuordnen
                    UC.DataContext = VM
                Case BodenprobenModus.ProbenMAP
                    Dim VM As New VmProbenViewer
                    UC = VM.GetControl

                Case BodenprobenModus.Alter
                Case BodenprobenModus.Gehaltsklassen
            End Select
            If UC IsNot Nothing Then ucBoden.panDetail.Children.Add(UC)
        End Set
    End Property

    Public ViewMaster As DatenViewMaster
    ''' <summary>
    ''' Returns Nothing for Alter and Gehaltsklassen, and ViewMaster then keeps its previous value.
    ''' </summary>
    Public Function GetControlDetail(value As BodenprobenModus) As UserControl
        Dim UC As UserControl = Nothing
        Select Case value
            Case BodenprobenModus.Erfassen
                Dim VM As New vmProbenErfassen
                ViewMaster = VM
                UC = New ucProbenErfassen
                UC.DataContext = VM
            Case BodenprobenModus.Zuordnen
                Dim VM As New vmProbenZuordnen(DModell.AktuellesJahr)
                ViewMaster = VM
                UC = New ucProbenZuordnen
                UC.DataContext = VM
            Case BodenprobenModus.ProbenMAP
                Dim VM As New VmProbenViewer
                ViewMaster = VM
                UC = VM.GetControl
            Case BodenprobenModus.Alter
            Case BodenprobenModus.Gehaltsklassen
        End Select

        Return UC
    End Function

    Dim ucBoden As ucBodenuntersuchung

    Public Overrides Function GetControl() As UserControl
        ucBoden = New ucBodenuntersuchung
        ucBoden.DataContext = Me

        Return ucBoden
    End Function

    Public Overrides Sub Show()
        MyBase.Show()
        Dim C As New fwpContainerWindow
        ' The container becomes Owner, so the dialog from OnShowZuodrnung opens on top of it.
        Owner = C
        C.Title = "Bodenprobenverwaltung"
        C.ChildContainer.Children.Add(GetControl)
        VerwaltungsModus = BodenprobenModus.Erfassen
        C.Owner = DModell.MainWindow
        C.ShowDialog()
    End Sub

    Public Sub OnShowZuodrnung()
        Dim VmZ As New vmProbenZuordnen(Jahr)
        Dim uc As New ucProbenZuordnen
        uc.DataContext = VmZ
        Dim dlg As New fwpDialogContainer
        dlg.Title = "Bodenproben zuordnen"
        dlg.Owner = Owner
        dlg.WindowState = WindowState.Maximized
        dlg.panContent.Children.Add(uc)
        ' ShowDialog returns a nullable Boolean; only an explicit True saves the assignments,
        ' while False or Nothing discards them.
        If dlg.ShowDialog Then
            VmZ.Speichern()
        End If
    End Sub

End Class
End Namespace
