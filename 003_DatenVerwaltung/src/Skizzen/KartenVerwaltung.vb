' Opens a modal window for assigning sketches to field records and, once it closes, saves
' everything the assignment step logged. ShowKarten builds the window with its assignment tab and
' view model, then waits in ShowDialog. After the window closes it turns the change log into one
' batch of queries. AktuellerIndex, bound from the window, builds the drawing tab only when that
' tab is first selected, so ShowKarten must run first to create the window it fills.
Imports System.Windows
Imports System.Windows.Data
Imports Datenmodel
Imports MapViewer


Namespace Skizzen
    Public Class KartenVerwaltung
        Inherits ViewModellMaster
        Public Sub ShowKarten(Jahr As Integer, SchlagView As ListCollectionView)

            ' The window is sized to 95 % of the main window's width and 90 % of its height, and
            ' is centred on it.
            fKarten = New fwpSkizzenverwaltung
            ZuOrdnen = New vmSkizzenZuordnen(SchlagView, fKarten)
            fKarten.Owner = DModell.MainWindow
            fKarten.Width = DModell.MainWindow.Width * 0.95
            fKarten.Height = DModell.MainWindow.Height * 0.9
            fKarten.WindowStartupLocation = WindowStartupLocation.CenterOwner

            fKarten.DataContext = Me
            Dim co As New ucSkizzenZuordnen
            co.panContent.Children.Add(ZuOrdnen.MapViewer())
            ZuOrdnen.MapViewer.CenterMap(True)
            co.DataContext = ZuOrdnen
            fKarten.tabZuordnen.Content = co
            fKarten.ShowDialog()

            ' This code runs only after the user closes the dialog, so every assignment made in it
            ' is already in ZuOrdnen.ChangeLog.
            Dim changeList As New List(Of Datenbank.Query)
            ' For each logged entry, and for each item in its SatzListe, a GeoDaten marked Insert
            ' adds its queries before the record's own. New geodata therefore come ahead of the
            ' record in the batch.
            For Each e In ZuOrdnen.ChangeLog
                If e.GeoDaten IsNot Nothing Then
                    If e.GeoDaten.Insert Then changeList.AddRange(e.GeoDaten.Speichern(False, True, Nothing))
                End If
                changeList.AddRange(e.Speichern(False, True, Nothing))
                If e.SatzListe IsNot Nothing Then
                    For Each s In e.SatzListe
                        If s.GeoDaten IsNot Nothing Then
                            If s.GeoDaten.Insert Then changeList.AddRange(s.GeoDaten.Speichern(False, True, Nothing))
                        End If
                        changeList.AddRange(s.Speichern(False, True, Nothing))
                    Next
                End If
            Next
            DModell.Query(changeList, False, False)
        End Sub

        Private fKarten As fwpSkizzenverwaltung

        Private ZuOrdnen As vmSkizzenZuordnen
        Private SZeichnen As vmSkizzenZeichnen
        Private _AktuellerIndex As Integer
        Public Property AktuellerIndex As Integer
            Get
                Return _AktuellerIndex
            End Get
            Set(value As Integer)
                _AktuellerIndex = value

                ' Index 0 needs nothing because ShowKarten already filled that tab. Index 1 builds
                ' the drawing tab once; SZeichnen stays set, so later visits reuse it.
                Select Case _AktuellerIndex
                    Case 0
                    Case 1
                        If SZeichnen Is Nothing Then

                            SZeichnen = New vmSkizzenZeichnen()
                            Dim co As New ucSkizzeZeichnen
                            co.panContent.Children.Add(SZeichnen.MapViewer())
                            SZeichnen.MapViewer.CenterMap(True)
                            co.DataContext = SZeichnen
                            fKarten.tabZeichnen.Content = co
                        End If
                End Select
            End Set
        End Property
    End Class


End Namespace
