' Fills read-only copies of Excel templates, one exporter class for each export kind, either on a
' background task or on the calling thread. The public Exportieren overloads collect a date range,
' a lease or the employee scope from dialogs or a ZeitModell, then hand everything to
' _Exportieren. ExportierenSync and ExportierenAsync call _Exportieren directly and show no range
' dialog. _Exportieren raises a start progress event and opens the template through OpenExcel,
' which records the Excel instance for the current thread. It then lets the exporter write, makes
' that instance visible and raises the completion events, while exporter progress arriving through
' EExport is relayed as AusgabeFortschritt.
Imports Datenmodel.GrundDaten
Imports System.IO
Imports Datenmodel
Imports Datenmodel.GrundDaten.Betriebe
Imports Datenmodel.GrundDaten.Schlaege
Imports Datenmodel.GrundDaten.Kulturen
Imports ImExport.ExportExcel.Schlagbilanz
Imports Aufgaben.Maschineneinsatz
Imports Aufgaben.Oekonomik
Imports Datenmodel.GrundDaten.Bodenuntersuchungen
Imports ImExport.ExportExcel.ObstAnbauplanung
Imports Aufgaben
Imports Datenmodel.Aufzeichnungen.Naehrstoffe

Namespace ExportExcel
Public Class ExportToExcel
    Inherits ViewModelMaster

    ''' <summary>
    ''' Raised once at the end of every _Exportieren call, even after a caught exception, on
    ''' whichever thread ran the export, so a background-task caller receives it away from its own
    ''' thread.
    ''' </summary>
    Public Event AusgabeErfolgt(value As ExportModus)
    ''' <summary>
    ''' Akutell and Gesamt are -1 and -1 at the start of an export and 0 and 0 at its end; values in
    ''' between come only from EExport.Progress.
    ''' </summary>
    Public Event AusgabeFortschritt(sender As Object, Akutell As Integer, Gesamt As Integer, Name As String)

    Private WithEvents _WTagebuch As Weidetagebuch
    Private WithEvents _NaehStJahr As NaehrstoffJahr
    ''' <summary>
    ''' Assigned only for SchlagBilanz and Oekonomik, so only those two exports report intermediate
    ''' progress through EExport_Progress.
    ''' </summary>
    Private WithEvents EExport As ExcelExportMaster

    ''' <summary>
    ''' Holds the Application created by the latest OpenExcel call on any thread.
    ''' </summary>
    Private Excel As Object
    ''' <summary>
    ''' Per-thread slot, so that parallel exports on different pool threads each make visible the
    ''' instance they opened themselves.
    ''' </summary>
    Private ReadOnly ExcelJeThread As New System.Threading.ThreadLocal(Of Object)

    Public Sub Exportieren(ByVal Modus As ExportModus, ByVal Zeiten As ZeitModell,
                           Optional Data1 As Object = Nothing, Optional Data2 As Object = Nothing)
        Dim von As Object = Nothing
        Dim Bis As Object = Nothing

        ' The dialog's dates go on for Festlegen and for the current year (its default scope),
        ' which the exporters filter as a date range; otherwise Von and Bis stay Nothing.
        If Zeiten.Umfang = ExportUmfang.Festlegen OrElse Zeiten.Umfang = ExportUmfang.AktuellesJahr Then
            von = Zeiten.Von
            Bis = Zeiten.Bis
        End If
        ' For Mitarbeiter the whole ZeitModell replaces Data1, so the employee exporter gets scope
        ' and dates together; any Data1 the caller passed is dropped.
        If Modus = ExportModus.Mitarbeiter Then
            Data1 = Zeiten
        End If
        ' Started without waiting: the sub returns before the workbook is written, and the caller
        ' learns the outcome only through the events.
        Dim taskA As Task(Of Integer) = Task.Run(Function() _Exportieren(Modus, Zeiten.Umfang, Data1, von, Bis, Data2))
    End Sub

    Public Sub Exportieren(ByVal Modus As ExportModus, Optional ByVal Zeitraum As ExportUmfang = ExportUmfang.Undefiniert,
                           Optional ByVal Datenobjekt As Object = Nothing, Optional ByVal Datenobjekt2 As Object = Nothing)
        Dim von As Object = Nothing
        Dim Bis As Object = Nothing
        ' Only Festlegen asks for a range; cancelling it ends the export before any task starts,
        ' and for the other scopes Von and Bis are passed as Nothing.
        If Zeitraum = ExportUmfang.Festlegen Then
            Dim zr As New VmZeitraum
            If zr.ShowZeitraumwahl Then
                von = zr.Von.Value
                Bis = zr.Bis.Value
            Else
                Exit Sub
            End If
        End If
        ' The lease dialog without a given lease is a window too, so it is shown here as well.
        If Modus = ExportModus.PachtVertrag AndAlso Datenobjekt Is Nothing Then
            Dim PV As New vmPachtvertrag
            If Not PV.ShowPachtvertrag Then Exit Sub
            ' The confirmed dialog model becomes the data object, so PachtvertragAusgeben takes
            ' its Else branch and does not show the dialog a second time.
            Datenobjekt = PV
        End If

        Dim taskA As Task(Of Integer) = Task.Run(Function() _Exportieren(Modus, Zeitraum, Datenobjekt, von, Bis, Datenobjekt2))

    End Sub

    ''' <summary>
    ''' Runs on the calling thread and passes no Von or Bis, so Festlegen gets no range here; a
    ''' PachtVertrag call without a data object still opens the lease dialog from inside
    ''' PachtvertragAusgeben.
    ''' </summary>
    Public Function ExportierenSync(ByVal Modus As ExportModus, Optional ByVal Zeitraum As ExportUmfang = ExportUmfang.Undefiniert,
                           Optional ByVal Datenobjekt As Object = Nothing) As Integer

        Return _Exportieren(Modus, Zeitraum, Datenobjekt)

    End Function
    Private Function _Exportieren(ByVal Modus As ExportModus, Optional ByVal Zeitraum As ExportUmfang = ExportUmfang.Undefiniert,
                           Optional ByVal Datenobjekt As Object = Nothing, Optional ByVal Von As Object = Nothing,
                                     Optional Bis As Object = Nothing, Optional DataObjekt2 As Object = Nothing) As Integer

        RaiseEvent AusgabeFortschritt(Me, -1, -1, Modus.ToString)
        ' Cleared so that a pool thread reused from an earlier export does not show that export's
        ' instance again when this mode opens no workbook, for example an empty grazing log or a
        ' cancelled lease.
        ExcelJeThread.Value = Nothing

        Try
            Select Case Modus
                Case ExportModus.SchlagListe
                    ' As in most cases, the exporter does its writing in its constructor; the
                    ' local variable is not used afterwards.
                    Dim E As New SchlagListe(OpenExcel("Schläge.xls").sheets("Tabelle1"), Datenobjekt)

                Case ExportModus.MaschinenListe
                    Dim E As New MaschinenListe(OpenExcel("Maschinenliste.xls").Sheets("Maschinen"))

                Case ExportModus.MaschinenEinsatz
                    Dim E As New MaschinenEinsatz(OpenExcel("Einsatz.xls").Sheets("Maschinen"), Zeitraum, Von, Bis)

                Case ExportModus.BetriebsmittelDetail
                    Dim e As New Betriebsmittel(OpenExcel("Betriebsmittel.xls").Sheets("Tabelle1"), Datenobjekt)

                Case ExportModus.Weidetagebuch
                    _WTagebuch = New Weidetagebuch
                    ' With no grazing recorded only a message box appears and no workbook is
                    ' opened, so the per-thread slot stays Nothing and no Excel window is shown.
                    If _WTagebuch.BWeid.Count = 0 Then
                        MsgBox("Keine Beweidung dokumnetiert", 0 + 64, "ProFlura")
                    Else
                        _WTagebuch.SetWorkBook(OpenExcel("WeideTagebuch.xls").Sheets("Beweidung"))
                    End If

                Case ExportModus.SchlagBilanz
                    Dim SB As New SchlagBilanz
                    EExport = SB

                    ' A Kultur goes in as the second argument; any other value, including Nothing,
                    ' goes in as the third.
                    If TypeOf Datenobjekt Is Kultur Then
                        SB.Open(OpenExcel("NPKMg_ProFlura20.xls"), Datenobjekt, Nothing)
                    Else
                        SB.Open(OpenExcel("NPKMg_ProFlura20.xls"), Nothing, Datenobjekt)
                    End If

                Case ExportModus.Anbauplanung
                    Dim E As New Anbauplanung(OpenExcel("Ausgabe_FF.xls").Sheets("Tabelle1"), Datenobjekt)

                Case ExportModus.Erfassungsblatt
                    Dim E As New Erfassungsblatt(OpenExcel("Erfassung.xls").Sheets("Erfassung"), Datenobjekt)

                Case ExportModus.BetriebsmittelMonatsbestand
                    Dim E As New Monatsbestand(OpenExcel("Bestand.xls").Sheets("Tabelle1"), Datenobjekt)

                Case ExportModus.FlurstueckSchlag
                    Dim E As New FlurstueckSchlaege(OpenExcel("FlurstückeSchläge.xlsx").Sheets("Tabelle1"))

                Case ExportModus.SchlagFlurstueck
                    Dim E As New SchlagMitFlurstueck(OpenExcel("SchlägeFlurstücke.xlsx").Sheets("Tabelle1"), Datenobjekt)

                Case ExportModus.Aussaat
                    Dim E As New Aussaat(OpenExcel("ErnteMengen.xls").Sheets("Tabelle1"))
                Case ExportModus.Erntemengen
                    Dim E As New ErnteMengen(OpenExcel("ErnteMengen.xls").Sheets("Tabelle1"))

                Case ExportModus.AnbauUmfang
                    Dim E As New AnbauUmfang(OpenExcel("Anbau.xls").Sheets("Tabelle1"), Datenobjekt)

                Case ExportModus.BetriebsmittelSummen
                    Dim E As New BetriebsmittelSummen(OpenExcel("Betriebsmittel.xls").Sheets("Tabelle1"),
                                                      Zeitraum,
                                                      Von, Bis, Datenobjekt)
                Case ExportModus.PachtVertrag
                    PachtvertragAusgeben(Datenobjekt)

                Case ExportModus.ObstAnbau
                    Dim obst As New ObstAnbau(OpenExcel("Obstanbau.xls").Sheets("Obstanbau"))

                Case ExportModus.ObstGrafikAnbau
                    Dim obst As New ObstSortiment(OpenExcel("Obstsortiment.xls").Sheets("Sortiment"))

                Case ExportModus.ObstPSSorte
                    Dim obst As New ObstSortenPS(OpenExcel("PS auf Sortenebene.xls").Sheets("Tabelle1"), Von, Bis)

                Case ExportModus.GemueseAnbau
                    Dim aG As New GemueseAnbau(OpenExcel("GemüseAnbau.xls").Sheets("Anbau"))

                Case ExportModus.GemueseSatz
                    Dim aG As New GemueseSatz(OpenExcel("GemüseSatzdaten.xls").Sheets("Anbau"))

                Case ExportModus.GemueseFruchtfolge
                    Dim aG As New GemueseFruchtfolge(OpenExcel("GemüseFruchtfolge.xls").Sheets("Tabelle1"))

                Case ExportModus.Oekonomik
                    Dim Sl As List(Of Datenmodel.GrundDaten.Schlaege.Schlag)
                    ' DataObjekt2 ends up as a List(Of Schlag) for the exporter: Nothing selects
                    ' the visible fields of the current year and current farm, and any other
                    ' enumerable is copied item by item.
                    If TypeOf DataObjekt2 Is List(Of Datenmodel.GrundDaten.Schlaege.Schlag) Then

                    Else
                        If DataObjekt2 Is Nothing Then
                            Sl = DModell.Grunddaten.Schlaege.SchlagListe.Values.
                    Where(Function(S) S.Erntejahr = DModell.AktuellesJahr AndAlso
                    S.Betrieb Is DModell.AktuellerBetrieb AndAlso S.Anzeigen = True).ToList
                        Else
                            Sl = New List(Of Schlag)
                            ' Enumeration is late-bound; an item that cannot convert to Schlag
                            ' throws, and the exception is handled by the Catch below.
                            For Each e In DataObjekt2
                                Sl.Add(e)
                            Next
                        End If
                        DataObjekt2 = Sl
                    End If

                    Dim oekExp As New Oekonomik
                    EExport = oekExp
                    ' CBool turns a missing Datenobjekt (Nothing) into False.
                    oekExp.Ausgabe(OpenExcel("Ökonomik_ProFlura.xls"), CBool(Datenobjekt), DataObjekt2)

                Case ExportModus.ExakteSchlagkosten
                    Dim ex As New ExakteKosten(OpenExcel("SchlagÖkonomik.xls").Sheets("Tabelle1"), Datenobjekt, DataObjekt2)
                Case ExportModus.Pacht
                    Dim px = New Pachtuebersicht(OpenExcel("Pachtübersicht.xlsx").Sheets("Tabelle1"))
                Case ExportModus.ErntemengeSchlag
                    Dim sch As New ErntemengSchlag(OpenExcel("ErntemengenSchlag.xlsx").Sheets("Tabelle1"))

                Case ExportModus.ErntemengeSorten
                    Dim sch As New ErntemengeSorten(OpenExcel("ErntemengenSorten.xlsx").Sheets("Tabelle1"))

                Case ExportModus.ObstSortenMitClone
                    Dim sch As New ObstSortenMutantenImAnbau(OpenExcel("ErntemengenSorten.xlsx").Sheets("Tabelle1"))

                Case ExportModus.Bodenuntersuchung
                    Dim Bo As New Bodenuntersuchungen(OpenExcel("Bodenproben.xlsx").Sheets("Tabelle1"))

                Case ExportModus.OhneBodenuntersuchung
                    Dim Bo As New OhneBodenuntersuchung(OpenExcel("Bodenproben.xlsx").Sheets("Tabelle1"))

                Case ExportModus.Naehrstoffejahr
                    ' With no data objects given, CInt yields year 0 and CBool yields False.
                    _NaehStJahr = New NaehrstoffJahr(OpenExcel("Anlage5_Duev.xls").Sheets("Anlage 5 DueV"), CInt(Datenobjekt), CBool(DataObjekt2))
                Case ExportModus.Wasserblatt
                    Dim Ast As New WasserBlatt(OpenExcel("Wasserblatt.xlsx").Sheets("Gesamt"))

                Case ExportModus.Bewaesserung
                    Dim Ast As New Bewaesserung(OpenExcel("Bewaesserung.xls").Sheets("Tabelle1"))

                Case ExportModus.Mitarbeiter
                    Dim Ast As New Mitarbeiter(OpenExcel("Mitarbeiter.xlsx").Sheets("Tabelle1"), Datenobjekt)

                Case ExportModus.StoffStromBuch
                    Dim sb As New Stoffstrombuch(OpenExcel("Stoffbewegungen.xlsx").Sheets("Tabelle1"), CInt(Datenobjekt))

                Case ExportModus.GemuseSortenAnbau
                    Dim gma As New GemueseSorten(OpenExcel("Stoffbewegungen.xlsx").Sheets("Tabelle1"))

                Case ExportModus.GemuseAberntung
                    Dim gma As New Aberntung(OpenExcel("Aberntung.xlsx").Sheets("Tabelle1"))

                Case ExportModus.SymedexAnbau
                    Dim ma As New Symedexanbau(OpenExcel("MeldeListe.xlsx").Sheets("Tabelle1"))
            End Select


        Catch ex As Exception
            ' The error is reported and execution carries on, so the visibility step and both
            ' completion events still run, possibly showing a partly filled workbook.
            Datenmodel.Print.FehlerWindow(ex, "ImExport -> ExportToExcel -> _Exportieren", 81, False, Nothing)
        End Try
        ' Excel is only made visible after the exporter has written the sheet. Only the
        ' instance opened during this call on this thread is shown.
        If ExcelJeThread.Value IsNot Nothing Then
            ExcelJeThread.Value.Visible = True
        End If

        RaiseEvent AusgabeErfolgt(Modus)
        RaiseEvent AusgabeFortschritt(Me, 0, 0, Modus.ToString)
        ' The result is only the numeric value of Modus, for example 0 for the first enum member,
        ' not a count of exported rows.
        Return CInt(Modus)
    End Function

    ''' <summary>
    ''' The lease contract. Without a data object the lease dialog decides; if it is cancelled, no
    ''' workbook is opened.
    ''' </summary>
    Private Sub PachtvertragAusgeben(Datenobjekt As Object)
        If Datenobjekt Is Nothing Then
            Dim PV As New vmPachtvertrag
            If PV.ShowPachtvertrag Then
                Dim PA As New PachtVertrag(OpenExcel("Landpachtvertrag.xls").Sheets("Landpachtvertrag"), PV)
            End If
        Else
            Dim PA As New PachtVertrag(OpenExcel("Landpachtvertrag.xls").Sheets("Landpachtvertrag"), Datenobjekt)
        End If
    End Sub

    Private Function OpenExcel(Datei As String) As Object
        Excel = CreateObject("Excel.Application")
        ExcelJeThread.Value = Excel
        ' Each call starts a new Excel application and opens the file read-only (third argument
        ' True) from the Excel folder under the current working directory, so "Schläge.xls"
        ' resolves to <working dir>\Excel\Schläge.xls and the template on disk stays unchanged;
        ' changing the working directory breaks this lookup.
        Return ExcelJeThread.Value.Workbooks.Open(Path.Combine(Environment.CurrentDirectory, "Excel", Datei), , True)
    End Function

    ''' <summary>
    ''' Relays exporter progress unchanged, with this instance as the sender.
    ''' </summary>
    Private Sub EExport_Progress(Akutell As Integer, Gesamt As Integer, Name As String) Handles EExport.Progress
        RaiseEvent AusgabeFortschritt(Me, Akutell, Gesamt, Name)
    End Sub

    Public Async Function ExportierenAsync(ByVal Modus As ExportModus, Optional ByVal Zeitraum As ExportUmfang = ExportUmfang.Undefiniert,
                           Optional ByVal Datenobjekt As Object = Nothing,
                                Optional ByVal Datenobjekt2 As Object = Nothing) As Task(Of Integer)
        ' No dialog and no date range are involved, so Von and Bis are always Nothing; unlike
        ' Exportieren, the caller can await completion and receives the mode value.
        Return Await Task.Run(Function() _Exportieren(Modus, Zeitraum, Datenobjekt, Nothing, Nothing, Datenobjekt2))
    End Function
End Class
End Namespace
