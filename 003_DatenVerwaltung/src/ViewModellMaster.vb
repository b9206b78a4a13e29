' Base class for view models. It exposes the model object from Datenmodel.Daten.Instance as
' DModell, raises PropertyChanged for a given property name, and turns enum values into display
' texts.
Imports System.ComponentModel
Imports System.Reflection
Public Class ViewModellMaster
    Implements INotifyPropertyChanged


    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Public Property DModell As Datenmodel.Daten = Datenmodel.Daten.Instance
    Public Sub New()
    End Sub
    Public Sub OnPropertyChanged(value As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(value))
    End Sub

    ''' <summary>
    ''' Finds the field of the value by its name and returns the field's Description text, or the
    ''' name if there is none; for example FilterModi.Aktiv gives Nur aktive. The value must be a
    ''' declared member, because GetName returns Nothing otherwise.
    ''' </summary>
    Public Shared Function GetEnumDescription(e As [Enum]) As String
        Dim attribute As DescriptionAttribute
        Dim type = e.GetType()
        Dim member = type.GetField([Enum].GetName(type, e))

        attribute = CType(member.GetCustomAttribute(GetType(DescriptionAttribute)), DescriptionAttribute)
        If attribute Is Nothing Then
            Return e.ToString()
        Else
            Return attribute.Description
        End If
    End Function

End Class
