''' <summary>
''' Das Betriebliche Prognose modell festlegen 
''' </summary>
Public Class vmPrognoseModell
    Inherits ViewModelMaster


    Public Property Daten As Datenmodel.GrundDaten.ObstPrognoseModelle.ObstPrognosemodell

    ''' <summary>
    ''' Anlegen oder bearbeiten des Betrieblichen Prognosemodells
    ''' </summary>
    Public Sub ShowPrognoseModell()

        ' The query is deferred, so MDaten.Count and MDaten(0) each run it again over ModellListe,
        ' keeping only models of the current company and year.
        Dim MDaten = From PM In DModell.Grunddaten.ObstPrognoseModell.ModellListe.Values Where PM.Betrieb Is DModell.AktuellerBetrieb And
                           PM.Jahr = DModell.AktuellesJahr

        If MDaten.Count = 0 Then
            ' With no stored model, a new one is built with element 0 of each master-data list as
            ' its preset and bound to the current year and company.
            Daten = New Datenmodel.GrundDaten.ObstPrognoseModelle.ObstPrognosemodell(DModell.Grunddaten.ObstPrognoseModell)
            Daten.ObstOptimierungSpritzung = DModell.Stammdaten.ObstOptimierungSpritzung.GetElement(0)
            Daten.ObstPrognoseApfelwickler = DModell.Stammdaten.ObstPrognoseApfelwickler.GetElement(0)
            Daten.ObstPrognoseRegenflecken = DModell.Stammdaten.ObstPrognoseRegenflecken.GetElement(0)
            Daten.ObstPrognoseSchorf = DModell.Stammdaten.ObstPrognoseSchorf.GetElement(0)
            Daten.Jahr = DModell.AktuellesJahr
            Daten.Betrieb = DModell.AktuellerBetrieb
        Else
            ' The dialog works on the result of Clone, and only a confirmed dialog calls
            ' Speichern.
            Daten = MDaten(0).Clone
        End If

        Daten.ViewModell = Me

        Dim Wnd As New fwpPrognoseModelle
        Wnd.Owner = DModell.MainWindow
        Wnd.DataContext = Me
        ' ShowDialog yields True only when btOK sets DialogResult = True; cancel or closing the
        ' window skips Speichern.
        If Wnd.ShowDialog Then
            Daten.Speichern()
        End If

    End Sub


#Region "Prüfungen"

    ''' <summary>
    ''' Wird von der View im binding aufgerufen , um zu prüfen ob die Eingabe der Daten ok ist 
    ''' </summary>
    Public Function ItemCheck(columnName As String) As String
        ' Returned to the binding as the error text; column names other than the three cases
        ' return it empty and leave the flags unchanged.
        Dim error1 As String = ""
        Select Case columnName
            Case "GesamtStunden"
                bAlle = Prüfen.WertCheck(Daten.GesamtStunden, error1, 0)
            Case "EmpfindlicheStunden"
                bEmpf = Prüfen.WertCheck(Daten.EmpfindlicheStunden, error1, 0)
            Case "Spritzmenge"
                bMenge = Prüfen.WertCheck(Daten.Spritzmenge, error1, 0)
        End Select
        ' Raised after every check so the view re-reads DatenOK whenever one of the three flags
        ' may have changed.
        OnPropertyChanged("DatenOK")
        Return error1

    End Function

    ''' <summary>
    ''' Untyped flags, one per validated column, each written only by its own ItemCheck case and
    ''' combined in DatenOK.
    ''' </summary>
    Private bAlle, bEmpf, bMenge

    Public ReadOnly Property DatenOK As Boolean
        Get
            ' The non-short-circuit And evaluates all three flags; the result is True only when
            ' the last WertCheck of each column returned True.
            Return bAlle And bEmpf And bMenge
        End Get
    End Property

#End Region
End Class
