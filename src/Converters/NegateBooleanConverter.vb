' Inverts a Boolean binding value: True gives False, and any other value gives True.
Imports System.Globalization
Imports System.Windows.Data

Namespace Converters
Public Class NegateBooleanConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        If value = True Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns Nothing instead of inverting back, so the converter is meant for one-way bindings.
    ''' </summary>
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return Nothing
    End Function
End Class
End Namespace
