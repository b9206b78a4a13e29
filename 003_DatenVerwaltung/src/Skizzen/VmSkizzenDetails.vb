' Runs the window that lists, edits and deletes the details of one sketch, such as obstacles,
' fences and flags, drawn on a map control. ShowSkizzenDetails loads the detail types, draws the
' sketch and its non-deleted details, and opens the window modally. OnEdit opens a non-modal edit
' window backed by a VmSkizzenDetailEdit, and while it is open, map clicks become points for that
' editor. OnOK writes the edited geometry back, saves and redraws; OnCancel closes the editor and
' restores the map. OnDelete marks the selected detail deleted and saves it.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports Datenmodel
Imports Datenmodel.GrundDaten.GeoDaten
Imports MapViewer

Namespace Skizzen
    Public Class VmSkizzenDetails
        Inherits ViewModellMaster
        ''' <summary>
        ''' A detail type shown in the type picker; its kind comes from the enum value's range.
        ''' Above 100 and below 200 is point-like, above 200 is area-like, and anything else is
        ''' treated as a line: 150 is point-like, 250 area-like, and 200 is neither.
        ''' </summary>
        Public Class SkizzenTypen
            Public Property Name As String
            Public Property Typ As GeoDetailTyp
            Public ReadOnly Property Punkfoermig As Boolean
                Get
                    Return Typ > 100 AndAlso Typ < 200
                End Get
            End Property
            Public ReadOnly Property Flaechig As Boolean
                Get
                    Return Typ > 200
                End Get
            End Property
        End Class

        Public Sub ShowSkizzenDetails(gd As GeoData, CWindow As Window)
            ListeErzeugen()
            fSkizzen = New fwpSkizzenDetail
            Skizze = gd
            fSkizzen.Owner = CWindow
            fSkizzen.Width = CWindow.Width * 0.95
            fSkizzen.Height = CWindow.Height * 0.95
            fSkizzen.WindowStartupLocation = WindowStartupLocation.CenterOwner
            fSkizzen.panMap.Children.Add(MapView)
            MapView.AddSkizze(gd, Colors.White, True, True)
            ' Only non-deleted children of the listed detail types go into DetailDaten and onto
            ' the map; other child kinds are neither listed nor drawn.
            For Each e In Skizze.GeoChilds.Values
                If Not e.geloescht Then
                    Select Case e.LinienTyp
                        Case GeoDetailTyp.Drainage,
                        GeoDetailTyp.Fence, GeoDetailTyp.FlagLine, GeoDetailTyp.PointFieldEntryPoint, GeoDetailTyp.PointFlag,
                            GeoDetailTyp.ObstacleLine, GeoDetailTyp.PointObstacle, GeoDetailTyp.ObstacleArea, GeoDetailTyp.FlagArea
                            DetailDaten.Add(e)
                            MapView.DrawDetailInfo(e, False)
                    End Select
                End If
            Next

            fSkizzen.DataContext = Me
            fSkizzen.ShowDialog()

        End Sub

        Friend WithEvents MapView As New ucMapForm
        Public Property Skizze As GeoData
        Public Property DetailDaten As New ObservableCollection(Of GeoData)


        Public Property AktuellesDetail As GeoData
        Public Sub OnEdit(neu As Boolean)

            SkizzenDetailED = New VmSkizzenDetailEdit(Me)
            If neu Then
                ' A new detail gets its own Id, the sketch as parent and type ObstacleLine. Only new
                ' details may change type.
                SkizzenDetailED.GeoDaten = New GeoData(DModell.Grunddaten.GeoDaten)
                SkizzenDetailED.GeoDaten.CreateNewId()
                SkizzenDetailED.GeoDaten.LinienTyp = GeoDetailTyp.ObstacleLine
                SkizzenDetailED.GeoDaten.ParentGeoDataID = Skizze.Id
                SkizzenDetailED.TypAenderbar = True
            Else
                ' The original is taken off the map while it is edited; OnCancel draws it again if
                ' the edit is dropped.
                MapView.RemoveItem(AktuellesDetail)

                ' The editor works on a clone, so the listed original stays unchanged until OnOK
                ' replaces it.
                SkizzenDetailED.GeoDaten = AktuellesDetail.Clone(Nothing)
                SkizzenDetailED.TypAenderbar = False
                ' Copies the stored geometry into PunktListe according to the type: a single
                ' Punkt, the Polygon or the PolyLine. Each Add triggers a redraw in the editor.
                If SkizzenDetailED.AktuellerTyp.Punkfoermig Then
                    SkizzenDetailED.PunktListe.Add(AktuellesDetail.Punkt)
                ElseIf SkizzenDetailED.AktuellerTyp.Flaechig Then
                    For Each e In AktuellesDetail.Polygon
                        SkizzenDetailED.PunktListe.Add(e)
                    Next
                Else
                    For Each e In AktuellesDetail.PolyLine
                        SkizzenDetailED.PunktListe.Add(e)
                    Next
                End If
                SkizzenDetailED.DrawLine()

            End If
            ' From here on, map clicks add points to this editor.
            FormularOffen = True
            fSkizzeEdit = New fwpDetailEdit
            fSkizzeEdit.Owner = fSkizzen
            fSkizzeEdit.DataContext = SkizzenDetailED
            ' Places the edit window 50 px below the top of the details window, with its right
            ' edge 20 px inside the details window's right edge.
            fSkizzeEdit.Top = fSkizzen.Top + 50
            fSkizzeEdit.Left = fSkizzen.Left + fSkizzen.Width - fSkizzeEdit.Width - 20
            fSkizzeEdit.Show()
        End Sub
        Public Sub OnDelete()
            If AktuellesDetail Is Nothing Then Exit Sub
            ' Nothing changes unless the user confirms. A confirmed delete is saved at once, not
            ' on OnOK.
            If Rückfrage(Nothing, "") Then
                MapView.RemoveItem(AktuellesDetail)
                AktuellesDetail.geloescht = True
                AktuellesDetail.Speichern(True, True, Nothing)
                DetailDaten.Remove(AktuellesDetail)
            End If
        End Sub
        Public Sub OnOK()

            ' A point-like detail without a point is not saved, and the edit window stays open.
            If SkizzenDetailED.AktuellerTyp.Punkfoermig AndAlso SkizzenDetailED.PunktListe.Count = 0 Then Exit Sub
            If Not SkizzenDetailED.GeoDaten.Id.HasValue Then SkizzenDetailED.GeoDaten.CreateNewId()
            ' The geometry is cleared and rebuilt from PunktListe, so afterwards only the field
            ' that matches the type holds points.
            SkizzenDetailED.GeoDaten.ClearGData()
            If SkizzenDetailED.AktuellerTyp.Punkfoermig Then
                SkizzenDetailED.GeoDaten.Punkt = SkizzenDetailED.PunktListe(0)
            ElseIf SkizzenDetailED.AktuellerTyp.Flaechig Then
                SkizzenDetailED.GeoDaten.Polygon = SkizzenDetailED.PunktListe.ToList
            Else
                SkizzenDetailED.GeoDaten.PolyLine = SkizzenDetailED.PunktListe.ToList

            End If

            ' For an existing detail the clone carries the original's Id, so the old list entry is
            ' removed before the edited one is added, keeping one entry per Id.
            If Not SkizzenDetailED.TypAenderbar Then DetailDaten.Remove(DetailDaten.FirstOrDefault(Function(D) D.Id.Equals(SkizzenDetailED.GeoDaten.Id)))
            DetailDaten.Add(SkizzenDetailED.GeoDaten)
            SkizzenDetailED.GeoDaten.Speichern(True, True, Nothing)
            MapView.DrawDetailInfo(SkizzenDetailED.GeoDaten, False)
            ' False skips redrawing the old detail, since the saved version has replaced it on the
            ' map.
            OnCancel(False)

        End Sub
        Public Sub OnCancel(Optional AddOldSkizze As Boolean = True)
            ' Redraws the detail that OnEdit took off the map, for an edit that was abandoned.
            If AddOldSkizze Then
                If AktuellesDetail IsNot Nothing Then MapView.DrawDetailInfo(AktuellesDetail, False)
            End If
            If fSkizzeEdit IsNot Nothing Then fSkizzeEdit.Close()
            fSkizzeEdit = Nothing
            FormularOffen = False
            OnClear()

        End Sub

        Public Property SkizzenTypenListe As New List(Of SkizzenTypen)
        Private ChangeList As New List(Of GeoData)
        ''' <summary>
        ''' Appends the nine types the picker offers. The entries are added to the list, not
        ''' replacing what is already there.
        ''' </summary>
        Private Sub ListeErzeugen()
            SkizzenTypenListe.Add(New SkizzenTypen With {.Name = "Einfahrpunkt", .Typ = GeoDetailTyp.PointFieldEntryPoint})
            SkizzenTypenListe.Add(New SkizzenTypen With {.Name = "Gefahrenpunkt", .Typ = GeoDetailTyp.PointObstacle})
            ' New details default to ObstacleLine, so they start as this entry.
            SkizzenTypenListe.Add(New SkizzenTypen With {.Name = "Gefahr linienförmig", .Typ = GeoDetailTyp.ObstacleLine})
            SkizzenTypenListe.Add(New SkizzenTypen With {.Name = "Gefahr flächig", .Typ = GeoDetailTyp.ObstacleArea})
            SkizzenTypenListe.Add(New SkizzenTypen With {.Name = "Zaun", .Typ = GeoDetailTyp.Fence})

            SkizzenTypenListe.Add(New SkizzenTypen With {.Name = "Drainage", .Typ = GeoDetailTyp.Drainage})
            SkizzenTypenListe.Add(New SkizzenTypen With {.Name = "Hinweis Punkt", .Typ = GeoDetailTyp.PointFlag})
            SkizzenTypenListe.Add(New SkizzenTypen With {.Name = "Hinweis linienförmig", .Typ = GeoDetailTyp.FlagLine})
            SkizzenTypenListe.Add(New SkizzenTypen With {.Name = "Hinweis flächig", .Typ = GeoDetailTyp.FlagArea})

        End Sub


        Public Sub OnClear()

            MapView.ClearRouten(True)
        End Sub
        Dim SkizzenDetailED As VmSkizzenDetailEdit
        ''' <summary>
        ''' Clicks count only while an edit window is open. X and Y go to Punkt in reverse order, so
        ''' a click at X=8, Y=49 becomes Punkt(49, 8).
        ''' </summary>
        Private Sub MapView_PoistionClick(X As Double, Y As Double) Handles MapView.PoistionClick
            If FormularOffen Then
                SkizzenDetailED.OnAddPunkt(New Punkt(Y, X))
            End If
        End Sub
        Private FormularOffen As Boolean
        Private fSkizzen As fwpSkizzenDetail
        Private fSkizzeEdit As fwpDetailEdit
    End Class
End Namespace
