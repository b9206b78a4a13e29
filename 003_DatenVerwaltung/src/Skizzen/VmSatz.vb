Imports System.Windows.Media
Imports Datenmodel.GrundDaten.GeoDaten

Namespace Skizzen
''' <summary>
''' Wraps one Satz for the sketch list. Satz must be set before any property is read.
''' </summary>
Public Class VmSatz
    Inherits ViewModellMaster

    Public Property Satz As Datenmodel.GrundDaten.Saetze.Satz
    Public Property Parent As vmSchlag

    ''' <summary>
    ''' Reads and writes go straight through to Satz.GeoDaten, so setting a sketch changes the
    ''' wrapped Satz itself.
    ''' </summary>
    Public Property Skizze As GeoData
        Get
            Return Satz.GeoDaten
        End Get
        Set(value As GeoData)
            Satz.GeoDaten = value
            ' Hintergrund and HatSkizze store nothing and are computed from GeoDaten, so bound
            ' views refresh only through these notices.
            OnPropertyChanged("Hintergrund")
            OnPropertyChanged("HatSkizze")
        End Set
    End Property

    Public ReadOnly Property Hintergrund As Brush
        Get
            ' A new brush is built on every read: YellowGreen once geo data exists, otherwise
            ' Transparent.
            If Satz.GeoDaten Is Nothing Then
                Return New SolidColorBrush(Colors.Transparent)
            Else
                Return New SolidColorBrush(Colors.YellowGreen)
            End If
        End Get
    End Property

    Public ReadOnly Property HatSkizze As Boolean
        Get
            Return Satz.GeoDaten IsNot Nothing
        End Get
    End Property
End Class
End Namespace
