' Colours a Boolean binding value: False gives a red brush and any other value gives a green one.
Imports System.Globalization
Imports System.Windows.Data
Imports System.Windows.Media

Namespace Converters
Public Class EnabledToRedOrGreenConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' The comparison is late-bound on Object, so the value is converted to Boolean at run
        ' time.
        If value = False Then
            Return Brushes.Red
        Else
            Return Brushes.Green
        End If
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return Nothing
    End Function
End Class
End Namespace
