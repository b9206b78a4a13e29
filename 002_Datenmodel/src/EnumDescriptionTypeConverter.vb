''' <summary>
''' Turns enum values into display text for component-model conversion. For a String target it looks
''' up the field named by the value and returns that field's DescriptionAttribute text, or the plain
''' member name when no non-empty description is present. Nothing gives an empty string, and so does
''' a value with no matching field, such as an undefined number like 7 or a combination "A, B". Any
''' other target type is handed to EnumConverter.
''' </summary>
Public Class EnumDescriptionTypeConverter
    Inherits System.ComponentModel.EnumConverter

    Public Sub New(type As Type)
        MyBase.New(type)
    End Sub

    Public Overrides Function ConvertTo(context As System.ComponentModel.ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object, destinationType As Type) As Object
        If destinationType = GetType(String) Then
            If value IsNot Nothing Then
                Dim fi As System.Reflection.FieldInfo = value.GetType().GetField(value.ToString())
                If fi IsNot Nothing Then
                    Dim attributes = DirectCast(fi.GetCustomAttributes(GetType(System.ComponentModel.DescriptionAttribute), False), System.ComponentModel.DescriptionAttribute())
                    Return If(attributes.Length > 0 AndAlso Not String.IsNullOrEmpty(attributes(0).Description), attributes(0).Description, value.ToString())
                End If
            End If
            Return String.Empty
        Else
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End If
    End Function
End Class
