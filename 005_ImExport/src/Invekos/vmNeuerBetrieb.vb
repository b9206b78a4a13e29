Namespace Invekos
    ''' <summary>
    ''' First start of a farm without fields (fwpNeuerBetrieb): import the farm's subsidy application
    ''' with the reader of its state, or skip.
    ''' </summary>
    Public Class vmNeuerBetrieb
        Inherits ViewModelMaster

        Private Fenster As fwpNeuerBetrieb

        Public Sub ShowEinstieg()
            Fenster = New fwpNeuerBetrieb With {.DataContext = Me}
            Fenster.ShowDialog()
        End Sub

        ''' <summary>
        ''' The application reader of the farm's state (Betrieb.BLand, codes of OGRreader.Länder);
        ''' Nothing where the shape file alone makes the fields.
        ''' </summary>
        Private Function ImporterWaehlen(BLand As Integer) As IExtendedInvekosImort
            Select Case BLand
                Case OGRreader.Länder.NI, OGRreader.Länder.HB : Return New NiedersachsenXML
                Case OGRreader.Länder.BW : Return New vmFionaImport
                Case OGRreader.Länder.AT, OGRreader.Länder.AT2 : Return New VmAMAimport
            End Select
            Return Nothing
        End Function

        Public Sub OnImport()
            Dim BLand As Integer = DModell.AktuellerBetrieb.BLand
            Dim Reader As New InvekosReader With {.Bundesland = BLand}
            Dim Importer = ImporterWaehlen(BLand)
            If Importer Is Nothing Then
                ' The fields come from the shape file; NRW and RLP then add parcels and owners
                ' from the files beside it.
                Reader.Importieren()
                If Reader.Datei IsNot Nothing Then
                    Select Case BLand
                        Case OGRreader.Länder.NRW : Dim NRW As New POST_NRWxml With {.Jahr = Reader.Jahr} : NRW.Datei = Reader.Datei
                        Case OGRreader.Länder.RLP : Dim RLP As New POST_RLPcsv With {.Jahr = Reader.Jahr} : RLP.Datei = Reader.Datei
                    End Select
                End If
            Else
                AddHandler Importer.Daten1Geladen, Sub() SkizzenZuordnen(Importer, BLand)
                ' A reader with its own form (FIONA) imports from there; the others read the chosen file.
                If Not Importer.ShowForm() Then
                    Importer.Datei = Reader.DateiOeffnen()
                    If Importer.Datei Is Nothing Then Exit Sub
                    Importer.OnImport()
                End If
                Importer.OnClose()
                If Importer.Abgebrochen Then Exit Sub
            End If
            Fenster?.Close()
        End Sub

        ''' <summary>
        ''' After the first step: the outlines of the importer's shape file, linked to its fields.
        ''' </summary>
        Private Sub SkizzenZuordnen(Importer As IExtendedInvekosImort, BLand As Integer)
            Dim Shp = Importer.SHPname()
            If Shp Is Nothing Then Exit Sub
            Dim Reader As New InvekosReader With {.Bundesland = BLand, .ZusatzImport = True, .ExtendData = Importer, .Jahr = Importer.Jahr}
            Importer.GeoDaten = Reader.SkizzenAuslesen(Shp)
            If Importer.GeoDaten IsNot Nothing Then Importer.SkizzenZuordnungSpeichern()
        End Sub

        Public Sub OnWeiter()
            Fenster?.Close()
        End Sub
    End Class
End Namespace
