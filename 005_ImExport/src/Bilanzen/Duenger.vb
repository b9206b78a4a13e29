' View models for the balance screens. VmDuenger wraps a mineral fertilizer and forwards changes
' of its Verwenden flag as the Anwenden event. VmBilanzzuschlag validates a surcharge record
' column by column through IDataErrorInfo. VmBilanzviewer scans a documents folder for balance
' files, lists them filtered by year and points a viewer control at the selected file.
' VmDauerGruenland sorts the year's grassland fields into legume-share bands, and each
' VmGruenlandItem reports share edits back through AnteilChanged so the totals are recomputed and
' the field is saved.
Imports System.ComponentModel

Namespace Bilanzen
Public Class VmDuenger
    Inherits ViewModelMaster

    Public Sub New(MD As Datenmodel.Betriebsmittel.MineralDuenger)

        Duenger = MD

    End Sub

    ''' <summary>
    ''' Raised only when Verwenden is set to a non-null value while a fertilizer is attached; the
    ''' handler receives both.
    ''' </summary>
    Public Event Anwenden(MD As Datenmodel.Betriebsmittel.MineralDuenger, value As Boolean?)


    Public Property Duenger As Datenmodel.Betriebsmittel.MineralDuenger
    Public Property Zeigen As Boolean
    ''' <summary>
    ''' Setting _Verwenden directly skips both the change notification and the Anwenden event.
    ''' </summary>
    Public Property _Verwenden As Boolean?
    Public Property Verwenden As Boolean?
        Get
            Return _Verwenden
        End Get
        Set(value As Boolean?)
            _Verwenden = value
            Me.OnPropertyChanged("Verwenden")
            ' Setting Nothing still notifies bindings but raises no event.
            If Duenger IsNot Nothing AndAlso Verwenden.HasValue Then
                RaiseEvent Anwenden(Duenger, value)

            End If
        End Set
    End Property


End Class

Public Class VmBilanzzuschlag
    Inherits ViewModelMaster
    Implements IDataErrorInfo


    Public Property Daten As PortalClient.DüngeportalV3.BilanzZuschlag

    ''' <summary>
    ''' Each flag holds the result of the last check of its column; all start False, so DatenOK
    ''' stays False until every one of the four columns has been queried and passed.
    ''' </summary>
    Private bN As Boolean
    Private bK As Boolean
    Private bP As Boolean
    Private bGrund As Boolean


    Public ReadOnly Property Item(columnName As String) As String Implements IDataErrorInfo.Item
        Get
            Dim msg As String = ""

            Select Case columnName

                Case "NFeld"
                    ' The check's Boolean result goes into the matching flag, and whatever msg
                    ' holds afterwards is returned as the column's error text.
                    bN = Prüfen.WertCheck(Daten.NFeld, msg, 0, True, False)

                Case "P2o5"
                    bP = Prüfen.WertCheck(Daten.P2o5, msg, 0, True, False)

                Case "K2o"
                    bK = Prüfen.WertCheck(Daten.K2o, msg, 0, True, False)

                Case "Begruendung"
                    bGrund = Prüfen.WertCheck(Daten.Begruendung, msg, 3, False, False)

            End Select

            ' Every validation query re-announces DatenOK so bindings re-read the combined flags.
            OnPropertyChanged("DatenOK")

            Return msg

        End Get
    End Property

    Public ReadOnly Property DatenOK As Boolean
        Get
            ' And rather than AndAlso evaluates all four flags; the result is True only when each
            ' field passed.
            Return bN And bK And bP And bGrund
        End Get
    End Property

    Public ReadOnly Property [Error] As String Implements IDataErrorInfo.Error

        Get
            ' No object-level error; validation happens per column only.
            Return ""
        End Get
    End Property

End Class



Public Class VmBilanzviewer
    Inherits ViewModelMaster

    Public Property Owner As Windows.Window

    Public Property BilanzListe As New ObjectModel.ObservableCollection(Of BilanzItem)

    Public Class BilanzItem
        Public Property Betrieb As String
        Public Property Jahr As Integer
        Public Property Pfad As String
        Public Property Datum As Date
        Public Property BilanzName As String
        Public Property Geloescht As Boolean
    End Class

    ''' <summary>
    ''' The view wraps BilanzListe, so filtering hides items without removing them from the list.
    ''' </summary>
    Public Property BilanzView As New Windows.Data.ListCollectionView(BilanzListe)
    ''' <summary>
    ''' Created only at the end of BilanzenLaden; the Jahr setter uses it, so loading must come
    ''' first.
    ''' </summary>
    Private BFilter As BilanzFilter


    Public Property JahresListe As New List(Of Integer)
    Private _Jahr As Integer
    Public Property Jahr As Integer
        Get
            Return _Jahr
        End Get
        Set(value As Integer)
            _Jahr = value
            BFilter.Jahr = _Jahr
            FilterBilanz()
        End Set
    End Property

    Private Sub FilterBilanz()
        ' Reassigning Filter makes the view re-evaluate every item, which is how year changes and
        ' deletions become visible.
        Me.BilanzView.Filter = AddressOf BFilter.Filter

    End Sub

    Private Sub BilanzenLaden()

        Dim BilanzenFolder = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "ProFlura", "Bilanzen")

        If IO.Directory.Exists(BilanzenFolder) Then
            For Each BiFile As String In IO.Directory.GetFiles(BilanzenFolder)
                Dim BII As New BilanzItem With {.Pfad = BiFile}
                BII.Datum = IO.File.GetLastWriteTime(BiFile)
                ' A name such as "Bilanz_<year>_<farm>_<rest>" splits into four parts: label
                ' Nährstoffvergleich, year from part two, farm from part three.
                Dim xSplit = IO.Path.GetFileName(BiFile).Split("_")
                ' Any first part other than "Bilanz" is labelled Stoffstrombilanz.
                BII.BilanzName = If(xSplit(0) = "Bilanz", "Nährstoffvergleich", "Stoffstrombilanz")
                If xSplit.Count > 1 AndAlso IsNumeric(xSplit(1)) Then
                    ' JahresListe collects each distinct numeric second part; files without one
                    ' keep Jahr 0.
                    If Not JahresListe.Contains(CInt(xSplit(1))) Then JahresListe.Add(CInt(xSplit(1)))
                End If

                If xSplit.Count > 1 AndAlso IsNumeric(xSplit(1)) Then
                    BII.Jahr = CInt(xSplit(1))
                End If

                ' Otherwise the name is cut at the first space and split again, and a third
                ' underscore part, if present, becomes Betrieb.
                If xSplit.Count = 4 Then
                    BII.Betrieb = xSplit(2)
                Else
                    Dim bsplit = IO.Path.GetFileName(BiFile).Split(" ")
                    Dim betsplit = bsplit(0).Split("_")
                    If betsplit.Count > 2 Then BII.Betrieb = betsplit(2)
                End If


                BilanzListe.Add(BII)

            Next

            ' The filter stores the current farm, but Filter itself compares only year and
            ' deletion flag.
            BFilter = New BilanzFilter() With {.Betrieb = DModell.AktuellerBetrieb}
            ' Preselects the newest year; assigning through the property also applies the filter.
            ' Without any numeric year no filter is set and all items stay visible.
            If JahresListe.Count <> 0 Then Jahr = JahresListe.Max

        End If

    End Sub

    Public Sub OnBilanzDelete()
        If AktuelleBilanz Is Nothing Then Exit Sub
        If MsgBox("Soll die Bilanz" & vbCrLf & "gelöscht werden?", vbQuestion + vbYesNo, "ProFlura") = MsgBoxResult.Yes Then
            ' The item is flagged and its file removed; the filter then hides it.
            Dim Pfad = Me.AktuelleBilanz.Pfad
            Me.AktuelleBilanz.Geloescht = True
            ' Clearing the selection first points the viewer at about:blank, so it no longer shows
            ' the file being deleted.
            Me.AktuelleBilanz = Nothing
            IO.File.Delete(Pfad)
            FilterBilanz()
        End If
    End Sub


    Private ucBilanzen As ucBilanzViewer

    Private _AktuelleBilanz As BilanzItem
    Public Property AktuelleBilanz As BilanzItem
        Get
            Return Me._AktuelleBilanz
        End Get
        Set(value As BilanzItem)
            Me._AktuelleBilanz = value
            If value Is Nothing Then
                ' Assumes ucBilanzen exists, so a selection can only be set after GetControl has
                ' built the control.
                ucBilanzen.webPDFView.Source = New Uri("about:blank")
            Else
                ' A full local path becomes a file URI.
                ucBilanzen.webPDFView.Source = New Uri(value.Pfad)
            End If
        End Set
    End Property

    Public Function GetControl() As Windows.Controls.UserControl

        ' Files are loaded before the control is created and bound to this instance.
        BilanzenLaden()
        ucBilanzen = New ucBilanzViewer With {.DataContext = Me}
        Return ucBilanzen
    End Function

    Public Class BilanzFilter
        Public Property Jahr As Integer
        Private BetriebID As String
        Private BetriebName As String
        Public WriteOnly Property Betrieb As Datenmodel.GrundDaten.Betriebe.Betrieb
            Set(value As Datenmodel.GrundDaten.Betriebe.Betrieb)
                BetriebID = value.Betrieb
                ' CDbl accepts only numeric IDs; an ID of zero is replaced by "1".
                If CDbl(BetriebID) = 0 Then BetriebID = 1
                BetriebName = value.Name
            End Set
        End Property

        Public Function Filter(item As Object) As Boolean

            Dim x As BilanzItem = TryCast(item, BilanzItem)

            If x Is Nothing Then Return False

            ' Non-BilanzItem objects are hidden; items show only for an exact year match and while
            ' not flagged deleted.
            Return x.Jahr = Me.Jahr AndAlso Not x.Geloescht

        End Function


    End Class


End Class


Public Class VmDauerGruenland
    Inherits BilanzDetailMaster

    ''' <summary>
    ''' Only fields whose main crop carries one of these balance codes count as grassland here.
    ''' </summary>
    Private GLliste As New List(Of String) From {"grl1", "grl2", "grl3", "grl4", "grl5", "grl6"}

    Public Property HatGruenland As Boolean
    Public Property LeguLt5 As Double?
    Public Property Legu5to10 As Double?
    Public Property Legu10to20 As Double?
    Public Property LeguGt20 As Double?
    Public Property LeguLeer As Double?

    ''' <summary>
    ''' True only when every field has a legume share; with no fields at all it is also True.
    ''' </summary>
    Public Overrides ReadOnly Property DatenOK As Boolean
        Get
            Return Not LeguLeer.HasValue
        End Get
    End Property

    Public Overrides Sub JahreswerteEintragen(ByVal Jahr As Integer, ByVal Halbjahr As Boolean)


        Me.SchlagListe.Clear()
        ' Visible fields of the current farm and given harvest year whose main crop is in GLliste.
        For Each S In DModell.Grunddaten.Schlaege.SchlagListe.Values.Where(Function(x) x.Anzeigen AndAlso x.Erntejahr = Jahr AndAlso x.Betrieb Is DModell.AktuellerBetrieb AndAlso GLliste.Contains(x.Hauptkultur.BWcodeBilanz))

            Dim GLI As New VmGruenlandItem With {.Schlag = S}

            ' A stored share of zero or less stays Nothing, so the field counts as unassigned. The
            ' value is set before AddHandler, so loading triggers no recalculation or save.
            If S.Leguminosenanteil > 0 Then GLI.LegumiosenAntail = S.Leguminosenanteil

            AddHandler GLI.AnteilChanged, AddressOf AnteilCheck

            Me.SchlagListe.Add(GLI)
        Next
        Me.HatGruenland = Me.SchlagListe.Count > 0
        Me.OnPropertyChanged("HatGruenland")
        ' Nothing as item recomputes the totals without saving any field.
        AnteilCheck(Nothing)

    End Sub

    ''' <summary>
    ''' Bands by share: below 5, 5 to 10, above 10 to 20, above 20; for example 5 lands in
    ''' Legu5to10, 20 in Legu10to20 and 20.5 in LeguGt20.
    ''' </summary>
    Private Sub AnteilCheck(item As VmGruenlandItem)


        Dim GLGesamt As Double

        Dim GLLeerFläche As Double
        Dim GLLeerAnz As Integer = 0

        Dim i As Integer

        ' Reset to Nothing so bands without fields show blank rather than 0.
        Me.LeguLeer = Nothing
        Me.LeguLt5 = Nothing
        Me.Legu5to10 = Nothing
        Me.Legu10to20 = Nothing
        Me.LeguGt20 = Nothing
        For Each GLItem In Me.SchlagListe
            GLGesamt += GLItem.Schlag.Flaeche
            i += 1
            If Not GLItem.LegumiosenAntail.HasValue Then

                If Not Me.LeguLeer.HasValue Then Me.LeguLeer = 0
                Me.LeguLeer += GLItem.Schlag.Flaeche
                GLLeerFläche += GLItem.Schlag.Flaeche
                GLLeerAnz += 1
            ElseIf GLItem.LegumiosenAntail < 5 Then
                If Not Me.LeguLt5.HasValue Then Me.LeguLt5 = 0
                Me.LeguLt5 += GLItem.Schlag.Flaeche
            ElseIf GLItem.LegumiosenAntail <= 10 Then
                If Not Me.Legu5to10.HasValue Then Me.Legu5to10 = 0
                Me.Legu5to10 += GLItem.Schlag.Flaeche
            ElseIf GLItem.LegumiosenAntail <= 20 Then
                If Not Me.Legu10to20.HasValue Then Me.Legu10to20 = 0
                Me.Legu10to20 += GLItem.Schlag.Flaeche
            Else
                If Not Me.LeguGt20.HasValue Then Me.LeguGt20 = 0
                Me.LeguGt20 += GLItem.Schlag.Flaeche
            End If
        Next

        Me.OnPropertyChanged("LeguLeer")
        Me.OnPropertyChanged("LeguLt5")
        Me.OnPropertyChanged("Legu5to10")
        Me.OnPropertyChanged("Legu10to20")
        Me.OnPropertyChanged("LeguGt20")

        ' Example: three 2 ha fields, one without a share, give "4.0000 ha /(2)": the area and
        ' the count both leave out unassigned fields.
        Me.GesamtFlaeche = $"{GLGesamt - GLLeerFläche:0.0000} ha /({ i - GLLeerAnz})"

        Me.OnPropertyChanged("GesamtFlaeche")
        Me.OnPropertyChanged("DatenOK")
        ' Parent re-checks its data after the totals and DatenOK have changed.
        Parent.DatenPrüfen()
        ' Only an edit with a value is written to the field and saved; clearing a share updates
        ' the totals but is not stored.
        If item IsNot Nothing AndAlso item.LegumiosenAntail IsNot Nothing Then
            item.Schlag.Leguminosenanteil = item.LegumiosenAntail
            item.Schlag.Speichern(True, True, Nothing)
        End If

    End Sub


    Public Property SchlagListe As New ObjectModel.ObservableCollection(Of VmGruenlandItem)

    Public Property GesamtFlaeche As String

    Public Overrides Sub TabAktivated()

    End Sub

    ''' <summary>
    ''' Returns Nothing for every column, so no per-column errors are reported.
    ''' </summary>
    Public Overrides Function ItemCheck(columnName As String) As String

    End Function

End Class

Public Class VmGruenlandItem
    Inherits ViewModelMaster

    Public Property Schlag As Datenmodel.GrundDaten.Schlaege.Schlag

    Public Event AnteilChanged(item As VmGruenlandItem)

    Private _LegumiosenAntail As Double?
    Public Property LegumiosenAntail As Double?
        Get
            Return _LegumiosenAntail
        End Get
        Set(value As Double?)
            _LegumiosenAntail = value
            ' Raised on every assignment, even of an unchanged value, and before the property
            ' notification, so each set recomputes totals and may save the field.
            RaiseEvent AnteilChanged(Me)
            Me.OnPropertyChanged("LegumiosenAntail")
        End Set
    End Property

End Class

End Namespace
