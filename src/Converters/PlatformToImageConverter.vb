' Picks an icon file path for the platform binding value: AutoCAD and Revit each map to their own
' relative image path, and any other platform gives an empty string.
Imports System.Globalization
Imports System.Windows.Data
Imports GarbeRen.Common

Namespace Converters
Public Class PlatformToImageConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' Late-bound comparison of the Object value with each enum member, tried in order.
        If value = GarbeRenPlatform.AutoCAD Then
            Return "..\Images\32\AutoCAD_32.png"
        ElseIf value = GarbeRenPlatform.Revit Then
            Return "..\Images\32\Revit_32.png"
        End If
        Return ""
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return Nothing
    End Function
End Class
End Namespace
