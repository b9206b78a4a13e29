Imports System.Collections.ObjectModel
Imports Datenmodel
Imports Datenmodel.GrundDaten.KulturGruppen
Imports Datenmodel.Lagerung
Imports Datenmodel.Lagerung.LagerNutzungen

Namespace LagerVerwaltung
    ''' <summary>
    ''' A storage cell with its current use (the use without a follow-up) and the stock of that use.
    ''' </summary>
    Public Class VmLagerMitNutzung
        Inherits ViewModellMaster

        Public Property Lagerzelle As LagerZellen.LagerZelle
        Public Property Nutzung As LagerNutzung
        Public Property Bestand As Double
        ''' <summary>Stock as a percentage of the cell's capacity.</summary>
        Public Property FuellStand As Double

        ''' <summary>
        ''' Nothing when no cell is set.
        ''' </summary>
        Public ReadOnly Property Id As Guid?
            Get
                Return Lagerzelle?.Id
            End Get
        End Property

        ''' <summary>
        ''' Stock of the current use: intakes and transfers into it, less removals and transfers
        ''' out of it. Deleted actions do not count.
        ''' </summary>
        Public Sub FuellStandBerechnen()
            ' Reset on each call, so repeated calls do not accumulate.
            Bestand = 0
            If Nutzung IsNot Nothing Then
                ' Cleaning, control, treatment, ventilation, incidents and pests leave the stock
                ' unchanged. Outgoing transfers sit in this use's own list and are subtracted.
                ' Incoming transfers belong to the source use, so they are found further down
                ' through ZielLager. Example: intake 100, removal 20, transfer out 30 and transfer
                ' in 15 give 65.
                For Each A In Nutzung.LagerAktionsListe.Where(Function(x) Not x.geloescht)
                    Select Case A.AktionsTyp
                        Case LagerAktionsTyp.Einlagerung, LagerAktionsTyp.Einlagern
                            Bestand += CType(A, Einlagerungen.Einlagerung).Menge
                        Case LagerAktionsTyp.Auslagerung
                            Bestand -= CType(A, Auslagerungen.Auslagerung).Menge
                        Case LagerAktionsTyp.Umlagerung
                            Bestand -= CType(A, Umlagerungen.Umlagerung).Menge
                    End Select
                Next
                ' Matches the transfer's target by Id against this use's Id, not by reference, and
                ' skips deleted transfers.
                For Each U In DModell.Lagerung.Umlagerungen.UmlagerungsListe.Values.Where(Function(x) Not x.geloescht AndAlso x.ZielLager IsNot Nothing AndAlso x.ZielLager.Id = Nutzung.Id)
                    Bestand += U.Menge
                Next
            End If
            ' Rounded to 3 decimals before the percentage is taken.
            Bestand = Math.Round(Bestand, 3)
            ' With no cell or a capacity of 0 or less, the fill level is 0, which avoids a
            ' division by zero. Example: 65 in a capacity of 200 gives 32.5.
            FuellStand = If(Lagerzelle IsNot Nothing AndAlso Lagerzelle.Kapazitaet > 0, Math.Round(Bestand / Lagerzelle.Kapazitaet * 100, 1), 0)
            OnPropertyChanged(NameOf(Bestand))
            OnPropertyChanged(NameOf(FuellStand))
        End Sub
    End Class

    ''' <summary>
    ''' Storage of harvested goods: the cells with their current uses, the uses' actions (intake,
    ''' removal, transfer, treatment, ventilation, control, cleaning, pests, incidents) and the
    ''' transport and storage documents.
    ''' </summary>
    Public Class LagerVerwaltung
        Inherits ViewModellMaster

        Public Property LagerNutzListe As New ObservableCollection(Of VmLagerMitNutzung)
        Public Property AktiveNutzung As VmLagerMitNutzung
        Public Property AktuelleLagerAktion As LagerAktionMaster
        ''' <summary>Product offered for a new use.</summary>
        Public Property AktuellesLagerprodukt As KulturGruppe
        Public Property IstArchivAnsicht As Boolean

        Public Sub New()
            ' One row per non-deleted cell. Its current use is the first non-deleted use of that
            ' cell with no FolgeNutzungsID. A cell without one gets Nutzung Nothing and stock 0.
            For Each Zelle In DModell.Lagerung.LagerZellen.ZellenListe.Values.Where(Function(Z) Not Z.geloescht)
                Dim LN As New VmLagerMitNutzung With {.Lagerzelle = Zelle,
                    .Nutzung = DModell.Lagerung.Lagernutzungen.NutzungsListe.Values.FirstOrDefault(Function(N) N.LagerZelle IsNot Nothing AndAlso N.LagerZelle.Id = Zelle.Id AndAlso N.FolgeNutzungsID Is Nothing AndAlso Not N.geloescht)}
                LN.FuellStandBerechnen()
                LagerNutzListe.Add(LN)
            Next
        End Sub

        ''' <summary>
        ''' Edits the use of the active cell. A cell without a use, or an emptied cell whose user
        ''' wants a new use, gets a new use that follows the old one.
        ''' </summary>
        Public Sub OnNeueNutzung()
            If AktiveNutzung Is Nothing Then Exit Sub
            Dim Alt = AktiveNutzung.Nutzung
            ' A new use is started when the cell has none, or when its stock is 0 or negative and
            ' the user agrees.
            Dim Neu As Boolean = Alt Is Nothing
            If Not Neu AndAlso AktiveNutzung.Bestand <= 0 Then
                Neu = MsgBox("Die Zelle ist leer. Eine neue Nutzung beginnen?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "ProFlura") = MsgBoxResult.Yes
            End If
            Dim Nutzung As LagerNutzung
            If Neu Then
                ' The id is created before the dialog opens so that the old use can be pointed at
                ' it after confirmation.
                Nutzung = New LagerNutzung(DModell.Lagerung.Lagernutzungen) With {.LagerZelle = AktiveNutzung.Lagerzelle, .ProduktTyp = Stuff.KeyFunktionen.UUIDArt.KulturGruppe}
                Nutzung.CreateNewId()
            Else
                ' An existing use is edited on a clone, so cancelling the dialog leaves the stored
                ' use untouched.
                Nutzung = CType(Alt.Clone, LagerNutzung)
            End If
            Dim VM As New VmLagernutzung With {.Zelle = AktiveNutzung.Lagerzelle, .Nutzung = Nutzung}
            If Neu AndAlso AktuellesLagerprodukt IsNot Nothing Then VM.Produkt = AktuellesLagerprodukt
            Dim w As New fwpLagerNutzung With {.DataContext = VM, .Owner = DModell.MainWindow}
            If Not w.ShowDialog Then Exit Sub
            Dim Querys As New List(Of Datenbank.Query)
            ' The old use gets the new id as its follow-up plus an end time, which removes it from
            ' the constructor's rule for the current use. Its save queries and the new use's
            ' queries go to DModell.Query together, old ones first.
            If Neu AndAlso Alt IsNot Nothing Then
                Alt.FolgeNutzungsID = Nutzung.Id
                Alt.NutzungsEnde = Now
                Querys.AddRange(Alt.Speichern(False, True, Nothing))
            End If
            Querys.AddRange(Nutzung.Speichern(False, True, Nothing))
            DModell.Query(Querys, False, False)
            ' For a new use, the row takes the stored element looked up by id rather than the
            ' local object.
            If Neu Then AktiveNutzung.Nutzung = DModell.Lagerung.Lagernutzungen.GetElement(Nutzung.Id)
            AktiveNutzung.FuellStandBerechnen()
            AktiveNutzung.OnPropertyChanged(NameOf(VmLagerMitNutzung.Nutzung))
        End Sub

        ''' <summary>
        ''' Books a new action of the given type on the active use, or edits Aktion when given.
        ''' </summary>
        Public Sub OnLagerAktion(Typ As LagerAktionsTyp, Aktion As LagerAktionMaster)
            ' An action being edited brings its own use. Otherwise the active row's use is taken;
            ' with neither, nothing happens.
            Dim Nutzung = If(Aktion?.LagerNutzung, AktiveNutzung?.Nutzung)
            If Nutzung Is Nothing Then Exit Sub
            Dim Neu As Boolean = Aktion Is Nothing
            Dim Daten As LagerAktionMaster
            If Neu Then
                ' A new action gets an id, the current time and its use before the dialog opens.
                Daten = NeueAktion(Typ)
                Daten.CreateNewId()
                Daten.Datum = Now
                Daten.LagerNutzung = Nutzung
            Else
                ' Existing actions are edited on a clone, so cancelling leaves them unchanged.
                Daten = CType(Aktion.Clone, LagerAktionMaster)
            End If
            ' The row whose current use is this use. It is Nothing when the use is no longer
            ' current in any cell.
            Dim Zeile = LagerNutzListe.FirstOrDefault(Function(L) L.Nutzung IsNot Nothing AndAlso L.Nutzung.Id = Nutzung.Id)
            Dim VM As New VmLagerAktion(Me) With {.Daten = Daten, .AktionsTyp = Daten.AktionsTyp, .AktuelleLagernutzung = Zeile}
            ' For edited transfers and removals, the amount before editing, and for transfers the
            ' target, are handed to the dialog model.
            If Not Neu Then
                Select Case Daten.AktionsTyp
                    Case LagerAktionsTyp.Umlagerung
                        VM.AltMenge = CType(Daten, Umlagerungen.Umlagerung).Menge
                        VM.AltLager = CType(Daten, Umlagerungen.Umlagerung).ZielLager
                    Case LagerAktionsTyp.Auslagerung
                        VM.AltMenge = CType(Daten, Auslagerungen.Auslagerung).Menge
                End Select
            End If
            Daten.ViewModell = VM
            Dim w As New fwpLagerAktion With {.DataContext = VM, .Owner = DModell.MainWindow}
            If Not w.ShowDialog Then Exit Sub
            ' A new action joins the use's list only after the user confirms and it is saved, so a
            ' cancelled new action never appears there.
            Daten.Speichern()
            If Neu Then Nutzung.LagerAktionsListe.Add(Daten)
            AktuelleLagerAktion = Daten
            BestandAktualisieren()
        End Sub

        ''' <summary>
        ''' Each type is created in its own collection. Any type not listed, including pests, falls
        ''' to Case Else and becomes a pest record.
        ''' </summary>
        Private Function NeueAktion(Typ As LagerAktionsTyp) As LagerAktionMaster
            Dim L = DModell.Lagerung
            Select Case Typ
                Case LagerAktionsTyp.Einlagerung, LagerAktionsTyp.Einlagern
                    Return New Einlagerungen.Einlagerung(L.Einlagerungen)
                Case LagerAktionsTyp.Auslagerung
                    Return New Auslagerungen.Auslagerung(L.Auslagerungen)
                Case LagerAktionsTyp.Umlagerung
                    Return New Umlagerungen.Umlagerung(L.Umlagerungen)
                Case LagerAktionsTyp.Reinigung
                    Return New LagerReinigungen.LagerReinigung(L.LagerReinigungen)
                Case LagerAktionsTyp.Kontrolle
                    Return New LagerKontrollen.LagerKontrolle(L.LagerKontrollen)
                Case LagerAktionsTyp.Behandlung
                    Return New LagerBehandlungen.LagerBehandlung(L.LagerBehandlungen)
                Case LagerAktionsTyp.Luft
                    Return New LagerBelueftungen.LagerBelueftung(L.LagerBelueftungen)
                Case LagerAktionsTyp.Vorfall
                    Return New LagerVorfaelle.LagerVorfall(L.LagerVorfaelle)
                Case Else
                    Return New LagerSchaedlinge.LagerSchaedling(L.LagerSchaedlinge)
            End Select
        End Function

        ''' <summary>Recomputes the stock of every cell (a transfer changes two cells).</summary>
        Private Sub BestandAktualisieren()
            For Each L In LagerNutzListe
                L.FuellStandBerechnen()
            Next
        End Sub

        Public Sub OnLagerAktionEdit()
            ' Editing takes the same path as booking, with the existing action and its type.
            If AktuelleLagerAktion IsNot Nothing Then OnLagerAktion(AktuelleLagerAktion.AktionsTyp, AktuelleLagerAktion)
        End Sub

        Public Sub OnLagerAktionLöschen()
            ' Called with no object, so the box shows only the given text. Only Yes continues.
            If AktuelleLagerAktion Is Nothing OrElse Not Prüfen.Rückfrage(Nothing, "Lageraktion löschen?") Then Exit Sub
            ' Soft delete: the action is flagged deleted and hidden, saved, then removed from the
            ' in-memory list. Because stock counting skips deleted actions and transfers, a
            ' deleted transfer stops counting in both cells.
            AktuelleLagerAktion.geloescht = True
            AktuelleLagerAktion.Anzeigen = False
            AktuelleLagerAktion.Speichern()
            AktuelleLagerAktion.LagerNutzung?.LagerAktionsListe.Remove(AktuelleLagerAktion)
            AktuelleLagerAktion = Nothing
            BestandAktualisieren()
        End Sub

        ''' <summary>Transport document of the current removal, opened through the shell.</summary>
        Public Sub OnPrintTransportDokument()
            Dim Aus = TryCast(AktuelleLagerAktion, Auslagerungen.Auslagerung)
            If Aus Is Nothing Then Exit Sub
            ' Only removals have a transport document. The PDF is written under a fixed name and
            ' opened with the system's default program.
            Dim Datei = New ProFluraPrint.Transport("Transportdokument.pdf").Create(Aus)
            Process.Start(New ProcessStartInfo(Datei) With {.UseShellExecute = True})
        End Sub

        ''' <summary>Storage documentation of the active use, opened through the shell.</summary>
        Public Sub OnPrintLagerDokumentation()
            ' Requires an active row that has a use.
            If AktiveNutzung?.Nutzung Is Nothing Then Exit Sub
            Dim Datei = New ProFluraPrint.Lagerung("Lagerdokumentation.pdf").Create(AktiveNutzung.Nutzung)
            Process.Start(New ProcessStartInfo(Datei) With {.UseShellExecute = True})
        End Sub

        ''' <summary>
        ''' Only clears the flag; bindings learn of it through the change notice.
        ''' </summary>
        Public Sub OnCloseArchivansicht()
            IstArchivAnsicht = False
            OnPropertyChanged(NameOf(IstArchivAnsicht))
        End Sub
    End Class
End Namespace
