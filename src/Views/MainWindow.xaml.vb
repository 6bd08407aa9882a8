' Drives a desktop front end for a file-based job queue: at construction it checks a license,
' prepares four empty note collections, upgrades saved settings if flagged and binds the window to
' itself. RefreshAll then fills the pending, in-process, complete and failed lists from the queue
' folder in My.Settings through DispatchTools, replacing each collection so bindings see the
' change. Commands exposed as RelayCommand properties open dialogs, write new lot job notes as XML
' into the queue folder, move a note back into the queue to retry it, and open folders in the
' shell. Commands that may change the queue or its folder finish with RefreshAll.
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Interop
Imports System.Xml.Linq
Imports System.Windows.Input
Imports System.Collections.ObjectModel
Imports GarbeRen.Common
Imports GarbeRen.Dispatch.Helpers
Imports GarbeRen.Common.Models
Imports GarbeRen.Common.QLM

Namespace Views
Public Class MainWindow
    ''' <summary>
    ''' Created in New from the license settings file next to the assembly; the same instance is
    ''' later handed to the About dialog.
    ''' </summary>
    Private lv As LicenseValidator = Nothing
    ''' <summary>
    ''' Only a file name; New joins it to the executing assembly's folder and stores the result in
    ''' QlmSettingsFilePath.
    ''' </summary>
    Private QlmSettingsFileName As String = "GarbeRen Dispatch 1.0.lw.xml"
    Private QlmSettingsFilePath As String = ""

    Private PendingWatcher As FileSystemWatcher
    Private InProcessWatcher As FileSystemWatcher
    Private CompleteWatcher As FileSystemWatcher
    Private FailedWatcher As FileSystemWatcher

#Region "Properties"
    ''' <summary>
    ''' Registered as a dependency property so that assigning a new collection, as every Refresh
    ''' method does, updates bound lists; the collections are replaced rather than edited in place.
    ''' </summary>
    Public Shared ReadOnly PendingJobsProperty As DependencyProperty = DependencyProperty.Register("PendingJobs", GetType(ObservableCollection(Of DispatchNote)), GetType(MainWindow))
    Public Property PendingJobs As ObservableCollection(Of DispatchNote)
        Get
            Return GetValue(PendingJobsProperty)
        End Get
        Set(value As ObservableCollection(Of DispatchNote))
            SetValue(PendingJobsProperty, value)
        End Set
    End Property

    Public Shared ReadOnly InProcessJobsProperty As DependencyProperty = DependencyProperty.Register("InProcessJobs", GetType(ObservableCollection(Of DispatchNote)), GetType(MainWindow))
    Public Property InProcessJobs As ObservableCollection(Of DispatchNote)
        Get
            Return GetValue(InProcessJobsProperty)
        End Get
        Set(value As ObservableCollection(Of DispatchNote))
            SetValue(InProcessJobsProperty, value)
        End Set
    End Property

    Public Shared ReadOnly CompleteJobsProperty As DependencyProperty = DependencyProperty.Register("CompleteJobs", GetType(ObservableCollection(Of DispatchNote)), GetType(MainWindow))
    Public Property CompleteJobs As ObservableCollection(Of DispatchNote)
        Get
            Return GetValue(CompleteJobsProperty)
        End Get
        Set(value As ObservableCollection(Of DispatchNote))
            SetValue(CompleteJobsProperty, value)
        End Set
    End Property

    Public Shared ReadOnly FailedJobsProperty As DependencyProperty = DependencyProperty.Register("FailedJobs", GetType(ObservableCollection(Of DispatchNote)), GetType(MainWindow))
    Public Property FailedJobs As ObservableCollection(Of DispatchNote)
        Get
            Return GetValue(FailedJobsProperty)
        End Get
        Set(value As ObservableCollection(Of DispatchNote))
            SetValue(FailedJobsProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Copy of My.Settings.GarbeRenPlatform for binding. It is set in New and again after the
    ''' Settings dialog is accepted.
    ''' </summary>
    Public Shared ReadOnly GarbeRenPlatformProperty As DependencyProperty = DependencyProperty.Register("GarbeRenPlatform", GetType(GarbeRenPlatform), GetType(MainWindow))
    Public Property GarbeRenPlatform As GarbeRenPlatform
        Get
            Return GetValue(GarbeRenPlatformProperty)
        End Get
        Set(value As GarbeRenPlatform)
            SetValue(GarbeRenPlatformProperty, value)
        End Set
    End Property

#End Region

#Region "Model"
    ''' <summary>
    ''' Fills all four lists once the window has loaded, after New has already set the empty
    ''' collections and DataContext.
    ''' </summary>
    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        RefreshAll()
    End Sub

    ''' <summary>
    ''' Any exception, such as an unreachable queue folder, is shown in a message. Each refresh
    ''' empties its list first, so the list that throws is left empty and the later ones keep their
    ''' old contents.
    ''' </summary>
    Private Sub RefreshAll()
        Try
            RefreshFailed()
            RefreshComplete()
            RefreshInProcess()
            RefreshPending()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Refresh Jobs", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    Public Sub RefreshPending()
        PendingJobs = New ObservableCollection(Of DispatchNote)
        ' With an unset queue folder the method stops here, leaving the list empty without
        ' touching the disk.
        If String.IsNullOrEmpty(My.Settings.DispatchQueueFolder) Then Return
        Dim dispatchQueueDI As New DirectoryInfo(My.Settings.DispatchQueueFolder)
        ' A missing queue folder is created, so a folder newly typed into Settings exists after
        ' the next refresh.
        If Not dispatchQueueDI.Exists Then dispatchQueueDI.Create()
        ' DispatchTools decides which notes in the folder count as pending; its result is copied
        ' into a new collection, whose assignment notifies the bindings.
        PendingJobs = New ObservableCollection(Of DispatchNote)(DispatchTools.GetPendingJobs(dispatchQueueDI))
    End Sub

    ''' <summary>
    ''' Same steps as RefreshPending, including creating a missing queue folder, but filled from the
    ''' in-process notes.
    ''' </summary>
    Public Sub RefreshInProcess()
        InProcessJobs = New ObservableCollection(Of DispatchNote)
        If String.IsNullOrEmpty(My.Settings.DispatchQueueFolder) Then Return
        Dim dispatchQueueDI As New DirectoryInfo(My.Settings.DispatchQueueFolder)
        If Not dispatchQueueDI.Exists Then dispatchQueueDI.Create()
        InProcessJobs = New ObservableCollection(Of DispatchNote)(DispatchTools.GetInProcessJobs(dispatchQueueDI))
    End Sub

    ''' <summary>
    ''' Same steps as RefreshPending, filled from the completed notes.
    ''' </summary>
    Public Sub RefreshComplete()
        CompleteJobs = New ObservableCollection(Of DispatchNote)
        If String.IsNullOrEmpty(My.Settings.DispatchQueueFolder) Then Return
        Dim dispatchQueueDI As New DirectoryInfo(My.Settings.DispatchQueueFolder)
        If Not dispatchQueueDI.Exists Then dispatchQueueDI.Create()
        CompleteJobs = New ObservableCollection(Of DispatchNote)(DispatchTools.GetCompleteJobs(dispatchQueueDI))
    End Sub

    ''' <summary>
    ''' Same steps as RefreshPending, filled from the failed notes.
    ''' </summary>
    Public Sub RefreshFailed()
        FailedJobs = New ObservableCollection(Of DispatchNote)
        If String.IsNullOrEmpty(My.Settings.DispatchQueueFolder) Then Return
        Dim dispatchQueueDI As New DirectoryInfo(My.Settings.DispatchQueueFolder)
        If Not dispatchQueueDI.Exists Then dispatchQueueDI.Create()
        FailedJobs = New ObservableCollection(Of DispatchNote)(DispatchTools.GetFailedJobs(dispatchQueueDI))
    End Sub

#End Region

#Region "Commands"

    ''' <summary>
    ''' Each read builds a new RelayCommand around the Execute and CanExecute methods below; every
    ''' command property in this window follows that pattern.
    ''' </summary>
    Public ReadOnly Property AboutCommand As ICommand
        Get
            Return New RelayCommand(AddressOf AboutCommand_Execute, AddressOf AboutCommand_CanExecute)
        End Get
    End Property

    Private Function AboutCommand_CanExecute(obj As Object) As Boolean
        Return True
    End Function

    Private Sub AboutCommand_Execute(obj As Object)
        Dim appVersion As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString
        appVersion = appVersion.Substring(0, appVersion.LastIndexOf("."))
        ' Any platform other than GarbeRenPlatform.AutoCAD keeps this default.
        Dim releaseNotesUrl As String = "https://help.vendor.example/garberen/release-notes/"
        If My.Settings.GarbeRenPlatform = GarbeRenPlatform.AutoCAD Then
            releaseNotesUrl = "https://help.vendor.example/garberenaca/release-notes/"
        ElseIf My.Settings.GarbeRenPlatform = GarbeRenPlatform.Revit Then
            releaseNotesUrl = "https://help.vendor.example/garberen/release-notes/"
        End If
        ' About receives the validator and settings path used by the startup license check in New.
        Dim win As New Common.Views.About(lv, appVersion, QlmSettingsFilePath, releaseNotesUrl, True)
        win.ShowDialog()
    End Sub

    Public ReadOnly Property SettingsCommand As ICommand
        Get
            Return New RelayCommand(AddressOf SettingsCommand_Execute, AddressOf SettingsCommand_CanExecute)
        End Get
    End Property

    Private Function SettingsCommand_CanExecute(obj As Object) As Boolean
        Return True
    End Function

    Private Sub SettingsCommand_Execute(obj As Object)
        Dim win As New Views.Settings
        ' ShowDialog returns a nullable Boolean; only an explicit True saves anything, so Cancel
        ' or closing the dialog leaves every setting as it was.
        If win.ShowDialog() = True Then
            ' IsAutoCAD is tested before IsRevit, so AutoCAD wins if both are set, and neither
            ' being set also falls back to AutoCAD.
            If win.IsAutoCAD Then
                My.Settings.GarbeRenPlatform = GarbeRenPlatform.AutoCAD
            ElseIf win.IsRevit Then
                My.Settings.GarbeRenPlatform = GarbeRenPlatform.Revit
            Else
                'default to AutoCAD
                My.Settings.GarbeRenPlatform = GarbeRenPlatform.AutoCAD
            End If
            ' Copies the new platform into the dependency property so that bindings on this
            ' window's property update.
            GarbeRenPlatform = My.Settings.GarbeRenPlatform
            My.Settings.DispatchQueueFolder = win.DispatchQueueFolder
            My.Settings.DefaultJobLocation = win.DefaultJobLocation
            My.Settings.DefaultOutputDWF = win.DefaultOutputDWF
            My.Settings.DefaultOutputDWFx = win.DefaultOutputDWFx
            My.Settings.DefaultOutputPDF = win.DefaultOutputPDF
            My.Settings.DefaultNotifyEmailAddress = win.DefaultNotifyEmailAddress
            My.Settings.SendNewJobEmail = win.SendNewJobEmail
            'Mail settings
            My.Settings.EmailServerName = win.EmailServerName
            My.Settings.EmailPort = win.EmailPort
            My.Settings.EmailAddress = win.EmailAddress
            My.Settings.EmailPassword = win.EmailPassword
            My.Settings.EmailUseSSL = win.EmailUseSSL
            ' Persists all values before RefreshAll reloads the lists, which may now come from a
            ' different queue folder.
            My.Settings.Save()
            Me.RefreshAll()
        End If
    End Sub

    Public ReadOnly Property NewLotJobCommand As ICommand
        Get
            Return New RelayCommand(AddressOf NewLotJobCommand_Execute, AddressOf NewLotJobCommand_CanExecute)
        End Get
    End Property

    Private Function NewLotJobCommand_CanExecute(obj As Object) As Boolean
        ' Both folders must exist; Directory.Exists returns False for an empty or unset path, so
        ' the command stays disabled until Settings supplies real folders.
        If Not IO.Directory.Exists(My.Settings.DispatchQueueFolder) Then Return False
        If Not IO.Directory.Exists(My.Settings.DefaultJobLocation) Then Return False
        Return True
    End Function

    Private Sub NewLotJobCommand_Execute(obj As Object)
        Dim isRevit As Boolean = False
        If My.Settings.GarbeRenPlatform = GarbeRenPlatform.Revit Then isRevit = True
        Dim win As New Common.Views.SolveLot(True, isRevit)
        ' The dialog opens on the saved defaults; whatever the user changes is read back from
        ' win's properties after OK.
        win.OutputDWF = My.Settings.DefaultOutputDWF
        win.OutputDWFx = My.Settings.DefaultOutputDWFx
        win.OutputPDF = My.Settings.DefaultOutputPDF
        win.NotifyEmailAddress = My.Settings.DefaultNotifyEmailAddress
        win.JobLocation = My.Settings.DefaultJobLocation
        ' Only OK writes a note; RefreshAll at the end runs whether or not the dialog was
        ' accepted.
        If win.ShowDialog() = True Then

            Dim xDoc As New XDocument(New XDeclaration("1.0", Nothing, Nothing))
            ' Every job field is an attribute of the single root element; Boolean values are
            ' written in XML form, e.g. True becomes "true".
            Dim xJobRoot As New XElement("GarbeRenDispatchNote")

            ' Records the platform chosen in Settings at creation time, so the note keeps it even
            ' if Settings changes later.
            xJobRoot.Add(New XAttribute("IsRevit", isRevit))

            xJobRoot.Add(New XAttribute("Source", "GarbeRen"))
            xJobRoot.Add(New XAttribute("JobId", win.JobId))
            xJobRoot.Add(New XAttribute("JobName", win.JobName))
            xJobRoot.Add(New XAttribute("JobNumber", win.JobNumber))
            ' Writes the enum member's name, "Lot", not its numeric value.
            xJobRoot.Add(New XAttribute("JobType", JobType.Lot.ToString))
            xJobRoot.Add(New XAttribute("ExportFBX", win.ExportFBX))
            xJobRoot.Add(New XAttribute("ExportIFC", win.ExportIFC))
            xJobRoot.Add(New XAttribute("ExportXray", win.ExportXray))
            xJobRoot.Add(New XAttribute("NotifyEmailAddress", win.NotifyEmailAddress))
            ' Windows user name of whoever runs this window, not a name entered in the dialog.
            xJobRoot.Add(New XAttribute("CreatedBy", Environment.UserName))

            Dim xFiles As New XElement("FileLocations")
            ' Only the job file's full path is stored, under FileLocations/Job.
            xFiles.Add(New XElement("Job", win.fiJob.FullName))
            xJobRoot.Add(xFiles)

            xDoc.Add(xJobRoot)

            ' The file name is keyed on JobId, e.g. JobId 42 gives "garberen.dispatch.note.42.xml".
            ' A repeated JobId overwrites the earlier note.
            xDoc.Save(My.Settings.DispatchQueueFolder & "\garberen.dispatch.note." & win.JobId & ".xml")

            'Send mail if necessary
            If My.Settings.SendNewJobEmail Then
                ' Any exception while building or sending the mail is swallowed, so the note
                ' already saved above stays queued and no error is shown.
                Try
                    Dim subject As String = "GarbeRen: New Job Created ( " & win.JobName & " )."
                    Dim body As New Text.StringBuilder
                    body.AppendLine("<br />")
                    body.AppendLine("<b>Name:</b> " & win.JobName & "<br />")
                    body.AppendLine("<b>Number:</b> " & win.JobNumber & "<br />")
                    body.AppendLine("<b>Created By:</b> " & Environment.UserName & "<br /><br />")
                    body.AppendLine("<b>Note:</b> This job will be processed automatically if/when GarbeRen Server is running and available.<br /><br />")
                    ' Spaces in the folder path become %20 in the link target only, e.g.
                    ' C:\Jobs\Lot A gives C:\Jobs\Lot%20A while the visible text keeps the space.
                    body.AppendLine("<a href=" & win.fiJob.DirectoryName.Replace(" ", "%20") & ">" & win.fiJob.DirectoryName & "</a><br />")
                    Dim attachments As New List(Of String)
                    ' Sent from the configured account to DefaultNotifyEmailAddress from Settings,
                    ' not to the address edited in the dialog; the attachment list is empty.
                    Tools.SendMail(My.Settings.EmailAddress, My.Settings.DefaultNotifyEmailAddress, subject, body.ToString, attachments, My.Settings.EmailServerName, My.Settings.EmailPort, My.Settings.EmailPassword, My.Settings.EmailUseSSL)
                Catch ex As Exception

                End Try

            End If
        End If
        RefreshAll()
    End Sub

    Public ReadOnly Property NewMasterJobCommand As ICommand
        Get
            Return New RelayCommand(AddressOf NewMasterJobCommand_Execute, AddressOf NewMasterJobCommand_CanExecute)
        End Get
    End Property

    Private Function NewMasterJobCommand_CanExecute(obj As Object) As Boolean
        If Not IO.Directory.Exists(My.Settings.DispatchQueueFolder) Then Return False
        If Not IO.Directory.Exists(My.Settings.DefaultJobLocation) Then Return False
        Return True
    End Function

    Private Sub NewMasterJobCommand_Execute(obj As Object)
        Dim isRevit As Boolean = False
        If My.Settings.GarbeRenPlatform = GarbeRenPlatform.Revit Then isRevit = True
        ' Nothing is read back from the master job dialog; the lists are refreshed after it
        ' closes, whatever its result.
        Dim win As New Views.DispatchMasterJob(isRevit)
        win.ShowDialog()
        RefreshAll()
    End Sub

    Public ReadOnly Property OpenDispatchQueueFolderCommand As ICommand
        Get
            Return New RelayCommand(AddressOf OpenDispatchQueueFolderCommand_Execute, AddressOf OpenDispatchQueueFolderCommand_CanExecute)
        End Get
    End Property

    Private Function OpenDispatchQueueFolderCommand_CanExecute(obj As Object) As Boolean
        If IO.Directory.Exists(My.Settings.DispatchQueueFolder) Then Return True
        Return False
    End Function

    Private Sub OpenDispatchQueueFolderCommand_Execute(obj As Object)
        ' Starting a folder path opens it through the Windows shell, typically in File Explorer.
        Process.Start(My.Settings.DispatchQueueFolder)
    End Sub

    Public ReadOnly Property OpenLotJobsFolderCommand As ICommand
        Get
            Return New RelayCommand(AddressOf OpenLotJobsFolderCommand_Execute, AddressOf OpenLotJobsFolderCommand_CanExecute)
        End Get
    End Property

    Private Function OpenLotJobsFolderCommand_CanExecute(obj As Object) As Boolean
        If IO.Directory.Exists(My.Settings.DefaultJobLocation) Then Return True
        Return False
    End Function

    Private Sub OpenLotJobsFolderCommand_Execute(obj As Object)
        Process.Start(My.Settings.DefaultJobLocation)
    End Sub

    Public ReadOnly Property RefreshJobsCommand As ICommand
        Get
            Return New RelayCommand(AddressOf RefreshJobsCommand_Execute, AddressOf RefreshJobsCommand_CanExecute)
        End Get
    End Property

    Private Function RefreshJobsCommand_CanExecute(obj As Object) As Boolean
        Return True
    End Function

    Private Sub RefreshJobsCommand_Execute(obj As Object)
        RefreshAll()
    End Sub

    Public ReadOnly Property RetryJobCommand As ICommand
        Get
            Return New RelayCommand(AddressOf RetryJobCommand_Execute, AddressOf RetryJobCommand_CanExecute)
        End Get
    End Property

    Private Function RetryJobCommand_CanExecute(obj As Object) As Boolean
        ' Disabled while no command parameter is supplied; its type is not checked here.
        If obj Is Nothing Then Return False
        Return True
    End Function

    Private Sub RetryJobCommand_Execute(dn As DispatchNote)
        Try
            ' Moves the note file, keeping its name, into the top of the queue folder; File.Move
            ' throws if a file of that name is already there, and the message reports it.
            IO.File.Move(dn.DispatchNoteFile.FullName, My.Settings.DispatchQueueFolder & "\" & dn.DispatchNoteFile.Name)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Retry Job", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
        ' Runs even after a failed move, so the lists always reflect the folders as they now are.
        RefreshAll()
    End Sub


#End Region

    Public Sub New()
        InitializeComponent()
        Dim ass As Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim assemblyFolder As String = System.IO.Path.GetDirectoryName(ass.Location)
        ' The license settings file is expected beside the running assembly, whatever the working
        ' directory.
        QlmSettingsFilePath = IO.Path.Combine(assemblyFolder, QlmSettingsFileName)
        lv = New LicenseValidator(QlmSettingsFilePath)
        ' Handle is still IntPtr.Zero here because the window has not been shown, and IsValid
        ' receives it as it is.
        Dim wih As New WindowInteropHelper(Me)
        If Not LicenseTools.IsValid(lv, QlmSettingsFilePath, wih.Handle) Then
            ' Close does not end the constructor; the remaining setup below still runs.
            Me.Close()
        End If
        ' Empty collections give bindings non-null sources until Window_Loaded runs the first
        ' refresh.
        PendingJobs = New ObservableCollection(Of DispatchNote)
        InProcessJobs = New ObservableCollection(Of DispatchNote)
        CompleteJobs = New ObservableCollection(Of DispatchNote)
        FailedJobs = New ObservableCollection(Of DispatchNote)
        'If we are using my.settings from an older version upgrade/migrate
        If My.Settings.NeedSettingsUpgrade Then
            My.Settings.Upgrade()
            My.Settings.NeedSettingsUpgrade = False
            My.Settings.Save()
        End If
        GarbeRenPlatform = My.Settings.GarbeRenPlatform
        ' Set last, so bindings resolve against this window's own properties and command
        ' properties once they are populated.
        Me.DataContext = Me
    End Sub

End Class
End Namespace
