Imports System.IO
Imports System.Windows
Imports Microsoft.Win32

Namespace Views
''' <summary>
''' Dialog for a new lot job: the job file, its name and number, outputs, exports and the notify
''' address. The caller sets the defaults before ShowDialog and reads the job after True.
''' </summary>
Partial Public Class SolveLot
    Inherits Window

    Private ReadOnly isRevit As Boolean

    Public Property OutputDWF As Boolean
    Public Property OutputDWFx As Boolean
    Public Property OutputPDF As Boolean
    Public Property NotifyEmailAddress As String
    Public Property JobLocation As String

    Public Property JobId As String
    Public Property JobName As String = ""
    Public Property JobNumber As String = ""
    Public Property ExportFBX As Boolean
    Public Property ExportIFC As Boolean
    Public Property ExportXray As Boolean
    Public Property fiJob As FileInfo

    ''' <summary>
    ''' isStandAloneDispatch marks the dialog as opened from the stand-alone dispatch program, its
    ''' only caller, which always passes True.
    ''' </summary>
    Public Sub New(isStandAloneDispatch As Boolean, isRevit As Boolean)
        InitializeComponent()
        Me.isRevit = isRevit
        ' The caller sets the defaults after New, so the bindings start once the window loads.
        AddHandler Loaded, Sub() DataContext = Me
    End Sub

    Private Sub JobFile_Click(sender As Object, e As RoutedEventArgs)
        Dim dialog As New OpenFileDialog With {.InitialDirectory = JobLocation}
        dialog.Filter = If(isRevit, "Revit projects (*.rvt)|*.rvt", "AutoCAD drawings (*.dwg)|*.dwg")
        If dialog.ShowDialog(Me) = True Then
            fiJob = New FileInfo(dialog.FileName)
            txtJobFile.Text = fiJob.FullName
        End If
    End Sub

    ''' <summary>
    ''' Accepts only with a name typed and an existing job file chosen, and gives the job a new id.
    ''' </summary>
    Private Sub Ok_Click(sender As Object, e As RoutedEventArgs)
        If String.IsNullOrWhiteSpace(JobName) OrElse fiJob Is Nothing OrElse Not fiJob.Exists Then
            MessageBox.Show("Choose an existing job file and type a job name.", Title, MessageBoxButton.OK, MessageBoxImage.Information)
            Return
        End If
        JobId = Guid.NewGuid().ToString()
        DialogResult = True
    End Sub
End Class
End Namespace
