' Shared base for view models that raises property change notifications by name and creates the
' data model on first access.
Imports System.ComponentModel
Imports System.IO.Compression
Imports System.Windows.Ink
Imports System.Windows.Markup
Imports System.Xml.Serialization
Imports Datenmodel
Imports Datenmodel.Buchen
Imports Datenmodel.Flächen

Partial Public Class ViewModelMaster
    Implements System.ComponentModel.INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Public Sub OnPropertyChanged(value As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(value))
    End Sub

    Private _DModell As Daten
    Public ReadOnly Property DModell As Daten
        Get
            ' Fetched once per instance through Daten.Instance for Mandanten, then cached. With
            ' extended logging, the creation is logged locally.
            If _DModell Is Nothing Then
                _DModell = Daten.Instance(Mandanten)
                If _DModell.LogErweitert Then _DModell.OnPrint($"ViewModellmaster -> New {ToString()}", Daten.MsgTyps.LogLokal)
            End If
            Return _DModell
        End Get
    End Property
End Class
