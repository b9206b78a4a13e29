Imports System.Globalization
Imports System.Windows.Data

''' <summary>
''' Shows a duration in seconds as text: up to SekundenIstBis seconds as "n s", longer ones as
''' h:mm:ss.
''' </summary>
Public Class SekundenInTextConverter
    Implements IValueConverter

    Public Property SekundenIstBis As Integer

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        If value Is Nothing OrElse Not IsNumeric(value) Then Return ""
        Dim Sekunden = CDbl(value)
        If Sekunden <= SekundenIstBis Then Return $"{Math.Round(Sekunden)} s"
        Dim Dauer = TimeSpan.FromSeconds(Math.Round(Sekunden))
        Return $"{Math.Floor(Dauer.TotalHours)}:{Dauer.Minutes:00}:{Dauer.Seconds:00}"
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotSupportedException()
    End Function
End Class
