' Lets the user edit four stage records, A to D, each with P, K and Mg thresholds, for one
' soil-type group at a time in a modal dialog. Choosing a group loads editable copies of its
' stored stages into AWerte to DWerte, or new ones when none are stored. Copies shown before a
' switch are kept in ChangeList, so edits to several groups survive until the dialog is confirmed
' and everything collected is saved. The reset writes fixed thresholds straight to the stored
' records and then reloads.
Imports Datenmodel

Namespace Boden
Public Class vmBuStufen
    Inherits ViewModellMaster


    Public Sub New()
        ' Assigning through the property rather than the field makes the setter load the four
        ' stages for this group during construction.
        AktuelleBodenart = DModell.Stammdaten.BodenartGruppe.GetElement(2)
    End Sub


    Private _AktuelleBodenart As Stammdaten.StammdatenMaster.StammdatenElement

    Public Property AktuelleBodenart As Stammdaten.StammdatenMaster.StammdatenElement
        Get
            Return _AktuelleBodenart
        End Get
        Set(value As Stammdaten.StammdatenMaster.StammdatenElement)
            _AktuelleBodenart = value
            ' Every assignment reloads AWerte to DWerte, even one that sets the same group again,
            ' and first queues the copies shown so far in ChangeList.
            WerteEintragen()
        End Set
    End Property

    Private Sub WerteEintragen()
        ' Stored stages are matched to the current group by reference identity (Is), not by value.
        Dim X = DModell.Grunddaten.BUSufen.StufenListe.Values.Where(Function(B) B.BodenartGruppe Is _AktuelleBodenart)
        ' With no stored classes for this group, the copies shown so far are queued, and four
        ' empty ones are created and queued unless earlier ones for this group are queued, so
        ' confirming the dialog saves them.
        If X.Count = 0 Then
            If AWerte IsNot Nothing Then ChangeList.Add(AWerte)
            If BWerte IsNot Nothing Then ChangeList.Add(BWerte)
            If CWerte IsNot Nothing Then ChangeList.Add(CWerte)
            If DWerte IsNot Nothing Then ChangeList.Add(DWerte)
            AWerte = If(ChangeList.FirstOrDefault(Function(Bu) Bu.Stufe = "A" AndAlso Bu.BodenartGruppe Is _AktuelleBodenart), New Datenmodel.GrundDaten.BUStufenDaten.BUStufe(DModell.Grunddaten.BUSufen) With {.Stufe = "A", .BodenartGruppe = _AktuelleBodenart})
            BWerte = If(ChangeList.FirstOrDefault(Function(Bu) Bu.Stufe = "B" AndAlso Bu.BodenartGruppe Is _AktuelleBodenart), New Datenmodel.GrundDaten.BUStufenDaten.BUStufe(DModell.Grunddaten.BUSufen) With {.Stufe = "B", .BodenartGruppe = _AktuelleBodenart})
            CWerte = If(ChangeList.FirstOrDefault(Function(Bu) Bu.Stufe = "C" AndAlso Bu.BodenartGruppe Is _AktuelleBodenart), New Datenmodel.GrundDaten.BUStufenDaten.BUStufe(DModell.Grunddaten.BUSufen) With {.Stufe = "C", .BodenartGruppe = _AktuelleBodenart})
            DWerte = If(ChangeList.FirstOrDefault(Function(Bu) Bu.Stufe = "D" AndAlso Bu.BodenartGruppe Is _AktuelleBodenart), New Datenmodel.GrundDaten.BUStufenDaten.BUStufe(DModell.Grunddaten.BUSufen) With {.Stufe = "D", .BodenartGruppe = _AktuelleBodenart})
            ChangeList.Add(AWerte)
            ChangeList.Add(BWerte)
            ChangeList.Add(CWerte)
            ChangeList.Add(DWerte)
        Else
            ' Each stored stage is replaced by a copy. A queued copy with the same letter and
            ' group is reused, so edits made earlier in the dialog reappear; otherwise the stored
            ' record is cloned, so the dialog never edits StufenListe entries directly.
            For Each W In X
                Select Case W.Stufe
                    Case "A"
                        If AWerte IsNot Nothing Then ChangeList.Add(AWerte)
                        AWerte = ChangeList.FirstOrDefault(Function(Bu) Bu.Stufe = "A" AndAlso Bu.BodenartGruppe Is _AktuelleBodenart)
                        If AWerte Is Nothing Then AWerte = W.Clone(Nothing)
                    Case "B"
                        If BWerte IsNot Nothing Then ChangeList.Add(BWerte)
                        BWerte = ChangeList.FirstOrDefault(Function(Bu) Bu.Stufe = "B" AndAlso Bu.BodenartGruppe Is _AktuelleBodenart)
                        If BWerte Is Nothing Then BWerte = W.Clone(Nothing)
                    Case "C"
                        If CWerte IsNot Nothing Then ChangeList.Add(CWerte)
                        CWerte = ChangeList.FirstOrDefault(Function(Bu) Bu.Stufe = "C" AndAlso Bu.BodenartGruppe Is _AktuelleBodenart)
                        If CWerte Is Nothing Then CWerte = W.Clone(Nothing)
                    Case "D"
                        If DWerte IsNot Nothing Then ChangeList.Add(DWerte)
                        DWerte = ChangeList.FirstOrDefault(Function(Bu) Bu.Stufe = "D" AndAlso Bu.BodenartGruppe Is _AktuelleBodenart)
                        If DWerte Is Nothing Then DWerte = W.Clone(Nothing)
                End Select
            Next
        End If
        ' The four properties raise no notification of their own, so bindings only see the
        ' replaced objects through these calls.
        OnPropertyChanged("AWerte")
        OnPropertyChanged("BWerte")
        OnPropertyChanged("CWerte")
        OnPropertyChanged("DWerte")
    End Sub

    ''' <summary>
    ''' Collects every copy edited in this session across group switches. Entries can repeat, and
    ''' only ResetBUStufe empties it.
    ''' </summary>
    Dim ChangeList As New List(Of Datenmodel.GrundDaten.BUStufenDaten.BUStufe)


    Private Sub ResetBUStufe(Id As Integer, Stufe As String, P As Integer, K As Integer, Mg As Integer, BoArt As Integer)
        Dim CC As Datenmodel.GrundDaten.BUStufenDaten.BUStufe

        ' The key is the UUID derived from the numeric Id, so the reset targets the stored record
        ' rather than a dialog copy.
        CC = DModell.Grunddaten.BUSufen.StufenListe(Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.tUBoStufe, Id, Nothing))
        Dim Queries As New List(Of Datenbank.Query)
        If CC IsNot Nothing Then
            CC.Stufe = Stufe
            CC.PSchwelle = P
            CC.KSchwelle = K
            CC.MgSchwelle = Mg
            ' Speichern called with False returns its queries, which are gathered here and run
            ' through DModell.Query.
            Queries.AddRange(CC.Speichern(False, True, Nothing))
        End If
        DModell.Query(Queries, False, False)
        ' Unsaved dialog copies are dropped and the four slots cleared, so WerteEintragen clones
        ' the freshly reset records instead of reusing stale queued copies.
        ChangeList.Clear()
        AWerte = Nothing : BWerte = Nothing : CWerte = Nothing : DWerte = Nothing
        WerteEintragen()
    End Sub


    ''' <summary>
    ''' Restores fixed thresholds for twelve stored records, stages A to D for each of three groups.
    ''' Each call saves at once and discards all unsaved dialog edits.
    ''' </summary>
    Public Sub OnBUStufenReset()
        ResetBUStufe(1, "A", 5, 4, 2, 1)
        ResetBUStufe(2, "B", 12, 9, 4, 1)
        ResetBUStufe(3, "C", 24, 15, 9, 1)
        ResetBUStufe(4, "D", 34, 25, 12, 1)
        ResetBUStufe(6, "A", 5, 6, 3, 2)
        ResetBUStufe(7, "B", 12, 14, 7, 2)
        ResetBUStufe(8, "C", 24, 25, 13, 2)
        ResetBUStufe(9, "D", 34, 35, 18, 2)
        ResetBUStufe(11, "A", 5, 10, 5, 3)
        ResetBUStufe(12, "B", 12, 20, 10, 3)
        ResetBUStufe(13, "C", 24, 30, 15, 3)
        ResetBUStufe(14, "D", 34, 40, 20, 3)

        OnPropertyChanged("AWerte")
        OnPropertyChanged("BWerte")
        OnPropertyChanged("CWerte")
        OnPropertyChanged("DWerte")

    End Sub

    Public Property AWerte As Datenmodel.GrundDaten.BUStufenDaten.BUStufe
    Public Property BWerte As Datenmodel.GrundDaten.BUStufenDaten.BUStufe
    Public Property CWerte As Datenmodel.GrundDaten.BUStufenDaten.BUStufe
    Public Property DWerte As Datenmodel.GrundDaten.BUStufenDaten.BUStufe


    Public Sub ShowBUStufen()

        Dim win = New fwpBUStufen
        win.DataContext = Me
        win.Owner = DModell.MainWindow
        If win.ShowDialog Then
            ' On confirmation every queued copy plus the four shown ones are saved, and Union
            ' drops repeated entries. On cancel nothing is saved and ChangeList keeps its entries.
            For Each Bu In ChangeList.Union({AWerte, BWerte, CWerte, DWerte})
                Bu.Speichern(True, True, Nothing)
            Next


        End If
    End Sub


End Class
End Namespace
