Imports System.Windows
Imports System.Windows.Navigation
Imports GarbeRen.Common.QLM

Namespace Views
''' <summary>
''' Shows the version, the licence state, the licence settings file and a link to the release notes.
''' </summary>
Partial Public Class About
    Inherits Window

    ''' <summary>
    ''' isStandAloneDispatch marks the window as opened from the stand-alone dispatch program, its
    ''' only caller, which always passes True.
    ''' </summary>
    Public Sub New(lv As LicenseValidator, appVersion As String, licenseSettingsFilePath As String, releaseNotesUrl As String, isStandAloneDispatch As Boolean)
        InitializeComponent()
        txtVersion.Text = "Version " & appVersion
        txtLicense.Text = "Licence: " & lv.Reason
        txtLicenseSettingsFile.Text = "Licence settings: " & licenseSettingsFilePath
        lnkReleaseNotes.NavigateUri = New Uri(releaseNotesUrl)
    End Sub

    Private Sub ReleaseNotes_RequestNavigate(sender As Object, e As RequestNavigateEventArgs)
        Process.Start(e.Uri.AbsoluteUri)
    End Sub
End Class
End Namespace
