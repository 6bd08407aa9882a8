' Makes text bold when its bound value is True, and normal weight for any other value.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Converters
Public Class TrueToBoldConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        If value = True Then
            Return FontWeights.Bold
        Else
            Return FontWeights.Normal
        End If
    End Function

    ''' <summary>
    ''' Returns Nothing, so the converter is meant for one-way bindings.
    ''' </summary>
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return Nothing
    End Function

End Class
End Namespace
