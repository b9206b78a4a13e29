Imports System.Globalization
Imports System.Windows.Data
Imports Datenmodel.Betriebsmittel.ZuAbgaengeMengen

Namespace Konverter
    ''' <summary>
    ''' True when a stock movement is a receipt of the current farm (the farm is its receiver).
    ''' </summary>
    Public Class ZuAbgangConverter
        Implements IValueConverter

        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
            Dim Bewegung = TryCast(value, ZuAbgangMenge)
            If Bewegung Is Nothing Then Return False
            Return Bewegung.Aufnehmer Is Datenmodel.Daten.Instance.AktuellerBetrieb
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            Throw New NotSupportedException()
        End Function
    End Class

    ''' <summary>
    ''' "Zugang" or "Abgang" for a stock movement, seen from the current farm.
    ''' </summary>
    Public Class ZuAbGangTextConverter
        Implements IValueConverter

        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
            If TryCast(value, ZuAbgangMenge) Is Nothing Then Return ""
            Return If(CBool(New ZuAbgangConverter().Convert(value, GetType(Boolean), parameter, culture)), "Zugang", "Abgang")
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            Throw New NotSupportedException()
        End Function
    End Class
End Namespace
