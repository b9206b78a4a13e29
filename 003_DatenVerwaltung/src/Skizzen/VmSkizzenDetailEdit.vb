' Backs the edit window for one sketch detail. It holds the detail's GeoData, the points clicked
' so far and the chosen detail type, and redraws the detail on the parent's map whenever the
' points change. Points arrive through OnAddPunkt from the parent's map clicks; the collection's
' change event then refreshes the point count, the colour and the drawing. Validation runs through
' IDataErrorInfo, whose per-field checks fill flags that DatenOK combines. The parent reads
' PunktListe and GeoDaten back when the user confirms.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Media
Imports Datenmodel
Imports Datenmodel.GrundDaten.GeoDaten
Imports MapViewer

Namespace Skizzen
    Public Class VmSkizzenDetailEdit

        Inherits ViewModellMaster
        Implements IDataErrorInfo

        Public Sub New(p As VmSkizzenDetails)
            Parent = p
        End Sub
        Public Property Parent As VmSkizzenDetails
        Public Property GeoDaten As GeoData
        Public Property AktuellerTyp As VmSkizzenDetails.SkizzenTypen
            Get
                ' Finds the parent's type entry whose Typ matches the detail's LinienTyp; the
                ' result is Nothing when that type is not in the list.
                Return Parent.SkizzenTypenListe.Where(Function(T) T.Typ = GeoDaten.LinienTyp).FirstOrDefault
            End Get
            Set(value As VmSkizzenDetails.SkizzenTypen)
                GeoDaten.LinienTyp = value.Typ
                OnPropertyChanged("BrauchtName")
                OnPropertyChanged("Name")
                OnPropertyChanged("PunktZahl")
                OnPropertyChanged("ZeigeClear")
                ' Switching to a point-like type keeps only the first point, removing from the
                ' end: four points lose indices 3, 2 and 1. Each removal raises CollectionChanged
                ' and a redraw.
                If AktuellerTyp.Punkfoermig AndAlso PunktListe.Count > 1 Then
                    For n = PunktListe.Count - 1 To 1 Step -1

                        PunktListe.RemoveAt(n)
                    Next
                End If
                DrawLine()
            End Set
        End Property
        Public ReadOnly Property BrauchtName As Boolean
            Get
                ' Drainage, fence and field entry points need no name; every other type does.
                If AktuellerTyp.Typ = GeoDetailTyp.Drainage Or AktuellerTyp.Typ = GeoDetailTyp.Fence Or AktuellerTyp.Typ = GeoDetailTyp.PointFieldEntryPoint Then
                    Return False
                Else
                    Return True
                End If
            End Get
        End Property
        Public ReadOnly Property ZeigeClear As Boolean
            Get
                Return Not AktuellerTyp.Punkfoermig
            End Get
        End Property
        Public Property Name As String
            Get
                Return GeoDaten.Name
            End Get
            Set(value As String)
                GeoDaten.Name = value
            End Set
        End Property

        Public Property TypAenderbar As Boolean


        Public ReadOnly Property DatenOK As Boolean


            Get
                ' Both flags are set by the Item validator. The name flag is ignored when the
                ' current type needs no name.
                Return (If(BrauchtName, bName, True) And bAnzahl)
            End Get
        End Property

        Private WithEvents _PunktListe As New ObservableCollection(Of Punkt)

        Public Property PunktListe As ObservableCollection(Of Punkt)
            Get
                Return _PunktListe
            End Get
            Set(value As ObservableCollection(Of Punkt))
                _PunktListe = value
            End Set
        End Property
        Public ReadOnly Property PunktZahl
            Get
                Return PunktListe.Count
            End Get


        End Property
        ''' <summary>
        ''' Red means too few points for the type: always with 0 points, with 1 point unless the
        ''' type is point-like, and with 2 points for an area type. For example, a line with 2
        ''' points shows green, but an area needs 3.
        ''' </summary>
        Public ReadOnly Property PunktFarbe As Brush
            Get
                If PunktZahl = 0 Then Return Brushes.Red
                If PunktZahl = 1 Then
                    If AktuellerTyp.Punkfoermig Then Return Brushes.LightGreen
                    Return Brushes.Red
                End If
                If PunktZahl = 2 Then
                    If AktuellerTyp.Flaechig Then Return Brushes.Red
                    Return Brushes.LightGreen
                End If
                Return Brushes.LightGreen
            End Get


        End Property
        Private Sub _PunktListe_CollectionChanged(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs) Handles _PunktListe.CollectionChanged
            OnPropertyChanged("PunktZahl")
            OnPropertyChanged("PunktFarbe")
            DrawLine()
        End Sub
        Friend Sub DrawLine()
            ' An empty list draws nothing, so clearing the points leaves the map as OnClear reset
            ' it.
            If PunktListe.Count > 0 Then
                Parent.MapView.NummernClear()
                Parent.MapView.DrawDetailInfo(GeoDaten, True)
                Parent.MapView.DrawAnfasser(PunktListe.ToList, Nothing)
            End If
        End Sub
        ''' <summary>
        ''' Resets the map's routes through the parent and drops every kind of stored geometry, so a
        ''' new point set starts from nothing.
        ''' </summary>
        Public Sub OnClear()
            Parent.OnClear()
            PunktListe.Clear()
            GeoDaten.Polygon = Nothing
            GeoDaten.Punkt = Nothing
            If GeoDaten.PolyLine IsNot Nothing Then GeoDaten.PolyLine.Clear()
        End Sub
        Public Sub OnAddPunkt(p As Punkt)
            ' A point-like detail holds one point, so each click replaces the previous one. Other
            ' types append to PolyLine, area types included; their Polygon is built from
            ' PunktListe only on confirm.
            If AktuellerTyp.Punkfoermig Then
                OnClear()
                GeoDaten.Punkt = p

            Else
                GeoDaten.PolyLine.Add(p)

            End If
            ' Adding here raises CollectionChanged, which updates PunktZahl and PunktFarbe and
            ' redraws.
            PunktListe.Add(p)
        End Sub
        Dim bName
        Dim bAnzahl
        ''' <summary>
        ''' WPF binding calls this per property. It records whether Name and PunktZahl passed
        ''' WertCheck and raises DatenOK so the OK state follows the latest checks.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal columnName As String) As String Implements IDataErrorInfo.Item
            Get
                Dim Warn As String = ""
                Select Case columnName
                    Case "Name"
                        If BrauchtName Then
                            bName = WertCheck(Name, Warn, 3, False, False, Nothing, 0, False)
                        Else
                            bName = True
                        End If
                    Case "PunktZahl"
                        bAnzahl = WertCheck(PunktZahl, Warn, 0, True, False, Nothing, 0, False)
                End Select
                OnPropertyChanged("DatenOK")

                Return Warn
            End Get
        End Property
        Public ReadOnly Property [Error]() As String Implements IDataErrorInfo.Error
            Get
                Return ""
            End Get
        End Property


    End Class
End Namespace
