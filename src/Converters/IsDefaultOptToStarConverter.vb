' Labels the default option: a True binding value becomes the text "(Default)", and anything else
' becomes an empty string.
Imports System.Globalization
Imports System.Windows.Data

Namespace Converters
Public Class IsDefaultOptToStarConverter
    Implements IValueConverter

    ''' <summary>
    ''' Private, yet bindings still reach it through the IValueConverter interface it implements.
    ''' </summary>
    Private Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        If value = True Then
            Return "(Default)"
        Else
            Return ""
        End If
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return Nothing
    End Function
End Class
End Namespace
