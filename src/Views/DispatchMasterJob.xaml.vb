Imports System.IO
Imports System.Windows
Imports System.Windows.Input
Imports System.Xml.Linq
Imports Microsoft.Win32
Imports GarbeRen.Common
Imports GarbeRen.Dispatch.Helpers

Namespace Views
''' <summary>
''' Dialog for a new master job. OK writes the job's dispatch note into the queue folder itself.
''' </summary>
Public Class DispatchMasterJob
    ''' <summary>
    ''' Chooses the picker's file filter and is written into the note as IsRevit, so a note always
    ''' names the platform the job file was picked for.
    ''' </summary>
    Private ReadOnly isRevit As Boolean
    ''' <summary>
    ''' Set only by the file picker; it stays Nothing until a file is chosen, which is one of the
    ''' things OkCommand_CanExecute checks.
    ''' </summary>
    Private fiJob As FileInfo

    Public Property JobName As String = ""
    Public Property JobNumber As String = ""

    Public Sub New(isRevit As Boolean)
        InitializeComponent()
        Me.isRevit = isRevit
        ' The bindings read and write JobName and JobNumber through this DataContext; no code here
        ' sets them after construction.
        DataContext = Me
    End Sub

    Private Sub JobFile_Click(sender As Object, e As RoutedEventArgs)
        ' The picker opens in the saved default job location.
        Dim dialog As New OpenFileDialog With {.InitialDirectory = My.Settings.DefaultJobLocation}
        dialog.Filter = If(isRevit, "Revit projects (*.rvt)|*.rvt", "AutoCAD drawings (*.dwg)|*.dwg")
        If dialog.ShowDialog(Me) = True Then
            fiJob = New FileInfo(dialog.FileName)
            txtJobFile.Text = fiJob.FullName
        End If
    End Sub

    Public ReadOnly Property OkCommand As ICommand
        Get
            ' Pairs OkCommand_Execute with OkCommand_CanExecute, so the write runs only when the
            ' check passes.
            Return New RelayCommand(AddressOf OkCommand_Execute, AddressOf OkCommand_CanExecute)
        End Get
    End Property

    Private Function OkCommand_CanExecute(obj As Object) As Boolean
        ' Needs a non-blank name and a chosen file that still exists; JobNumber may stay at its ""
        ' default.
        Return Not String.IsNullOrWhiteSpace(JobName) AndAlso fiJob IsNot Nothing AndAlso fiJob.Exists
    End Function

    ''' <summary>
    ''' Writes a note of the lot job's form as a Master job with no exports, then closes.
    ''' </summary>
    Private Sub OkCommand_Execute(obj As Object)
        ' One GUID serves as both the JobId attribute and the file name, e.g. GUID g gives
        ' garberen.dispatch.note.g.xml, so each note gets its own file.
        Dim jobId As String = Guid.NewGuid().ToString()
        ' JobType is written by name ("Master"); exports are all False, and the notify address
        ' comes from settings rather than from the dialog.
        Dim xJobRoot As New XElement("GarbeRenDispatchNote",
            New XAttribute("IsRevit", isRevit),
            New XAttribute("Source", "GarbeRen"),
            New XAttribute("JobId", jobId),
            New XAttribute("JobName", JobName),
            New XAttribute("JobNumber", JobNumber),
            New XAttribute("JobType", JobType.Master.ToString),
            New XAttribute("ExportFBX", False),
            New XAttribute("ExportIFC", False),
            New XAttribute("ExportXray", False),
            New XAttribute("NotifyEmailAddress", My.Settings.DefaultNotifyEmailAddress),
            New XAttribute("CreatedBy", Environment.UserName),
            New XElement("FileLocations", New XElement("Job", fiJob.FullName)))
        Dim xDoc As New XDocument(New XDeclaration("1.0", Nothing, Nothing), xJobRoot)
        ' Saved in the queue root, where new notes wait, under a name that matches the pattern
        ' GetNotes searches, so the job lists it as pending.
        xDoc.Save(Path.Combine(My.Settings.DispatchQueueFolder, "garberen.dispatch.note." & jobId & ".xml"))
        ' Reached only after Save returns; it closes the dialog shown with ShowDialog, which then
        ' returns True.
        DialogResult = True
    End Sub
End Class
End Namespace
