' Abstract base for per-state fertiliser-requirement calculations: subclasses implement Rechnen
' for one plot or planting set, and this class drives it over a sorted list of plots on a
' background task. Each result passed to ErgebnisSpeichern becomes a DuengeBedarf record, either a
' new one or the plot's current calculation when Überschreiben is set. Progress,
' incomplete-fertiliser and completion events report to the caller. Abgebrochen stops the loop
' early, and DBEAbbruch suppresses the Fertig event.
Imports DatenModel
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.Schlaege
Imports Datenmodel.GrundDaten.Saetze
Imports Datenmodel.GrundDaten.Kulturen
Imports Datenmodel.GrundDaten.Tierbestandsdaten
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.Stuff
Imports System.ComponentModel
Imports System.IO
Imports DatenVerwaltung.Duengebedarf.dll
Imports DatenVerwaltung.Duengebedarf.DuengebedarfBW

Namespace Duengebedarf

''' <summary>
''' Zentrale Klasse, die für jedes Bundesland erweitert werden muss
''' </summary>
''' <remarks></remarks>
Public MustInherit Class DuengebedarfMaster
    Inherits ViewModellMaster
    Public Property Überschreiben As Boolean
    ''' <summary>
    ''' Created and loaded only on first access through RefData, so reference data is not read until
    ''' a calculation needs it.
    ''' </summary>
    Private WithEvents _Refdata As ReferenzdatenBW
    Public ReadOnly Property RefData As ReferenzdatenBW
        Get
            If _Refdata Is Nothing Then
                _Refdata = New ReferenzdatenBW
                _Refdata.AlleReferenzdatenLaden(False)
            End If
            Return _Refdata
        End Get
    End Property
    Friend ErtragsModell As New ErtragsModell
    Public Property Jahr As Integer
    Public ReadOnly Property IstTierhalter As Boolean
            Get
                ' True when at least one livestock entry belongs to the current farm, is marked
                ' for display and has the same year as Jahr.
                Return (From T As Tierbestand In DModell.Grunddaten.Tierbestand.Tierbestandsliste.Values Where T.Betrieb Is DModell.AktuellerBetrieb AndAlso T.Anzeigen AndAlso T.Jahr = Jahr).Count > 0
            End Get
    End Property
    Public Property RechenUmfang As AuswahlModus

    Public Property AufSatzEbeneRechnen As Boolean
    Public Property IstBiobetrieb
    Public Property AuchKulturOhneBWCode As Boolean
    Public Event RechenErgebnis(sender As Object, value As DungBedarfswerte.DuengeBedarf)
    Public Event ShoWErtragsWerte(sender As Object)
    Public Event DuengerdatenUnvollstaendig(sender As Object, DML As List(Of WirtschaftsDuenger))
    Public Event Fortschritt(sender As Object, Meldung As String, Aktuell As Integer, Gesamt As Integer)
    Public Event Fertig(sender As Object, result As Ergebnis)
    Public Sub OnFortschritt(Meldung As String, Aktuell As Integer, Gesamt As Integer)
        RaiseEvent Fortschritt(Me, Meldung, Aktuell, Gesamt)
    End Sub
    Protected Friend Sub OnDuengerunvoll(DML As List(Of WirtschaftsDuenger))
        RaiseEvent DuengerdatenUnvollstaendig(Me, DML)
    End Sub
    Public Property Ergebnis As New Ergebnis
    Protected Friend Abgebrochen As Boolean


    Protected Friend MustOverride Sub Rechnen(Schlag As Schlag, Optional Satz As Satz = Nothing)
    Public Property UnbekannteKulturen As New List(Of Datenmodel.GrundDaten.Kulturen.Kultur)
    Protected Friend DBEAbbruch As Boolean

    Public Function ShowUnbekannteKulturen() As Boolean
        ' With no unknown crops the method returns True without showing a dialog; otherwise the
        ' dialog's result is returned.
        If UnbekannteKulturen.Count > 0 Then
            Dim w As New fwpUnbekannteKulturen
            w.DataContext = Me
            Return w.ShowDialog
        Else
            Return True
        End If
    End Function
    Public Sub New()
        ' Jahr starts at the model's current year and can be changed before a run, since
        ' IstTierhalter filters on it.
        Jahr = DModell.AktuellesJahr
    End Sub
    Public MustOverride ReadOnly Property DateiPfad As String

    Public Sub OnShowKulturCSV()
        ' The file name comes from the subclass's DateiPfad under a "Duengebedarf" folder below
        ' the working directory, and the shell opens it with its default program.
        System.Diagnostics.Process.Start(IO.Path.Combine(Environment.CurrentDirectory, "Duengebedarf", DateiPfad))
    End Sub
    Protected Friend ReadOnly Property Bilanz_Path As String
        Get
            ' In the multi-client version each farm gets its own "Bilanzen" folder under its
            ' BetriebsId; otherwise all farms share one folder.
            If DModell.IstMandantenVersion Then
                Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "ProFlura", DModell.BetriebsId, "Bilanzen")
            Else
                Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "ProFlura", "Bilanzen")
            End If
        End Get
    End Property
    Public Property SchreibeErgensisse As Boolean = True
    Protected Friend Sub ErgebnisSpeichern(Werte As BerechnungErgebnis)
        If SchreibeErgensisse Then
            Dim NeueProduktart As Boolean
            Dim Neu As DungBedarfswerte.DuengeBedarf
            ' Neu stays Nothing unless overwriting is on, so the plot's existing calculation is
            ' reused only when Überschreiben is set and one exists.
            If Überschreiben Then
                Neu = Werte.Schlag.AktuelleRechnung
            End If
            If Not Neu Is Nothing Then
                ' The PDFs of the reused record are deleted from disk and their names cleared, so
                ' stale reports do not outlive the new values.
                If Not String.IsNullOrWhiteSpace(Neu.PdfN) Then
                    If IO.File.Exists(IO.Path.Combine(DungePfad(DModell.IstMandantenVersion, DModell.BetriebsId), Neu.PdfN)) Then
                        IO.File.Delete(IO.Path.Combine(DungePfad(DModell.IstMandantenVersion, DModell.BetriebsId), Neu.PdfN))
                    End If
                    Neu.PdfN = Nothing
                End If
                If Not String.IsNullOrWhiteSpace(Neu.PdfPK) Then
                    If IO.File.Exists(IO.Path.Combine(DungePfad(DModell.IstMandantenVersion, DModell.BetriebsId), Neu.PdfPK)) Then
                        IO.File.Delete(IO.Path.Combine(DungePfad(DModell.IstMandantenVersion, DModell.BetriebsId), Neu.PdfPK))
                    End If
                    Neu.PdfPK = Nothing
                End If
            Else
                ' Only a newly created record is later added to the plot's list; a reused one is
                ' already there.
                Neu = New DungBedarfswerte.DuengeBedarf(DModell.Grunddaten.DuengeBedarfsWerte)
                Neu.CreateNewId()
                NeueProduktart = True
            End If

            Neu.Schlag = Werte.Schlag
            Neu.Satz = Werte.Satz
            ' Each value is copied only when it is not Nothing, so an overwritten record keeps its
            ' previous value for any nutrient the new run did not compute.
            If Not Werte.PBed Is Nothing Then Neu.PBedarf = Werte.PBed
            If Not Werte.KBed Is Nothing Then Neu.KBedarf = Werte.KBed
            If Not Werte.MgBed Is Nothing Then Neu.MgBedarf = Werte.MgBed
            If Not Werte.NBed Is Nothing Then
                Neu.NBedarf100 = Werte.NBed
                ' Plots in a nitrate area get a reduction of 80, all others 100.
                Neu.Reduzierung = If(Werte.Schlag.Nitratgebiet, 80, 100)
            End If
            If Not Werte.AbfuhrK Is Nothing Then Neu.AbfuhrK = Werte.AbfuhrK
            If Not Werte.AbfuhrP Is Nothing Then Neu.AbfuhrP = Werte.AbfuhrP
            If Not Werte.AbfuhrMg Is Nothing Then Neu.AbfuhrMg = Werte.AbfuhrMg
            If Not Werte.NMin Is Nothing Then Neu.Nmin = Werte.NMin
            Neu.Datum = Now()
            Neu.DuengeModell = DModell.Stammdaten.DuengeModell.GetElement(Werte.Modell)
            If Not String.IsNullOrWhiteSpace(Werte.Npdf) Then Neu.PdfN = Werte.Npdf
            If Not String.IsNullOrWhiteSpace(Werte.PKpdf) Then Neu.PdfPK = Werte.PKpdf
            Neu.Speichern(True, True, Nothing)
            If NeueProduktart Then
                ' The plot's collection is changed on the dispatcher thread because this method
                ' runs from the background task started by SammelRechnung.
                Daten.Instance.Dispatcher.Invoke(Sub() Eintragen(New List(Of Object) From {Werte.Schlag, Neu}))
            End If
            Werte.Schlag.RefreshDungInfo()
            Werte.Satz?.RefreshDungInfo()
        End If
    End Sub
    Public Sub Eintragen(value As List(Of Object))
        ' Expects the plot at index 0 and the DuengeBedarf record at index 1, as built in
        ' ErgebnisSpeichern.
        Dim Sch As Schlag = value(0)
        Dim DB = value(1)
        Sch.Duegebedarfsrechnugen.Add(DB)
    End Sub

    Public Overridable Sub EinzelRechnung(value As Schlag, Optional Satz As Saetze.Satz = Nothing)
        ' The base version computes nothing and only reports the current Ergebnis, unless
        ' DBEAbbruch is set.
        If Not DBEAbbruch Then
            RaiseEvent Fertig(Me, Ergebnis)
        End If
    End Sub
    Public Overridable Sub SammelRechnung(Liste As List(Of Schlag))
        ' Faults from the background run are shown through FehlerWindow; successful results arrive
        ' through the Fertig event.
        Task.Run(Function() _SammelRechnung(Liste)).ContinueWith(Sub(t) FehlerWindow(t.Exception.GetBaseException(), "DatenVerwaltung -> DuengebedarfMaster -> SammelRechnung", 100, False, Nothing), TaskContinuationOptions.OnlyOnFaulted)
    End Sub
    Friend Function _SammelRechnung(Liste As List(Of Schlag)) As Ergebnis
        ' Sorts the caller's list in place by plot name, so the caller sees the new order as well.
        Liste.Sort(Function(a, b) a.Name.CompareTo(b.Name))
        Dim SLAnz As Integer = Liste.Count
        Dim Aktuell As Integer = 0
        Try
        For Each aSchlag In Liste
            ' The counter increases before the skip checks, so skipped plots still count toward
            ' the progress position.
            Aktuell += 1
            If aSchlag.Hauptkultur.Kulturgruppe.KulturKategorie.Key = "X" Then Continue For
            If aSchlag.Hauptkultur.IstStillLegung Then Continue For
            OnFortschritt(aSchlag.Name, Aktuell, SLAnz)
            ' Planting-set plots are calculated once per set only when AufSatzEbeneRechnen is on;
            ' otherwise the plot is calculated as a whole.
            If aSchlag.Satzanbau AndAlso AufSatzEbeneRechnen Then
                For Each aSatz In aSchlag.SatzListe
                    Rechnen(aSchlag, aSatz)
                Next
            Else
                Rechnen(aSchlag)
            End If
            If Abgebrochen Then
                Exit For
            End If
        Next
        ' Runs after a normal finish and also after a cancel via Abgebrochen, but not when Rechnen
        ' throws.
        Postrechnen()
        Finally
        ' Progress is reset with an empty message and zero counts, and Fertig is raised here even
        ' when the loop threw an exception.
        OnFortschritt(Nothing, 0, 0)
        If Not DBEAbbruch Then
            RaiseEvent Fertig(Me, Ergebnis)
        End If
        End Try
        Return Ergebnis
    End Function
    ''' <summary>
    ''' Hook for subclasses to process all results once the plot loop ends; the base version does
    ''' nothing.
    ''' </summary>
    Public Overridable Sub Postrechnen()

    End Sub


End Class


End Namespace
