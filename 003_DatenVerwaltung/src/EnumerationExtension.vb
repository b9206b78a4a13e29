' Turns an enum type into value/description pairs for XAML binding, and supplies a one-way
' converter from enum values to integers. The markup extension receives the enum type and
' validates it in the property setter. ProvideValue then builds one EnumerationMember per value
' from Enum.GetValues, taking the text from a DescriptionAttribute when present and the member
' name otherwise.
Imports System
Imports System.ComponentModel
Imports System.Windows.Data
Imports System.Windows.Markup

Public Class EnumerationExtension
    Inherits MarkupExtension

    Private _enumType As Type
    Public Sub New(enumType As Type)
        If enumType Is Nothing Then Throw New ArgumentNullException("enumType")
        ' Assigning through the property rather than the field makes the constructor run the
        ' Nullable unwrapping and the enum check.
        Me.EnumType = enumType
    End Sub

    Public Property EnumType As Type
        Get
            Return _enumType
        End Get
        Private Set(value As Type)

            If _enumType = value Then Return

            ' Nullable(Of T) is unwrapped, so a nullable enum type yields the same items as the
            ' plain enum; any other non-enum type is rejected.
            Dim actualType = If(Nullable.GetUnderlyingType(value), value)

            If actualType.IsEnum = False Then Throw New ArgumentException("Type must be an Enum.")

            _enumType = actualType

        End Set
    End Property

    Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object
        Dim enumValues = [Enum].GetValues(EnumType)

        Return (
        From enumValue In enumValues
        Select New EnumerationMember() With {
            .Value = enumValue,
            .Description = GetDescription(enumValue)
        }).ToArray()
    End Function

    Private Function GetDescription(enumValue As Object) As String
        ' The field is found by the value's name; when it has no DescriptionAttribute, TryCast
        ' gives Nothing and the name itself is used.
        Dim descAttribute = TryCast(EnumType.GetField(enumValue.ToString()).GetCustomAttributes(GetType(DescriptionAttribute), False).FirstOrDefault(), DescriptionAttribute)

        Return If(descAttribute Is Nothing, enumValue.ToString(), descAttribute.Description)

    End Function

    Public Class EnumerationMember

        Public Property Description() As String
        Public Property Value() As Object
    End Class
End Class

Public Class EnumValueConverter
    Implements IValueConverter

    Public Function Convert(value As Object,
                            targetType As System.Type,
                            parameter As Object,
                            culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        ' Returns the enum's numeric value; binding back is not supported, so use this only in
        ' one-way bindings.
        Return CInt(value)
    End Function

    Public Function ConvertBack(value As Object,
                                targetType As System.Type,
                                parameter As Object,
                                culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Throw New NotSupportedException()
    End Function
End Class
