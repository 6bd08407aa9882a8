' Stand-in for the QLM licence library and its activation server, which can't be had here.
' It always refuses: no key, setting, date or file makes it pass.

Namespace QLM
''' <summary>
''' Checks the licence kept in the licence settings file. This stand-in has no licence server to ask,
''' so every check refuses.
''' </summary>
Public Class LicenseValidator
    Public Sub New(settingsFilePath As String)
    End Sub

    ''' <summary>
    ''' What the last check found, shown when it refuses and in the About window.
    ''' </summary>
    Public ReadOnly Property Reason As String = "No licence: the licence server cannot be reached."

    ''' <summary>
    ''' Always False: this stand-in refuses every licence.
    ''' </summary>
    Public Function ValidateLicense(windowHandle As IntPtr) As Boolean
        Return False
    End Function
End Class
End Namespace
