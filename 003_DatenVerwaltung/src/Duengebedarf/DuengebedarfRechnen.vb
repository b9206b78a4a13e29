' A view model that computes fertiliser demand for one field or a batch of fields. It picks a
' calculator class from the active model's Id and relays that calculator's events with itself as
' sender. Batch runs start from SammelRechnung(Jahr): it fills SchlagListe, sets AktuellerUmfang
' (which rebuilds KulturenListe grouped by main crop) and shows the selection dialog. The fields
' gathered for the chosen mode are then handed to SammelRechnung(List). The IDataErrorInfo indexer
' keeps the bModell and bKGewählt flags that DatenOK combines for the dialog's bindings.
Imports Datenmodel
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.Saetze
Imports Datenmodel.GrundDaten.DungBedarfswerte
Imports Datenmodel.Stammdaten.DuengeModelle
Imports System.Windows.Data
Imports DatenVerwaltung.Duengebedarf

Namespace Duengebedarf

Public Class DuengebedarfRechnen : Inherits ViewModellMaster
    Implements System.ComponentModel.IDataErrorInfo

    ''' <summary>
    ''' Raised when a single calculation is refused for lack of an Nmin value and the user agrees to
    ''' enter one now.
    ''' </summary>
    Public Event NminErfassen(sender As Object, Schlag As Schlaege.Schlag)

    ''' <summary>
    ''' Used as the ModellView predicate. It keeps only active models whose Id is zero or greater.
    ''' </summary>
    Private Class DüngeModellFilter
        Public Function Filter(item As Object) As Boolean
            Dim Modell As DuengeModell = TryCast(item, DuengeModell)
            Return (Modell IsNot Nothing _
                    AndAlso Modell.Id >= 0 _
                    AndAlso Modell.Aktiv)
        End Function
    End Class

    ''' <summary>
    ''' The filter is installed in the constructor, not here.
    ''' </summary>
    Public Property ModellView As New ListCollectionView(DModell.Stammdaten.DuengeModell.GetList)

    Private _AktuellesModell As DuengeModell

    Public Property AktuellesModell As DuengeModell
        Get
            Return _AktuellesModell
        End Get
        Set(value As DuengeModell)
            ' value must not be Nothing, because its Id is read right away to decide
            ' ZeigeSpeichern.
            _AktuellesModell = value
            OnPropertyChanged("AktuellesModell")
            ' The save option is shown only while the BY model is selected.
            ZeigeSpeichern = _AktuellesModell.Id = DuengungsModelle.BY
            OnPropertyChanged("ZeigeSpeichern")
        End Set
    End Property
    Public Property ErgebnissSpeichern As Boolean = True
    Public Property ZeigeSpeichern As Boolean

    ''' <summary>
    ''' Returns the calculator after it has run, or Nothing if the Nmin check fails, no model is
    ''' confirmed, or the model Id has no calculator.
    ''' </summary>
    Public Function EinzelRechnung(Schlag As Schlaege.Schlag, Satz As Satz) As DuengebedarfMaster

        ' Fields whose main crop is Futterbau may be calculated without a current Nmin value.
        ' Every other crop stops here.
        If Schlag.AktuellerNmin Is Nothing AndAlso Not Schlag.Hauptkultur.Futterbau Then
            If MsgBox("Für eine Düngebedarfsberechnung ist ein Nmin-Wert erforderlich." & vbNewLine & vbNewLine &
                      "Soll jetzt der Nmin-Wert erfasst werden?",
                         MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "ProFlura") = MsgBoxResult.Yes Then
                RaiseEvent NminErfassen(Me, Schlag)
            End If
            Return Nothing
        End If

        ' ModellErmitteln is called without Mehrfach, so a model Id of -1 in the settings always
        ' opens the model dialog first.
        If ModellErmitteln() Then
            ' Clearing the WithEvents field first means an Id with no matching case leaves no
            ' calculator from an earlier run attached.
            BedarfRechner = Nothing
            Select Case AktuellesModell.Id
                Case DuengungsModelle.BWonline
                    BedarfRechner = New BedarfBW()
                Case DuengungsModelle.BY
                    BedarfRechner = New BedarfBY()
                Case DuengungsModelle.HE
                    BedarfRechner = New BedarfHE()
                Case DuengungsModelle.RLP
                    BedarfRechner = New BedarfRLP()
                ' This Id creates no calculator, so the check below returns Nothing.
                Case DuengungsModelle.BW

            End Select
            If BedarfRechner Is Nothing Then Return Nothing
            ' Whether the calculator writes its results follows ErgebnissSpeichern, which starts
            ' as True.
            BedarfRechner.SchreibeErgensisse = ErgebnissSpeichern
            BedarfRechner.EinzelRechnung(Schlag, Satz)
            Return BedarfRechner
        Else
            Return Nothing
        End If

    End Function

    Private _RefDataBW As ReferenzdatenBW

    Public ReadOnly Property ReferenzDataBW As ReferenzdatenBW
        Get
            ' Created on first read and reused after that.
            If _RefDataBW Is Nothing Then _RefDataBW = New ReferenzdatenBW
            Return _RefDataBW
        End Get
    End Property

    Public ReadOnly Property HatModell As Boolean
        Get
            ' Reading this property also resets AktuellesModell from the settings and so raises
            ' its change notifications. A model with Id 0 counts as no model.
            AktuellesModell = DModell.AktuelleSettings.DuengeModell
            Return AktuellesModell.Id > 0
        End Get
    End Property


#Region "IDataErrorInfo Datenprüfung"


    Default Public ReadOnly Property Item(columnName As String) As String _
        Implements System.ComponentModel.IDataErrorInfo.Item
        Get
            ' An empty string tells the binding the column is valid.
            Dim result As String = ""

            Select Case columnName
                Case NameOf(AktuellesModell)
                    ' Ids of zero or less count as not chosen.
                    If AktuellesModell.Id > 0 Then
                        bModell = True
                    Else
                        bModell = False
                        result = "Modell wählen"
                    End If

                Case NameOf(Kulturzahl)
                    If Kulturzahl > 0 Then
                        bKGewählt = True
                    Else
                        bKGewählt = False
                        result = "Kultur wählen"
                    End If
            End Select

            ' Each validation may change one of the flags, so DatenOK is announced again after
            ' every column check.
            OnPropertyChanged("DatenOK")
            Return result
        End Get
    End Property
    Private bModell As Boolean
    Private bKGewählt As Boolean
    Public ReadOnly Property DatenOK As Boolean
        Get
            ' Both flags are needed unless every first crop is taken. For example, with bModell
            ' True, mode ErstkulturenWählen and Kulturzahl 0, bKGewählt is False and DatenOK is
            ' False.
            Return bModell And (AktuellerUmfang = AuswahlModus.AlleErstkulturen OrElse bKGewählt)
        End Get
    End Property

    Public ReadOnly Property [Error] As String _
        Implements System.ComponentModel.IDataErrorInfo.Error
        Get
            Return String.Empty
        End Get
    End Property
#End Region


    'Sammelrechnung
    Private Class SchlaegeFilter
        ''' <summary>
        ''' Left False in this class, so the filter keeps only displayed fields with NutzNummer 0.
        ''' </summary>
        Public NurZweite As Boolean
        Public Function Filter(item As Object) As Boolean
            Dim wSchlag As vmSchlagWahl = TryCast(item, vmSchlagWahl)

            If NurZweite Then
                Return (wSchlag IsNot Nothing AndAlso wSchlag.Schlag.Anzeigen AndAlso wSchlag.Schlag.NutzNummer > 0)
            Else
                Return (wSchlag IsNot Nothing AndAlso wSchlag.Schlag.Anzeigen AndAlso wSchlag.Schlag.NutzNummer = 0)
            End If

        End Function
    End Class
    Private SchlagFilter As New SchlaegeFilter()
    Public SchlagListe As New ObjectModel.ObservableCollection(Of vmSchlagWahl)
    Public Property SchlagView As ListCollectionView = New ListCollectionView(SchlagListe)

    Private _AktuellerUmfang As AuswahlModus = AuswahlModus.AlleErstkulturen

    ''' <summary>
    ''' Fields of the given year and the current farm are listed as preselected. Setting
    ''' AktuellerUmfang to ErstkulturenWählen then builds the crop list before the dialog opens.
    ''' </summary>
    Public Sub SammelRechnung(Jahr As Integer)

        Dim Sch As Schlaege.Schlag
        Dim Schläge = From S As Schlaege.Schlag In DModell.Grunddaten.Schlaege.SchlagListe.Values
                      Where S.Anzeigen AndAlso S.Erntejahr = Jahr AndAlso S.Betrieb Is DModell.AktuellerBetrieb
        SchlagListe.Clear()
        For Each Sch In Schläge
            SchlagListe.Add(New vmSchlagWahl With {.Schlag = Sch, .Gewaehlt = True})
        Next
        AktuellerUmfang = AuswahlModus.ErstkulturenWählen

        Dim wSchlagwahl As New fwpSammelSchlagWahl
        wSchlagwahl.Owner = DModell.MainWindow
        wSchlagwahl.DataContext = Me
        ' The mode set when the dialog closes decides how the field list is built.
        If wSchlagwahl.ShowDialog Then
            Dim liste As New List(Of Schlaege.Schlag)
            If _AktuellerUmfang = AuswahlModus.AlleErstkulturen Then
                ' In this mode, every displayed first-crop field (NutzNummer 0) from SchlagListe
                ' is taken.
                SchlagView.Filter = New Predicate(Of Object)(AddressOf SchlagFilter.Filter)
                Dim S As vmSchlagWahl
                For Each S In SchlagView
                    liste.Add(S.Schlag)
                Next
            Else
                Dim k As VmKultur
                For Each k In KulturenListe
                    If k.Gewaehlt Then
                        Dim Schlg As IEnumerable(Of Schlaege.Schlag)
                        ' Otherwise the fields of each ticked crop are queried again: NutzNummer 0
                        ' for first crops, above 0 for later uses.
                        If _AktuellerUmfang = AuswahlModus.ErstkulturenWählen Then
                            Schlg = From S As Schlaege.Schlag In DModell.Grunddaten.Schlaege.SchlagListe.Values
                                    Where S.Anzeigen AndAlso S.Erntejahr = Jahr AndAlso S.Betrieb Is DModell.AktuellerBetrieb _
                                    AndAlso S.Hauptkultur Is k.Kultur AndAlso S.NutzNummer = 0
                        Else
                            Schlg = From S As Schlaege.Schlag In DModell.Grunddaten.Schlaege.SchlagListe.Values
                                    Where S.Anzeigen AndAlso S.Erntejahr = Jahr AndAlso S.Betrieb Is DModell.AktuellerBetrieb _
                                    AndAlso S.Hauptkultur Is k.Kultur AndAlso S.NutzNummer > 0
                        End If

                        Dim ss As Schlaege.Schlag
                        For Each ss In Schlg
                            liste.Add(ss)
                        Next
                    End If
                Next
            End If

            SammelRechnung(liste)
        End If

    End Sub

    ''' <summary>
    ''' Copies the observable collection into a List and runs the same batch path.
    ''' </summary>
    Public Sub SammelRechnung(Schläge As ObjectModel.ObservableCollection(Of Schlaege.Schlag))
        Dim liste As New List(Of Schlaege.Schlag)
        Dim S As Schlaege.Schlag
        For Each S In Schläge
            liste.Add(S)
        Next
        SammelRechnung(liste)
    End Sub

    Public Property AktuellerUmfang As AuswahlModus
        Get
            Return _AktuellerUmfang
        End Get
        Set(value As AuswahlModus)
            _AktuellerUmfang = value
            ' The Boolean gets the enum's value converted, so any mode other than the one with
            ' value 0 shows the field selection.
            ZeigeSchlagwahl = _AktuellerUmfang
            OnPropertyChanged("ZeigeSchlagwahl")
            ' The crop list is rebuilt from scratch. AuswahlPrüfen then resets Kulturzahl to 0
            ' before the new groups are added.
            KulturenListe.Clear()
            AuswahlPrüfen()
            Dim Gruppierung
            Select Case _AktuellerUmfang
                Case AuswahlModus.ErstkulturenWählen
                    ' Grouped by main crop and ordered by crop name, using DModell.AktuellesJahr
                    ' rather than the year passed to SammelRechnung.
                    Gruppierung = From Schlag As Schlaege.Schlag In DModell.Grunddaten.Schlaege.SchlagListe.DataCollection
                                  Where Schlag.Anzeigen AndAlso Schlag.Erntejahr = DModell.AktuellesJahr _
                                        AndAlso Schlag.Betrieb Is DModell.AktuellerBetrieb _
                                        AndAlso Schlag.NutzNummer = 0
                                  Order By Schlag.Hauptkultur.Name Group Schlag By
                                      Hauptkultur = Schlag.Hauptkultur Into Group

                Case AuswahlModus.WeiterNutzungeWählen
                    Gruppierung = From Schlag As Schlaege.Schlag In DModell.Grunddaten.Schlaege.SchlagListe.DataCollection
                                  Where Schlag.Anzeigen AndAlso Schlag.Erntejahr = DModell.AktuellesJahr _
                                        AndAlso Schlag.Betrieb Is DModell.AktuellerBetrieb _
                                        AndAlso Schlag.NutzNummer > 0
                                  Order By Schlag.Hauptkultur.Name Group Schlag By
                                      Hauptkultur = Schlag.Hauptkultur Into Group
            End Select
            ' Gruppierung stays Nothing for any mode without a query here, for example
            ' AlleErstkulturen, and the list then stays empty.
            If Not Gruppierung Is Nothing Then
                For Each gruppe In Gruppierung
                    Dim K As New VmKultur With {.Kultur = gruppe.Hauptkultur}
                    ' Each crop entry reports its tick changes, so Kulturzahl stays current.
                    AddHandler K.AuswahlGeaendert, AddressOf AuswahlPrüfen
                    ' Crops whose category key is "X" are left out of the list.
                    If Not gruppe.Hauptkultur.KulturGruppe.KulturKategorie.Key = "X" Then KulturenListe.Add(K)
                Next
            End If
        End Set
    End Property

    Public Property Kulturzahl As Integer

    Private Sub AuswahlPrüfen()
        ' For example, three listed crops with two ticked give Kulturzahl 2, which clears the
        ' "Kultur wählen" error.
        Kulturzahl = (From K As VmKultur In KulturenListe Where K.Gewaehlt).Count
        OnPropertyChanged("Kulturzahl")
    End Sub

    Public Property KulturenListe As New ObjectModel.ObservableCollection(Of VmKultur)
    Public Property ZeigeSchlagwahl As Boolean

    Private ModellFilter As New DüngeModellFilter()

    ''' <summary>
    ''' The filter is attached before the model is read from the settings, so the view is filtered
    ''' from the start.
    ''' </summary>
    Public Sub New()
        ModellView.Filter = New Predicate(Of Object)(AddressOf ModellFilter.Filter)
        AktuellesModell = DModell.AktuelleSettings.DuengeModell
    End Sub

    ''' <summary>
    ''' Declared WithEvents, so every new calculator assigned here is wired to the Handles methods
    ''' below.
    ''' </summary>
    Private WithEvents BedarfRechner As DuengebedarfMaster

    Public Sub SammelRechnung(Liste As List(Of Schlaege.Schlag))
        ' Passing True lets an already chosen model with an Id above 0 skip the settings check and
        ' dialog.
        If ModellErmitteln(True) Then
            BedarfRechner = Nothing
            Select Case AktuellesModell.Id
                Case DuengungsModelle.BWonline
                    BedarfRechner = New BedarfBW()
                Case DuengungsModelle.BY
                    BedarfRechner = New BedarfBY()
                Case DuengungsModelle.HE
                    BedarfRechner = New BedarfHE()
                Case DuengungsModelle.RLP
                    BedarfRechner = New BedarfRLP()
                Case DuengungsModelle.BW


            End Select
            If BedarfRechner Is Nothing Then Exit Sub
            ' Results come back only through the relayed events, not through a return value.
            BedarfRechner.SammelRechnung(Liste)
        End If
    End Sub

    ''' <summary>
    ''' Returns True at once for batch calls with a chosen model. Otherwise it asks only when the
    ''' settings model Id is -1, and the dialog's result (bound to this instance) decides. Any other
    ''' settings Id returns True.
    ''' </summary>
    Public Function ModellErmitteln(Optional Mehrfach As Boolean = False) As Boolean

        If Mehrfach AndAlso AktuellesModell.Id > 0 Then Return True

        If DModell.AktuelleSettings.DuengeModell.Id = -1 Then
            Dim ModellWahl As New fwpModellWahl
            ModellWahl.DataContext = Me
            ' The dialog result is a nullable Boolean, and its Value is returned directly.
            Return ModellWahl.ShowDialog.Value
        Else
            Return True
        End If

    End Function


    Public Event ShwoErtragswerte(sender As Object)
    ''' <summary>
    ''' Each handler below forwards the calculator's event with this view model as sender, so
    ''' listeners need not know which calculator ran.
    ''' </summary>
    Private Sub BedarfRechner_ShoWErtragsWerte() Handles BedarfRechner.ShoWErtragsWerte
        RaiseEvent ShwoErtragswerte(Me)
    End Sub

    Public Event DuengerdatenUnvollstaendig(sender As Object, DML As List(Of Datenmodel.Betriebsmittel.WirtschaftsDuenger))
    ''' <summary>
    ''' Passes on the list of farm manures whose data the calculator found incomplete.
    ''' </summary>
    Private Sub BedarfRechner_DuengerdatenUnvollstaendig(sender As Object, DML As List(Of Datenmodel.Betriebsmittel.WirtschaftsDuenger)) Handles BedarfRechner.DuengerdatenUnvollstaendig
        RaiseEvent DuengerdatenUnvollstaendig(Me, DML)
    End Sub

    Public Event Fertig(sender As Object, result As Ergebnis)
    Private Sub BedarfRechner_Fertig(sender As Object, result As Ergebnis) Handles BedarfRechner.Fertig
        RaiseEvent Fertig(Me, result)
    End Sub


    ''' <summary>
    ''' Aktuell and Gesamt are passed through unchanged from the calculator.
    ''' </summary>
    Public Event Fortschritt(sender As Object, Meldung As String, Aktuell As Integer, Gesamt As Integer)
    Private Sub BedarfRechner_Fortschritt(sender As Object, Meldung As String, Aktuell As Integer, Gesamt As Integer) Handles BedarfRechner.Fortschritt
        RaiseEvent Fortschritt(Me, Meldung, Aktuell, Gesamt)
    End Sub

    Public Event RechenErgebnis(sender As Object, value As Datenmodel.GrundDaten.DungBedarfswerte.DuengeBedarf)
    Private Sub BedarfRechner_RechenErgebnis(sender As Object, value As Datenmodel.GrundDaten.DungBedarfswerte.DuengeBedarf) Handles BedarfRechner.RechenErgebnis
        RaiseEvent RechenErgebnis(Me, value)
    End Sub


End Class
End Namespace
