' Gives view models a shared base: each instance is tied in its constructor to the single
' Daten.Instance through DModell. It also raises PropertyChanged for a named property and offers a
' helper that reads an enum member's Description text.
Imports System.ComponentModel
Imports System.Reflection

Public Class ViewModellMaster
    Implements System.ComponentModel.INotifyPropertyChanged
    Sub New()
        ' This runs before any derived constructor, so DatenViewMaster's constructor can already
        ' set DModell.MenuPosition.
        DModell = Daten.Instance
    End Sub
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Public Sub OnPropertyChanged(ByVal value As String)
        Dim args As New PropertyChangedEventArgs(value)
        RaiseEvent PropertyChanged(Me, args)
    End Sub
    Public Property DModell As Daten
    Public Shared Function GetEnumDescription(e As [Enum]) As String
        Dim fieldInfo As FieldInfo = e.[GetType]().GetField(e.ToString())

        Dim attributes As DescriptionAttribute() = DirectCast(fieldInfo.GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())

        ' If the member has no DescriptionAttribute, its plain name from ToString is returned
        ' instead.
        Return If(attributes IsNot Nothing AndAlso attributes.Length > 0, attributes(0).Description, e.ToString())
    End Function
End Class

''' <summary>
''' Dieselbe Basis der ViewModels unter dem Namen, den ImExport verwendet
''' </summary>
Public Class ViewModelMaster
    Inherits ViewModellMaster
End Class
