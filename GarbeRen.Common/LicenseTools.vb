Imports System.Windows
Imports GarbeRen.Common.QLM

''' <summary>
''' The licence check the program runs at start.
''' </summary>
Public Module LicenseTools

    ''' <summary>
    ''' Asks the validator for its verdict. When it refuses, its reason is shown before False is
    ''' returned.
    ''' </summary>
    Public Function IsValid(lv As LicenseValidator, settingsFilePath As String, windowHandle As IntPtr) As Boolean
        Dim valid As Boolean = lv.ValidateLicense(windowHandle)
        If Not valid Then
            MessageBox.Show(lv.Reason & vbCrLf & vbCrLf & "Licence settings: " & settingsFilePath, "GarbeRen Dispatch", MessageBoxButton.OK, MessageBoxImage.Warning)
        End If
        Return valid
    End Function

End Module
