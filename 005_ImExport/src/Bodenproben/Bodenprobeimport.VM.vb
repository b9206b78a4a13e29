' Backs the lab selection dialog, where the user picks a lab from a fixed list, then a file using
' that lab's filter, and a date if the lab needs one. Setting AktuellesLabor enables path
' selection and copies the date requirement. DatenOK combines path, lab and date, and it is raised
' again whenever any of them changes. ShowProbenwahl opens the dialog and, on confirmation,
' creates the reader for the lab's ID. The Universal entry goes straight to the column-mapping
' import instead.
Imports Datenmodel

Namespace Bodenproben
Public Class Bodenprobeimport
    Inherits ViewModelMaster

    ''' <summary>
    ''' One selectable lab. ShowProbenwahl switches on ID, and OnPfadWählen appends an "Alle" entry
    ''' to DateiFilter.
    ''' </summary>
    Public Class Labor
        Public Property Name As String
        Public Property anp As String
        Public Property Ort As String
        Public Property ID As Integer
        Public Property DatumErforderlich As Boolean
        Public Property DateiFilter As String
    End Class

    Public Sub New()
        Laden()
    End Sub

    Private _AktuellesLabor As Labor
    Public Property AktuellesLabor As Labor
        Get
            Return _AktuellesLabor
        End Get
        Set(value As Labor)
            _AktuellesLabor = value

            ' The value must not be Nothing, because its DatumErforderlich is read at once.
            DatumErforderlich = _AktuellesLabor.DatumErforderlich

            PfadWählbar = True

            OnPropertyChanged("DatenOK")
            OnPropertyChanged("PfadWählbar")
            OnPropertyChanged("DatumErforderlich")

        End Set
    End Property

    Public Property PfadWählbar As Boolean = False

    Public Property Pfad As String

    Public ReadOnly Property DatenOK As Boolean
        Get
            ' Example: Dr. Lehle, which needs a date, with a path but no date gives False. AgroLab
            ' with a path gives True whatever the date. With no lab selected the result is False.
            Dim bb As Boolean = Not String.IsNullOrWhiteSpace(Pfad)
            Dim bDat As Boolean = True

            If _AktuellesLabor IsNot Nothing Then
                If _AktuellesLabor.DatumErforderlich = True Then
                    If Datum.HasValue = False Then
                        bDat = False
                    End If
                End If
            Else
                bDat = False
            End If

            Return bDat And bb
        End Get
    End Property

    ''' <summary>
    ''' A lab must be selected first, because its filter is read. Pfad changes only when the user
    ''' confirms with OK.
    ''' </summary>
    Public Sub OnPfadWählen()

        Dim o As New System.Windows.Forms.OpenFileDialog()

        o.Filter = _AktuellesLabor.DateiFilter + "|Alle|*.*"

        If o.ShowDialog = Windows.Forms.DialogResult.OK Then
            Pfad = o.FileName
            OnPropertyChanged("Pfad")
            OnPropertyChanged("DatenOK")

        End If

    End Sub

    Public Property LaborListe As New List(Of Labor)

    ''' <summary>
    ''' The IDs must match the Case values in ShowProbenwahl. An ID with no Case only shows a
    ''' message.
    ''' </summary>
    Private Sub Laden()

        LaborListe.Add(New Labor With {.ID = 1, .anp = "Bodenlabor", .Name = "Dr. Lehle", .DateiFilter = "Analysedaten|*.csv", .DatumErforderlich = True})
        LaborListe.Add(New Labor With {.ID = 2, .Name = "AgroLab", .DateiFilter = "Analysedaten|*.csv; *.asc"})
        LaborListe.Add(New Labor With {.ID = 3, .anp = "Labor", .Name = "Geier", .DateiFilter = "Analysedaten|*.csv"})
        LaborListe.Add(New Labor With {.ID = 5, .Name = "LUFA NRW", .DateiFilter = "Analysedaten|*.csv"})
        LaborListe.Add(New Labor With {.ID = 8, .anp = "Analytik Labor", .Name = "Dr. Scheich", .Ort = "Oberndorf", .DateiFilter = "Analysedaten|*.csv", .DatumErforderlich = True})
        LaborListe.Add(New Labor With {.ID = 102, .Name = "LUFA Nord-West", .Ort = "Hameln", .DateiFilter = "Analysedaten|*.csv"})
        LaborListe.Add(New Labor With {.ID = 11, .Name = "LLH Hessen", .Ort = "Kassel", .DateiFilter = "Analysedaten |*.xlsx; *.csv"})

        LaborListe.Add(New Labor With {.ID = 99, .Name = "Universal ", .Ort = "(beta)", .DateiFilter = "Analysedaten|*.csv"})

    End Sub

    Private _Datum As Date?
    Public Property Datum As Date?
        Get
            Return _Datum
        End Get
        Set(value As Date?)
            _Datum = value

            ' A date change only re-evaluates DatenOK. Whether a date is required comes from the
            ' lab.
            OnPropertyChanged("DatenOK")
        End Set
    End Property
    Public Property DatumErforderlich As Boolean = False


    Public Sub ShowProbenwahl()
        Dim f As New fwpBodenprobenimport()

        f.DataContext = Me

        If f.ShowDialog = True Then
            Dim l As BodenprobenMaster = Nothing

            Select Case AktuellesLabor.ID
                Case 1
                    l = New LaborLehle


                Case 2
                    l = New AgroLab
                Case 3
                    l = New LaborGeier

                ' Both LUFA entries read with LaborUniversal directly, whereas detection in
                ' BodenProbenErkennen sends that layout to column mapping.
                Case 5, 102
                    l = New LaborUniversal

                Case 11
                    l = New LLHessen

                Case 8
                    l = New LaborScheich

                ' Show's result is ignored here, and the Datum and Verarbeiten steps below are
                ' skipped.
                Case 99
                    Dim x As New VmBuUniversal()
                    x.DateiName = Pfad
                    x.DateiAuswerten()
                    x.Show()
                    Exit Sub
                Case Else
                    MsgBox("In Arbeit :-) ")
                    Exit Sub
            End Select

            ' The date entered here is for files without a date column; the reader's own date
            ' dialog then opens with it.
            l.Datum = Datum
            ' The lab ID is passed as the second argument. Readers started from
            ' BodenProbenErkennen receive 0 there.
            l.Verarbeiten(Pfad, AktuellesLabor.ID)
        End If


    End Sub

End Class
End Namespace
