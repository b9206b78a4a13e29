' Manages two separate lists of balance surcharges, NSV and SSB, with the same pattern for each.
' An edit method opens fwpBilanzZuschlag on a VmBilanzzuschlag that wraps either a new
' BilanzZuschlag or the selected one. A remove method deletes the selected entry after a yes/no
' prompt.
Imports PortalClient

Namespace Bilanzen
Public Class VmZuSchlaege
    Public Parent As BilanzenVW
    Public Property AktuellerZuschlagNSV As PortalClient.DüngeportalV3.BilanzZuschlag

    Public Sub OnEditZuschlagNSV(Neu As Boolean)
        Dim VM As New VmBilanzzuschlag
        If Neu Then
            VM.Daten = New DüngeportalV3.BilanzZuschlag
            VM.Daten.Begruendung = "Käse"
            VM.Daten.K2o = 2222
        Else
            VM.Daten = AktuellerZuschlagNSV
        End If
        Dim fw As New fwpBilanzZuschlag
        fw.DataContext = VM
        ' Only a True result from ShowDialog commits. An existing entry is removed and then added
        ' again, which moves it to the end of the collection; VM.Daten is the selected object
        ' itself, so the dialog works on that same instance.
        If fw.ShowDialog Then
            If Not Neu Then ZuschlägeNSV.Remove(AktuellerZuschlagNSV)
            ZuschlägeNSV.Add(VM.Daten)
        End If
    End Sub
    Public Sub OnRemoveZuschlagNSV()
        ' Without a selection nothing happens and no prompt is shown.
        If AktuellerZuschlagNSV IsNot Nothing Then
            If MsgBox("Sicher?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "ProFlura") = MsgBoxResult.Yes Then
                ZuschlägeNSV.Remove(AktuellerZuschlagNSV)
            End If
        End If
    End Sub
    Public Property ZuschlägeNSV As New System.Collections.ObjectModel.ObservableCollection(Of PortalClient.DüngeportalV3.BilanzZuschlag)

    Public Property ZuschlägeSSB As New System.Collections.ObjectModel.ObservableCollection(Of PortalClient.DüngeportalV3.BilanzZuschlag)
    Public Property AktuellerZuschlagSSB As PortalClient.DüngeportalV3.BilanzZuschlag
    Public Sub OnEditZuschlagSSB(Neu As Boolean)
        Dim VM As New VmBilanzzuschlag
        If Neu Then
            VM.Daten = New DüngeportalV3.BilanzZuschlag
        Else
            VM.Daten = AktuellerZuschlagSSB
        End If
        Dim fw As New fwpBilanzZuschlag
        fw.DataContext = VM
        If fw.ShowDialog Then
            If Not Neu Then ZuschlägeSSB.Remove(AktuellerZuschlagSSB)
            ZuschlägeSSB.Add(VM.Daten)
        End If
    End Sub
    Public Sub OnRemoveZuschlagSSB()
        If AktuellerZuschlagSSB IsNot Nothing Then
            If MsgBox("Sicher?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "ProFlura") = MsgBoxResult.Yes Then
                ZuschlägeSSB.Remove(AktuellerZuschlagSSB)
            End If
        End If
    End Sub
End Class
End Namespace
