' Shows a DirectoryInfo binding value as its full path; any other value, Nothing included, becomes
' an empty string.
Imports System.Globalization
Imports System.IO
Imports System.Windows.Data

Namespace Converters
Public Class DirToPathConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        If TypeOf (value) Is DirectoryInfo Then
            Dim di As DirectoryInfo = CType(value, DirectoryInfo)
            Return di.FullName
        End If
        Return ""

    End Function

    ''' <summary>
    ''' One-way only: text edited in the bound control is never turned back into a directory.
    ''' </summary>
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return Nothing
    End Function
End Class
End Namespace
