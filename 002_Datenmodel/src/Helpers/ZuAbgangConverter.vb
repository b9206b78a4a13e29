Imports System.Globalization
Imports System.Windows.Data

Namespace Helpers.Converter

    ''' <summary>
    ''' Direction of a stock movement: True (intake) gives 1, False (output) gives -1.
    ''' </summary>
    Public Class ZuAbgangConverter
        Implements IValueConverter

        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
            ' Any value that is not a Boolean, Nothing included, yields Binding.DoNothing, so WPF
            ' leaves the target as it is.
            If TypeOf value Is Boolean Then Return If(CBool(value), 1, -1)
            Return Binding.DoNothing
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            ' Zero and above map back to True, negatives to False, so 1 and -1 round-trip; CDbl
            ' throws on text that is not a number.
            Return CDbl(value) >= 0
        End Function
    End Class

    ''' <summary>
    ''' Text of a stock movement: True (intake) gives "Aufnahme", False (output) gives "Abgabe".
    ''' </summary>
    Public Class ZuAbGangTextConverter
        Implements IValueConverter

        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
            If TypeOf value Is Boolean Then Return If(CBool(value), "Aufnahme", "Abgabe")
            ' As in ZuAbgangConverter, input that is not a Boolean leaves the target unchanged.
            Return Binding.DoNothing
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            ' String.Equals compares ordinally and case-sensitively, so only exactly "Aufnahme"
            ' gives True; "Abgabe", Nothing or any other casing give False.
            Return "Aufnahme".Equals(value)
        End Function
    End Class

End Namespace
