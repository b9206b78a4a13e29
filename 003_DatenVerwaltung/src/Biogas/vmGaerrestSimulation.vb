' Simulates the digestate one farm's biogas plant yields in one year from its simulated input
' movements, and drives the dialogs for it. ShowSimulation must run first: it copies the matching
' movements into a local list, loads or creates the digestate fertiliser, its start quantity and
' the foreign-water year value, then shows the dialog. Edits and deletions touch only the local
' copies and are recorded in ChangeLog. Rechnen recomputes the digestate after each change, and
' only a confirmed dialog saves, except OnCloneAnlegen, which saves at once.
Imports System.ComponentModel
Imports System.Windows.Data
Imports Datenmodel
Imports Datenmodel.Betriebsmittel
Imports DatenVerwaltung.Prüfen


Namespace Biogas
Public Class vmGaerrestsimulation
    Inherits ViewModellMaster
    Implements IDataErrorInfo


    Public Property Jahr As Integer

    Public Property Betrieb As Datenmodel.GrundDaten.Betriebe.Betrieb

    ''' <summary>
    ''' Accepts only displayed, simulated movements dated in Jahr whose receiver is the very same
    ''' Betrieb object (reference comparison, not equality).
    ''' </summary>
    Private Class BewegungenFilter
        Public Jahr As Integer
        Public Betrieb As GrundDaten.Betriebe.Betrieb
        Public Function Filter(item As Object) As Boolean
            Dim A = TryCast(item, Datenmodel.Betriebsmittel.WDZuAbgaengeMengen.WdZuAbgangMenge)
            Return A IsNot Nothing AndAlso
                A.Anzeigen AndAlso
                A.Aufnehmer Is Betrieb AndAlso
                A.Simuliert AndAlso
                A.Datum.Year = Jahr
        End Function
    End Class
    ''' <summary>
    ''' Starts as a view on the shared movement collection; ShowSimulation replaces it with a view
    ''' on the local copies, which Rechnen then sums.
    ''' </summary>
    Public Property BewegnungsView As New ListCollectionView(DModell.Betriebsmittel.ZuAbGaenge.BewegungsListe.DataCollection)

    ''' <summary>
    ''' Die geade angezeigte Bewegung
    ''' </summary>
    Property AktuelleBewegung As Datenmodel.Betriebsmittel.WDZuAbgaengeMengen.WdZuAbgangMenge

    ''' <summary>
    ''' Das anzurechende Fremdwasser. wird als Wert gespeichert 
    ''' </summary>
    Private _FremdWasser As Double
    ''' <summary>
    ''' The value lives in FremdWasserDaten.WasserBiogas, so FremdWasserDaten must be set before
    ''' this is read; every assignment recomputes the digestate.
    ''' </summary>
    Public Property FremdWasser As Double
        Get
            Return FremdWasserDaten.WasserBiogas
        End Get
        Set(value As Double)
            FremdWasserDaten.WasserBiogas = value

            Rechnen()
        End Set
    End Property


    Dim BewegungsFilter As New BewegungenFilter()

    Private LokaleBewegungsListe As New System.Collections.ObjectModel.ObservableCollection(Of WDZuAbgaengeMengen.WdZuAbgangMenge)

    ''' <summary>
    ''' Holds at most one entry per movement Id, because edit and delete remove any entry with the
    ''' same Id before adding; every entry is saved when the dialog is confirmed.
    ''' </summary>
    Private ChangeLog As New List(Of WDZuAbgaengeMengen.WdZuAbgangMenge)
    Sub ShowSimulation()

        BewegungsFilter.Betrieb = Betrieb
        BewegungsFilter.Jahr = Jahr

        ' The filter must sit on the shared view before the copy loop, otherwise every movement of
        ' every farm would be copied.
        FiltereBewegungen()

        ' Zuerst werden die  Gärrestbewegungen kopiert 
        For Each B In BewegnungsView
            ' Clones keep the shared data untouched until the dialog is confirmed.
            LokaleBewegungsListe.Add(B.Clone)
        Next

        ' The new view carries no filter, since the local list already holds only the matching
        ' movements.
        BewegnungsView = New ListCollectionView(LokaleBewegungsListe)

        ' Existing digestate start quantity: a fertiliser of type 104 for this farm and year; a
        ' clone is edited so cancelling changes nothing.
        Dim Sm = (From G In DModell.Betriebsmittel.JahresStartMengen.StartMengen.Values
                  Where G.Betrieb Is Betrieb AndAlso G.Jahr = Jahr AndAlso G.Anzeigen AndAlso TypeOf G.Mittel Is WirtschaftsDuenger AndAlso DirectCast(G.Mittel, WirtschaftsDuenger).WirtschaftsduengerTyp.Id = 104).FirstOrDefault()
        If Sm IsNot Nothing Then
            GärrestMenge = Sm.Clone
        End If
        If GärrestMenge IsNot Nothing Then

            ' The fertiliser is fetched from the store by Id and cloned, rather than taking the
            ' instance the start quantity refers to.
            JahresGaerRest = CType(DModell.Betriebsmittel.Wirtschftsduenger.GetElement(GärrestMenge.Mittel.Id.Value).Clone, WirtschaftsDuenger)
        End If
        Dim GD As New fwpGaerrestSimulation
        GD.Owner = DModell.MainWindow
        GD.DataContext = Me

        ' Reuses the simulated year value if one exists; otherwise a new one is created so
        ' FremdWasser has somewhere to live.
        Dim J = (From JW In DModell.Grunddaten.JahresWerte.JahresWertListe.Values Where JW.Betrieb Is Betrieb AndAlso JW.Jahr = Jahr AndAlso JW.Simuliert).FirstOrDefault
        If J Is Nothing Then
            ' Es ist noch kein Simulationswert vorhanden
            FremdWasserDaten = New Datenmodel.GrundDaten.JahresWerte.Jahreswert(DModell.Grunddaten.JahresWerte)
            With FremdWasserDaten
                .Betrieb = Betrieb
                .Jahr = Jahr
                .Simuliert = True
            End With
        Else
            ' Simulationsrezept aus Simulation

            FremdWasserDaten = J.Clone
        End If

        ' Runs before the dialog opens so the bound values are filled when it appears.
        Rechnen()      ' Berechnen


        ' Saves the recomputed fertiliser, its quantity, the year value and then each logged
        ' movement change.
        If GD.ShowDialog Then
            JahresGaerRest.Speichern()

            GärrestMenge.Speichern()
            FremdWasserDaten.Speichern()

            For Each by In ChangeLog
                by.Speichern()
            Next

        End If


    End Sub
    Public Property KlonName As String = ""

    ''' <summary>
    ''' Saves a copy of the computed digestate under a new Id as type 3, named after KlonName; this
    ''' happens immediately, not on dialog confirmation.
    ''' </summary>
    Sub OnCloneAnlegen()
        Dim Klon = CType(JahresGaerRest.Clone, WirtschaftsDuenger)
        Klon.CreateNewId()
        Klon.WirtschaftsduengerTyp = DModell.Stammdaten.WirtschaftsduengerTyp.GetElement(3)
        Klon.Anzeigen = True      ' Aktivieren
        Klon.Name = KlonName

        Klon.Speichern()

    End Sub

    ''' <summary>
    ''' Edits a clone, or a new movement dated 1 January of Jahr, in the material dialog; on OK it
    ''' replaces the local entry and logs it.
    ''' </summary>
    Sub OnItemEdit(Neu As Boolean)


        Dim MaterialWahl As New vmMaterialWahl
        If Neu Then
            Dim EditBewegung = New Datenmodel.Betriebsmittel.WDZuAbgaengeMengen(Datenmodel.Daten.Instance(0)) With {.MapObject = DModell.Betriebsmittel.ZuAbGaenge.MapObject}
            MaterialWahl.EditedBewegung = New WDZuAbgaengeMengen.WdZuAbgangMenge(EditBewegung)
            MaterialWahl.EditedBewegung.Datum = "01.01." & Jahr
            MaterialWahl.EditedBewegung.Aufnehmer = Betrieb
            MaterialWahl.EditedBewegung.Simuliert = True
            MaterialWahl.EditedBewegung.CreateNewId()
        Else
            ' Wenn es kein NaWa-Rohstoff ist muss das Mat neu gewählt werden 
            If CType(AktuelleBewegung.Mittel, WirtschaftsDuenger).WirtschaftsduengerTyp.Id = -999 Then
                MaterialWahl.ZeigeNaWaRo = True
            End If
            ' Working on a clone means cancelling the dialog leaves the listed movement unchanged.
            MaterialWahl.EditedBewegung = CType(AktuelleBewegung.Clone, Datenmodel.Betriebsmittel.WDZuAbgaengeMengen.WdZuAbgangMenge)


            MaterialWahl.OrginalTS = MaterialWahl.EditedBewegung.TS
        End If


        MaterialWahl.FiltereMaterial()

        MaterialWahl.EditedBewegung.ViewModell = MaterialWahl
        Dim GD As New fwpMaterialWahl
        GD.DataContext = MaterialWahl


        If GD.ShowDialog Then

            ' The old entry is removed and the edited clone added, so the list never holds both.
            If Not Neu Then LokaleBewegungsListe.Remove(AktuelleBewegung)

            LokaleBewegungsListe.Add(MaterialWahl.EditedBewegung)

            ChangeLog.Remove(ChangeLog.FirstOrDefault(Function(B) B.Id = MaterialWahl.EditedBewegung.Id))
            ChangeLog.Add(MaterialWahl.EditedBewegung)
        End If


        ' Recomputes even when the dialog was cancelled.
        Rechnen()
    End Sub
    Sub OnItemDelete()

        If Prüfen.Rückfrage() Then
            ' Only if the Id is a key in the start quantities is the movement flagged geloescht
            ' and logged, so saving persists the deletion; otherwise it is only dropped from the
            ' list and the log.
            If DModell.Betriebsmittel.JahresStartMengen.StartMengen.ContainsKey(AktuelleBewegung.Id.Value) = True Then
                AktuelleBewegung.geloescht = True
                ChangeLog.Remove(ChangeLog.FirstOrDefault(Function(B) B.Id = AktuelleBewegung.Id))
                ChangeLog.Add(AktuelleBewegung)
                LokaleBewegungsListe.Remove(AktuelleBewegung)
            Else
                ChangeLog.Remove(ChangeLog.FirstOrDefault(Function(B) B.Id = AktuelleBewegung.Id))
                LokaleBewegungsListe.Remove(AktuelleBewegung)
            End If

            Rechnen()
        End If

    End Sub


    Public Property JahresGaerRest As Datenmodel.Betriebsmittel.WirtschaftsDuenger
  
    Public Property GärrestMenge As Datenmodel.Betriebsmittel.BetriebsmittelJahresStartMengen.BetriebsmittelJahresStartMenge

    Public Property FremdWasserDaten As Datenmodel.GrundDaten.JahresWerte.Jahreswert
    ''' <summary>
    ''' Sums nutrient loads over the local movements and divides by the digestate mass. Example:
    ''' Menge 100, material N 5, BiogasGaerrest 0.8, no own TS, FremdWasser 20 gives mass 80 + 20 =
    ''' 100 and N = 500 / 100 = 5.
    ''' </summary>
    Private Sub Rechnen()
        Dim NGehalt As Double
        Dim PGehalt As Double
        Dim KGehalt As Double

        Dim TS As Double
        Dim Tsbiogas As Double
        Dim MgGehalt As Double
        Dim Menge As Double
        Dim GerrestMeng As Double

        Dim NTier As Double

        For Each B As WDZuAbgaengeMengen.WdZuAbgangMenge In BewegnungsView
            Dim Mat = TryCast(B.Mittel, WirtschaftsDuenger)

            ' Scales the material's contents to the movement's own dry matter: movement TS 20 on
            ' material TS 10 doubles every load; 0 keeps the material values.
            Dim Faktor As Double = If(B.TS > 0, B.TS / Mat.TS, 1)

            NGehalt += Mat.NGehalt * B.Menge * Faktor
            PGehalt += Mat.PGehalt * B.Menge * Faktor
            KGehalt += Mat.KGehalt * B.Menge * Faktor
            TS += Mat.TS * B.Menge * Faktor
            Tsbiogas += Mat.TS * Mat.BiogasTSAbbau * B.Menge * Faktor
            MgGehalt += Mat.MgGehalt * B.Menge * Faktor
            ' N-weighted so that dividing by total N below yields the N-weighted average NTier.
            NTier += Mat.NGehalt * Mat.NTier * B.Menge * Faktor

            Menge += B.Menge
            ' Output mass comes from each input's BiogasGaerrest share, while Menge counts raw
            ' input only.
            GerrestMeng += B.Menge * Mat.BiogasGaerrest
        Next

        ' Fremdwasser anrechnen
        GerrestMeng += FremdWasser

        ' With no input the existing fertiliser and quantity are zeroed instead of divided.
        If Menge > 0 Then

            If JahresGaerRest Is Nothing Then
                JahresGaerRest = New Datenmodel.Betriebsmittel.WirtschaftsDuenger(DModell.Betriebsmittel.Wirtschftsduenger) With {.Betrieb = Betrieb}
                JahresGaerRest.WirtschaftsduengerTyp = DModell.Stammdaten.WirtschaftsduengerTyp.GetElement(104)
                JahresGaerRest.ReferenzTyp = CType(DModell.Stammdaten.ReferenzTyp.GetElement("gäfl"), Stammdaten.ReferenzTypen.ReferenzTyp)
                JahresGaerRest.Jahr = Jahr
                JahresGaerRest.DosierEH = DModell.Stammdaten.DosierEH.GetElement(21)
                JahresGaerRest.PreisEH = DModell.Stammdaten.PreisEH.GetElement(21)
                JahresGaerRest.Name = "Gärrest-Simulation " & Jahr

            End If
            JahresGaerRest.NGehalt = Math.Round(NGehalt / GerrestMeng, 2)
            JahresGaerRest.PGehalt = Math.Round(PGehalt / GerrestMeng, 2)
            JahresGaerRest.KGehalt = Math.Round(KGehalt / GerrestMeng, 2)
            JahresGaerRest.MgGehalt = Math.Round(MgGehalt / GerrestMeng, 2)
            ' Result TS uses the BiogasTSAbbau-weighted dry matter sum, not the plain TS sum.
            JahresGaerRest.TS = Math.Round(Tsbiogas / GerrestMeng, 2)
            JahresGaerRest.NTier = Math.Round(NTier / NGehalt, 1)

            If GärrestMenge Is Nothing Then
                GärrestMenge = New Datenmodel.Betriebsmittel.BetriebsmittelJahresStartMengen.BetriebsmittelJahresStartMenge(DModell.Betriebsmittel.JahresStartMengen)
                GärrestMenge.Mittel = JahresGaerRest
                GärrestMenge.Jahr = Jahr
                GärrestMenge.Betrieb = Betrieb
            End If

            ' Math.Round with no mode rounds halves to even, so 80.5 becomes 80.
            GärrestMenge.Menge = Math.Round(GerrestMeng)

        Else
            If GärrestMenge IsNot Nothing Then GärrestMenge.Menge = 0
            If JahresGaerRest IsNot Nothing Then

                JahresGaerRest.NGehalt = 0
                JahresGaerRest.PGehalt = 0
                JahresGaerRest.KGehalt = 0
                JahresGaerRest.MgGehalt = 0
                JahresGaerRest.TS = 0
                JahresGaerRest.NTier = 0
            End If
        End If

        ' Notifies the dialog bindings, including the derived flags that depend on the new
        ' quantity.
        OnPropertyChanged("GärrestMenge")
        OnPropertyChanged("JahresGaerRest")
        OnPropertyChanged("DatenOK")
        OnPropertyChanged("AllowAnlegen")
    End Sub

    Public ReadOnly Property DatenOK As Boolean
        Get


            ' Requires a positive digestate quantity and at least one local movement.
            Return (GärrestMenge IsNot Nothing AndAlso GärrestMenge.Menge > 0) AndAlso LokaleBewegungsListe.Count > 0

        End Get
    End Property


    Dim bAllowAnlegen As Boolean
    Public ReadOnly Property AllowAnlegen As Boolean
        Get
            ' Also needs bAllowAnlegen, which only the KlonName validation below sets.
            Return bAllowAnlegen And GärrestMenge IsNot Nothing AndAlso GärrestMenge.Menge > 0 AndAlso LokaleBewegungsListe.Count > 0
        End Get
    End Property

    Default ReadOnly Property Item(columnName As String) As String Implements IDataErrorInfo.Item
        Get
            Dim Ergebnis As String = ""

            ' Names longer than three characters enable cloning; one to three characters report
            ' "Name zu kurz"; an empty name disables without an error text.
            Select Case columnName
                Case "KlonName"
                    Dim L = KlonName.Length
                    If L > 3 Then
                        bAllowAnlegen = True
                    Else
                        bAllowAnlegen = False
                    End If
                    If L > 0 And L <= 3 Then
                        Ergebnis = "Name zu kurz"
                    End If
            End Select
            OnPropertyChanged("AllowAnlegen")
            Return Ergebnis

        End Get
    End Property

    Public ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
        Get
            Return ""
        End Get
    End Property


    Private Sub FiltereBewegungen()
        ' Replaces any previous filter on whichever view BewegnungsView currently holds.
        BewegnungsView.Filter = AddressOf BewegungsFilter.Filter
    End Sub
End Class
End Namespace
