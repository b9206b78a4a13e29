' Defines the storage-site data set: sites with a name, an owning Betrieb, their cells and a
' display colour. The constructor sets the element type, the UUID kind and the table schema. The
' colour is stored as text through FarbValue, which converts to and from the WPF Color held by
' Farbe. Every change to Farbe raises change notices for Farbe and for the brush derived from it,
' so bound views redraw.
Imports System.Collections.ObjectModel
Imports System.Windows.Media
Imports Datenmodel.GrundDaten
Imports Datenmodel.Stuff.KeyFunktionen

Namespace Lagerung
    Public Class LagerStandorte
        Inherits DatenMaster
        Public Property LagerListe As New ObservableDictionary(Of Guid, LagerStandort)
        Public Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)
            HauptKlasse = True
            Variablenname = NameOf(LagerListe)
            MyType = GetType(LagerStandort)
            _datenArt = UUIDArt.LagerStandort
            Tabelle = New Datenbank.Tabelle(Me, "Lagerstandort", "", New Dictionary(Of String, Spalte) From {
                {"Id", New Spalte("", Datenbank.DatenArt.UUID, UUIDArt.LagerStandort, Nothing)},
                {"geloescht", New Spalte("", Datenbank.DatenArt.BOOL)},
                {"Name", New Spalte("", Datenbank.DatenArt.VARCHAR(50))},
                {"Betrieb", New Spalte("", Datenbank.DatenArt.UUID, UUIDArt.Betrieb, "Id")},
                {"FarbValue", New Spalte("", Datenbank.DatenArt.VARCHAR(10))}
            }, False)
        End Sub
        Public Class LagerStandort
            Inherits DatenElemetMaster
            Public Property Name As String
            Public Property Betrieb As Betriebe.Betrieb
            Public Property Zellen As New ObservableCollection(Of LagerZellen.LagerZelle)
            Public Sub New(P As DatenMaster)
                MyBase.New()
                parent = P
            End Sub
            Public Property FarbValue As String
                Get
                    ' Color.ToString gives "#AARRGGBB". For example, opaque red is written as
                    ' "#FFFF0000".
                    Return Farbe.ToString
                End Get
                Set(value As String)
                    ' ColorConverter accepts both hex text and named colours, so "Red" and
                    ' "#FFFF0000" both give opaque red. Text it cannot parse raises an exception
                    ' here.
                    Farbe = CType(ColorConverter.ConvertFromString(value), Color)
                End Set
            End Property
            ''' <summary>
            ''' Nothing until set, so a site with no colour yet reads as Transparent, which is stored as
            ''' "#00FFFFFF". Held as Object, so the class loads where the WPF assemblies are missing.
            ''' </summary>
            Private _Farbe As Object
            Public Property Farbe As Color
                Get
                    If _Farbe Is Nothing Then
                        ' The default is cached on first read, so later reads return the same
                        ' value without checking again.
                        _Farbe = Colors.Transparent
                    End If
                    ' _Farbe is Object, so the boxed Color is converted back on return.
                    Return _Farbe
                End Get
                Set(value As Color)
                    _Farbe = value
                    OnPropertyChanged(NameOf(Farbe))
                    ' FarbBrush is computed from Farbe and has no setter, so it must be announced
                    ' here or bindings to it would show the old colour.
                    OnPropertyChanged(NameOf(FarbBrush))
                End Set
            End Property

            Public ReadOnly Property FarbBrush As Brush
                Get
                    ' A new brush is built on each read, so its colour always matches the current
                    ' Farbe.
                    Return New SolidColorBrush(Farbe)
                End Get
            End Property
        End Class


    End Class
End Namespace
