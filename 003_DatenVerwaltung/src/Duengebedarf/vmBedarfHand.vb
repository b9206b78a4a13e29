' Builds a modal dialog for entering fertiliser demand values by hand for each field of the
' current year and farm, skipping fields whose main crop category key is "X". vmBedarfHand wraps
' each field in a vmBedarfSchlagHand row and keeps the rows in an observable list. A
' ListCollectionView shows that list, filtered by a crop chosen from a list that starts with an
' "Alle" entry. Each row validates through IDataErrorInfo and raises Auswahl, so the parent can
' recompute DatenOK over the visible rows. Saving writes rows that have values to their fields,
' and OnUebertragen copies the selected row's values to the other visible rows.
Imports System.ComponentModel
Imports System.Windows.Data
Imports Datenmodel
Imports Datenmodel.GrundDaten.DungBedarfswerte
Imports Datenmodel.GrundDaten.Kulturen
Imports Datenmodel.GrundDaten.Schlaege
Imports MapViewer.Shapes
Imports Datenmodel.Wetterdaten
Imports DatenVerwaltung.Grunddaten.Schlaege
Imports Datenmodel.Stammdaten.DuengeModelle

Namespace Duengebedarf


Public Class vmBedarfHand
    Inherits Datenmodel.DatenViewMaster
    Dim fLeer As New fwpContainerWindow
    Dim _AktuelleKultur As GrundDaten.Kulturen.Kultur
    Dim bOK As Boolean
    Private KulturFilter As New KulturenFilter

    Public Overrides Function GetControl() As System.Windows.Controls.UserControl


        ' Only fields of the current year, of the current farm (compared by reference) and with
        ' Anzeigen set become rows.
        Dim SList = From S As Schlag In DModell.Grunddaten.Schlaege.SchlagListe.Values Where S.Erntejahr = DModell.AktuellesJahr AndAlso S.Betrieb Is DModell.AktuellerBetrieb AndAlso S.Anzeigen
        ' Grouping by main crop yields one entry per distinct crop and is used only to build the
        ' crop list below.
        Dim Kulturgruppen = From s As Schlag In SList Group s By s.Hauptkultur Into Group
        For Each S As Schlag In SList
            If S.Hauptkultur.Kulturgruppe.KulturKategorie.Key = "X" Then
                Continue For
            Else
                ' manuell
                Dim SH As New vmBedarfSchlagHand With {.Schlag = S, .Bedarf = New Datenmodel.GrundDaten.DungBedarfswerte.DuengeBedarf(DModell.Grunddaten.DuengeBedarfsWerte) With {.Schlag = S, .DuengeModell = DirectCast(DModell.Stammdaten.DuengeModell.GetElement(0), DuengeModell)}}
                ' Each time a row's validation runs, the parent recomputes its overall DatenOK.
                AddHandler SH.Auswahl, AddressOf AuswahlPrüfen
                SchlagListe.Add(SH)
            End If
        Next

        ' This placeholder crop, matched by its name in KulturenFilter, shows all rows; assigning
        ' it through the property also installs the filter on SchlagView.
        AktuelleKultur = New GrundDaten.Kulturen.Kultur(Nothing) With {.Name = "Alle"}
        KulturListe.Add(AktuelleKultur)

        ' Liste der Kulturen
        For Each KG In Kulturgruppen
            ' Uses the same exclusion as the row loop, so every listed crop has at least one row.
            If KG.Hauptkultur.Kulturgruppe.KulturKategorie.Key = "X" Then
                Continue For
            Else
                KulturListe.Add(KG.Hauptkultur)
            End If
        Next


        Return New ucHanderfassung With {.DataContext = Me}
    End Function

    Public Overrides Sub Show()
        MyBase.Show()

        ' GetControl builds the content again on each call to Show; ShowDialog blocks until Close
        ' runs or the user closes the window.
        fLeer = New fwpContainerWindow With {.Owner = DModell.MainWindow, .Content = GetControl, .Title = "Bedarfswerte von manuell erfassen"}
        fLeer.ShowDialog()
    End Sub

    Public Overrides Sub Speichern()
        ' Only rows visible under the current crop filter are saved.
        For Each S As vmBedarfSchlagHand In SchlagView
            ' Rows without a date, or with neither N nor P above zero, are skipped.
            If S.HatWerte Then
                S.Bedarf.Speichern(True, True, Nothing)
                S.Schlag.Duegebedarfsrechnugen.Add(S.Bedarf)
                S.Schlag.RefreshDungInfo()
            End If
        Next

        MyBase.Speichern()
        Close()
    End Sub

    ''' <summary>
    ''' Setting fLeer to Nothing turns a second call into a no-op.
    ''' </summary>
    Friend Sub Close()
        If fLeer IsNot Nothing Then
            fLeer.Close()
            fLeer = Nothing
        End If
    End Sub

    Private Class KulturenFilter
        Public RefKultur As GrundDaten.Kulturen.Kultur

        Public Sub New()

        End Sub

        Public Function Filter(item As Object) As Boolean
            ' Matching "Alle" by name means that any crop with that name shows every row.
            If RefKultur.Name = "Alle" Then Return True
            Dim KonzBez As vmBedarfSchlagHand
            KonzBez = TryCast(item, vmBedarfSchlagHand)
            If KonzBez Is Nothing Then
                Return False
            Else
                ' Reference comparison, so the crop object must be the same one the field holds.
                Return KonzBez.Schlag.Hauptkultur Is RefKultur
            End If
        End Function
    End Class

    Public Property AktuelleKultur As GrundDaten.Kulturen.Kultur
        Get
            Return _AktuelleKultur
        End Get
        Set(value As GrundDaten.Kulturen.Kultur)
            _AktuelleKultur = value
            KulturFilter.RefKultur = _AktuelleKultur
            ' Assigning the predicate makes the view re-filter immediately.
            SchlagView.Filter = New Predicate(Of Object)(AddressOf KulturFilter.Filter)
        End Set
    End Property
    ''' <summary>
    ''' bOK ends True only if every currently visible row passes; rows hidden by the filter are
    ''' ignored.
    ''' </summary>
    Private Sub AuswahlPrüfen()
        bOK = True
        For Each s As vmBedarfSchlagHand In SchlagView
            If Not s.DatenOK Then bOK = False
        Next
        OnPropertyChanged("DatenOK")
    End Sub

    Public ReadOnly Property DatenOK As Boolean
        Get
            Return bOK
        End Get
    End Property

    Public Property KulturListe As New List(Of GrundDaten.Kulturen.Kultur)
    Public Property SchlagListe As New ObjectModel.ObservableCollection(Of vmBedarfSchlagHand)
    Public Property SchlagView As New ListCollectionView(SchlagListe)
    Public Property AktuellerSchlag As vmBedarfSchlagHand

    Public Sub OnUebertragen()
        ' Copying needs a selected row that has both a date and an N demand.
        If AktuellerSchlag IsNot Nothing AndAlso AktuellerSchlag.Datum.HasValue AndAlso AktuellerSchlag.Bedarf.NBedarf.HasValue Then
            For Each S As vmBedarfSchlagHand In SchlagView
                If S Is AktuellerSchlag Then Continue For
                S.Datum = AktuellerSchlag.Datum
                S.Bedarf.Nmin = AktuellerSchlag.Bedarf.Nmin
                ' The source's NBedarf goes straight into NBedarf100, without the 1.25 scaling
                ' that the NBedarf setter applies for nitrate areas.
                S.Bedarf.NBedarf100 = AktuellerSchlag.Bedarf.NBedarf
                S.Bedarf.PBedarf = AktuellerSchlag.Bedarf.PBedarf
                S.Bedarf.KBedarf = AktuellerSchlag.Bedarf.KBedarf
                S.Bedarf.MgBedarf = AktuellerSchlag.Bedarf.MgBedarf
                S.Bedarf.AbfuhrP = AktuellerSchlag.Bedarf.AbfuhrP
                S.Bedarf.AbfuhrK = AktuellerSchlag.Bedarf.AbfuhrK
                S.Bedarf.AbfuhrMg = AktuellerSchlag.Bedarf.AbfuhrMg
                S.RefreshBedarf()
            Next
        End If
    End Sub
End Class

Public Class vmBedarfSchlagHand
    Inherits ViewModellMaster
    Implements IDataErrorInfo
    Public Event Auswahl()
    Public Property Schlag As Schlag
    Public Property Bedarf As Datenmodel.GrundDaten.DungBedarfswerte.DuengeBedarf
    Public Property Datum As Date?
        Get
            Return _Datum
        End Get
        Set(value As Date?)
            _Datum = value
            ' Clearing the date clears only _Datum; Bedarf keeps its last date.
            If value.HasValue Then Bedarf.Datum = value
        End Set
    End Property
    Public Property NBedarf As Integer?
        Get
            Return Bedarf.NBedarf
        End Get
        Set(value As Integer?)
            ' In a nitrate area, entering 160 stores 200 as NBedarf100 and sets Reduzierung to 80.
            ' A Nothing value stays Nothing.
            If Schlag.Nitratgebiet Then
                Bedarf.NBedarf100 = value * 1.25
                Bedarf.Reduzierung = 80
            Else
                Bedarf.NBedarf100 = value
            End If
        End Set
    End Property
    Public Property PBedarf As Integer?
        Get
            Return Bedarf.PBedarf
        End Get
        Set(value As Integer?)
            Bedarf.PBedarf = value
        End Set
    End Property
    ''' <summary>
    ''' These flags are set by the Item indexer as binding validates each column, so DatenOK
    ''' reflects the last validation.
    ''' </summary>
    Private bDatum As Boolean
    Private bNBed As Boolean
    Private bPBed As Boolean
    Private _Datum As Date?

    ''' <summary>
    ''' With a date, at least one of N or P must be filled. Without a date, both must be empty. For
    ''' example, date plus P gives True, while N without a date gives False.
    ''' </summary>
    Public Function DatenOK() As Boolean
        If bDatum Then
            Return bDatum And (bNBed Or bPBed)
        Else
            Return bNBed = False And bPBed = False
        End If
    End Function

    ''' <summary>
    ''' Validating one column raises PropertyChanged for the related columns, so their error
    ''' messages refresh too.
    ''' </summary>
    Default Public ReadOnly Property Item(columnName As String) As String Implements IDataErrorInfo.Item
        Get
            Dim Msg As String = ""
            Select Case columnName
                Case "Datum"
                    If Datum.HasValue Then
                        bDatum = True
                        ' When N and P are both already filled, no further notifications are
                        ' raised.
                        If bNBed And bPBed Then Exit Select
                        OnPropertyChanged("NBedarf")
                        OnPropertyChanged("PBedarf")
                    Else
                        bDatum = False
                        If NBedarf.HasValue Or PBedarf.HasValue Then
                            Msg = "Datum wählen"
                        End If
                    End If

                Case "NBedarf"
                    If NBedarf.HasValue Then
                        bNBed = True
                        If Not bDatum Then OnPropertyChanged("Datum")
                        If Not bPBed Then OnPropertyChanged("PBedarf")
                    Else
                        bNBed = False
                        If Datum.HasValue And Not bPBed Then
                            Msg = "Wert erforderlich"
                        End If
                    End If

                Case "PBedarf"
                    If PBedarf.HasValue Then
                        bPBed = True
                        If Not bDatum Then OnPropertyChanged("Datum")
                        If Not bNBed Then OnPropertyChanged("NBedarf")
                    Else
                        bPBed = False
                        If Datum.HasValue And Not bNBed Then
                            Msg = "Wert erforderlich"
                        End If
                    End If
            End Select
            ' Raised on every validation call, whichever column it was for.
            RaiseEvent Auswahl()
            Return Msg
        End Get
    End Property

    Public ReadOnly Property [Error] As String Implements IDataErrorInfo.[Error]
        Get
            Return ""
        End Get
    End Property

    Public Sub RefreshBedarf()
        OnPropertyChanged("Bedarf")
        OnPropertyChanged("Datum")
    End Sub

    Public Function HatWerte() As Boolean
        ' AndAlso binds tighter than OrElse, so this is (N>0 or P>0) and a date. N=0 and P=30 with
        ' a date gives True.
        Return (Bedarf.NBedarf.HasValue AndAlso Bedarf.NBedarf > 0 OrElse Bedarf.PBedarf.HasValue AndAlso Bedarf.PBedarf > 0) AndAlso Datum.HasValue

    End Function
End Class
End Namespace
