' Shows an element only when its bound value is False; any other value collapses it, so it takes
' no layout space.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Converters
Public Class FalseToVisibleConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        If value = False Then
            Return Visibility.Visible
        Else
            Return Visibility.Collapsed
        End If
    End Function

    ''' <summary>
    ''' Returns Nothing, so the converter suits one-way bindings only.
    ''' </summary>
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return Nothing
    End Function
End Class
End Namespace
