' A WPF dialog for editing application settings. The constructor copies stored values from
' My.Settings into the window's own dependency properties and sets the window as its own
' DataContext, so the XAML binds straight to them. Folder buttons and a separate email dialog
' change those properties while the window is open. OK validates the notify address and closes
' with DialogResult True; Cancel closes without setting it. The class only reads My.Settings, so a
' caller checks the dialog result and reads the properties afterwards.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports GarbeRen.Common
Imports GarbeRen.Common.Views
Imports GarbeRen.Dispatch.Helpers

Namespace Views

    Partial Public Class Settings
        Inherits Window

#Region " Dependency Properties "

        ''' <summary>
        ''' Each registered name must match its wrapper property for XAML bindings to find it. With
        ''' no metadata given, strings default to Nothing and booleans to False until the
        ''' constructor assigns them.
        ''' </summary>
        Public Shared ReadOnly ErrorMessageProperty As DependencyProperty = DependencyProperty.Register("ErrorMessage", GetType(String), GetType(Settings))
        Public Shared ReadOnly IsAutoCADProperty As DependencyProperty = DependencyProperty.Register("IsAutoCAD", GetType(Boolean), GetType(Settings))
        Public Shared ReadOnly IsRevitProperty As DependencyProperty = DependencyProperty.Register("IsRevit", GetType(Boolean), GetType(Settings))
        Public Shared ReadOnly DispatchQueueFolderProperty As DependencyProperty = DependencyProperty.Register("DispatchQueueFolder", GetType(String), GetType(Settings))
        Public Shared ReadOnly DefaultJobLocationProperty As DependencyProperty = DependencyProperty.Register("DefaultJobLocation", GetType(String), GetType(Settings))
        Public Shared ReadOnly DefaultOutputDWFProperty As DependencyProperty = DependencyProperty.Register("DefaultOutputDWF", GetType(Boolean), GetType(Settings))
        Public Shared ReadOnly DefaultOutputDWFxProperty As DependencyProperty = DependencyProperty.Register("DefaultOutputDWFx", GetType(Boolean), GetType(Settings))
        Public Shared ReadOnly DefaultOutputPDFProperty As DependencyProperty = DependencyProperty.Register("DefaultOutputPDF", GetType(Boolean), GetType(Settings))
        Public Shared DefaultNotifyEmailAddressProperty As DependencyProperty = DependencyProperty.Register("DefaultNotifyEmailAddress", GetType(String), GetType(Settings))
        Public Shared ReadOnly EmailSettingsProperty As DependencyProperty = DependencyProperty.Register("EmailSettings", GetType(String), GetType(Settings))
        Public Shared ReadOnly EmailServerNameProperty As DependencyProperty = DependencyProperty.Register("EmailServerName", GetType(String), GetType(Settings))
        Public Shared ReadOnly EmailPortProperty As DependencyProperty = DependencyProperty.Register("EmailPort", GetType(String), GetType(Settings))
        Public Shared ReadOnly EmailAddressProperty As DependencyProperty = DependencyProperty.Register("EmailAddress", GetType(String), GetType(Settings))
        Public Shared ReadOnly EmailPasswordProperty As DependencyProperty = DependencyProperty.Register("EmailPassword", GetType(String), GetType(Settings))
        Public Shared ReadOnly EmailUseSSLProperty As DependencyProperty = DependencyProperty.Register("EmailUseSSL", GetType(Boolean), GetType(Settings))
        Public Shared ReadOnly SendNewJobEmailProperty As DependencyProperty = DependencyProperty.Register("SendNewJobEmail", GetType(Boolean), GetType(Settings))

#End Region

#Region " Properties "

        ''' <summary>
        ''' WPF bindings call GetValue and SetValue directly and skip these wrappers, so logic added
        ''' to a getter or setter would not run for bound edits.
        ''' </summary>
        Public Property ErrorMessage() As String
            Get
                Return GetValue(ErrorMessageProperty)
            End Get
            Set(ByVal value As String)
                SetValue(ErrorMessageProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' The constructor sets exactly one of IsAutoCAD and IsRevit to True; neither is set
        ''' anywhere else in this class.
        ''' </summary>
        Public Property IsAutoCAD() As Boolean
            Get
                Return CType(GetValue(IsAutoCADProperty), Boolean)
            End Get
            Set(ByVal value As Boolean)
                SetValue(IsAutoCADProperty, value)
            End Set
        End Property

        Public Property IsRevit() As Boolean
            Get
                Return CType(GetValue(IsRevitProperty), Boolean)
            End Get
            Set(ByVal value As Boolean)
                SetValue(IsRevitProperty, value)
            End Set
        End Property

        Public Property DispatchQueueFolder() As String
            Get
                Return GetValue(DispatchQueueFolderProperty)
            End Get
            Set(ByVal value As String)
                SetValue(DispatchQueueFolderProperty, value)
            End Set
        End Property

        Public Property DefaultJobLocation() As String
            Get
                Return GetValue(DefaultJobLocationProperty)
            End Get
            Set(ByVal value As String)
                SetValue(DefaultJobLocationProperty, value)
            End Set
        End Property

        Public Property DefaultOutputDWF() As Boolean
            Get
                Return CType(GetValue(DefaultOutputDWFProperty), Boolean)
            End Get
            Set(ByVal value As Boolean)
                SetValue(DefaultOutputDWFProperty, value)
            End Set
        End Property

        Public Property DefaultOutputDWFx() As Boolean
            Get
                Return CType(GetValue(DefaultOutputDWFxProperty), Boolean)
            End Get
            Set(ByVal value As Boolean)
                SetValue(DefaultOutputDWFxProperty, value)
            End Set
        End Property

        Public Property DefaultOutputPDF() As Boolean
            Get
                Return CType(GetValue(DefaultOutputPDFProperty), Boolean)
            End Get
            Set(ByVal value As Boolean)
                SetValue(DefaultOutputPDFProperty, value)
            End Set
        End Property

        Public Property DefaultNotifyEmailAddress() As String
            Get
                Return CType(GetValue(DefaultNotifyEmailAddressProperty), String)
            End Get
            Set(ByVal value As String)
                SetValue(DefaultNotifyEmailAddressProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' Read-only summary text for display, built from server, port, address and SSL flag; the
        ''' password is left out.
        ''' </summary>
        Public Property EmailSettings() As String
            Get
                Return GetValue(EmailSettingsProperty)
            End Get
            Set(ByVal value As String)
                SetValue(EmailSettingsProperty, value)
            End Set
        End Property

        Public Property EmailServerName() As String
            Get
                Return GetValue(EmailServerNameProperty)
            End Get
            Set(ByVal value As String)
                SetValue(EmailServerNameProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' The port is kept as text, both from settings and from the email dialog, and is not
        ''' parsed here.
        ''' </summary>
        Public Property EmailPort() As String
            Get
                Return GetValue(EmailPortProperty)
            End Get
            Set(ByVal value As String)
                SetValue(EmailPortProperty, value)
            End Set
        End Property

        Public Property EmailAddress() As String
            Get
                Return GetValue(EmailAddressProperty)
            End Get
            Set(ByVal value As String)
                SetValue(EmailAddressProperty, value)
            End Set
        End Property

        Public Property EmailPassword() As String
            Get
                Return GetValue(EmailPasswordProperty)
            End Get
            Set(ByVal value As String)
                SetValue(EmailPasswordProperty, value)
            End Set
        End Property

        Public Property EmailUseSSL() As Boolean
            Get
                Return CType(GetValue(EmailUseSSLProperty), Boolean)
            End Get
            Set(ByVal value As Boolean)
                SetValue(EmailUseSSLProperty, value)
            End Set
        End Property

        Public Property SendNewJobEmail() As Boolean
            Get
                Return CType(GetValue(SendNewJobEmailProperty), Boolean)
            End Get
            Set(ByVal value As Boolean)
                SetValue(SendNewJobEmailProperty, value)
            End Set
        End Property

#End Region

#Region " Events "

        ''' <summary>
        ''' Uses the Windows Forms folder picker. If the user cancels, the property keeps its
        ''' previous value.
        ''' </summary>
        Private Sub DispatchQueueFolder_Click(ByVal sender As Object, e As RoutedEventArgs)
            Dim f As New Forms.FolderBrowserDialog
            If f.ShowDialog() = Forms.DialogResult.OK Then
                DispatchQueueFolder = f.SelectedPath
            End If
        End Sub

        Private Sub DefaultJobLocation_Click(ByVal sender As Object, e As RoutedEventArgs)
            Dim f As New Forms.FolderBrowserDialog
            If f.ShowDialog() = Forms.DialogResult.OK Then
                DefaultJobLocation = f.SelectedPath
            End If
        End Sub

        ''' <summary>
        ''' The email dialog opens pre-filled with the current values, and they are copied back only
        ''' when it returns True. A Nothing result counts as False in a VB If, so closing the dialog
        ''' also keeps the old values. Any exception while copying is shown in a message box, and
        ''' the summary is then built from whatever values were assigned.
        ''' </summary>
        Private Sub EmailSettings_Click(ByVal sender As Object, e As RoutedEventArgs)
            Dim w As New GarbeRen.Common.Views.EmailSettings(EmailServerName, EmailPort, EmailAddress, EmailPassword, EmailUseSSL)
            If w.ShowDialog Then
                Try
                    EmailServerName = w.ServerName
                    EmailPort = w.Port
                    EmailAddress = w.EmailAddress
                    EmailPassword = w.EmailPassword
                    EmailUseSSL = w.UseSSL
                Catch ex As Exception
                    Forms.MessageBox.Show(ex.Message & vbCrLf & vbCrLf & "Try opening Revit using 'Run as administrator'.", "GarbeRen", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Error)
                End Try
            End If

            ' The summary is rebuilt whether or not the dialog was accepted. Unlike the
            ' constructor, this does not check for an empty server name, so all-empty values give
            ' ", , , False"; server "mail", port "25", address "x" and no SSL give "mail, 25, x,
            ' False".
            EmailSettings = EmailServerName & ", " & EmailPort & ", " & EmailAddress & ", " & EmailUseSSL.ToString
        End Sub

#End Region

#Region " Commands "

        ''' <summary>
        ''' A new RelayCommand is created each time this property is read; a bound button keeps the
        ''' instance it got when the binding read it.
        ''' </summary>
        ReadOnly Property OkCommand() As ICommand
            Get
                Return New RelayCommand(AddressOf OkCommand_Execute, AddressOf OkCommand_CanExecute)
            End Get
        End Property

        ''' <summary>
        ''' Because the check lives in CanExecute, ErrorMessage changes only when the command's
        ''' CanExecute is evaluated, not when the address text itself changes.
        ''' </summary>
        Private Function OkCommand_CanExecute(obj As Object) As Boolean
            ' An empty notify address is allowed. Only a non-empty address that fails validation
            ' disables OK and sets the error text; otherwise the error text is cleared.
            If Not String.IsNullOrEmpty(DefaultNotifyEmailAddress) AndAlso Not Common.Tools.ValidateEmailAddress(DefaultNotifyEmailAddress) Then
                ErrorMessage = "Invalid email format."
                Return False
            Else
                ErrorMessage = ""
                Return True
            End If
        End Function

        ''' <summary>
        ''' Setting DialogResult works only when the window was opened with ShowDialog; it throws
        ''' InvalidOperationException for a window opened with Show. Setting it to True also closes
        ''' a modal window, and ShowDialog then returns True to the caller.
        ''' </summary>
        Private Sub OkCommand_Execute(obj As Object)
            Me.DialogResult = True
            Close()
        End Sub

        ReadOnly Property CancelCommand() As ICommand
            Get
                Return New RelayCommand(AddressOf CancelCommand_Execute, AddressOf CancelCommand_CanExecute)
            End Get
        End Property

        ''' <summary>
        ''' Cancel is always enabled, even while the notify address is invalid, so the user can
        ''' always leave the dialog.
        ''' </summary>
        Private Function CancelCommand_CanExecute(obj As Object) As Boolean
            Return True
        End Function

        ''' <summary>
        ''' DialogResult is left unset, so ShowDialog returns False and the caller can tell the
        ''' edits were discarded.
        ''' </summary>
        Private Sub CancelCommand_Execute(obj As Object)
            Close()
        End Sub

#End Region

#Region " Constructor "

        ''' <summary>
        ''' Every property is assigned here before DataContext is set, so the first binding pass
        ''' already sees the stored values.
        ''' </summary>
        Public Sub New()
            InitializeComponent()

            ' The stored platform value is cast to the enum. AutoCAD and Revit set their own flag,
            ' and any other value falls back to AutoCAD, so one flag is always True.
            Dim garbeRenEnv As GarbeRenPlatform = CType(My.Settings.GarbeRenPlatform, GarbeRenPlatform)
            If garbeRenEnv = GarbeRenPlatform.AutoCAD Then
                IsAutoCAD = True
            ElseIf garbeRenEnv = GarbeRenPlatform.Revit Then
                IsRevit = True
            Else
                IsAutoCAD = True
            End If

            DispatchQueueFolder = My.Settings.DispatchQueueFolder
            DefaultJobLocation = My.Settings.DefaultJobLocation

            DefaultOutputDWF = My.Settings.DefaultOutputDWF
            DefaultOutputDWFx = My.Settings.DefaultOutputDWFx
            DefaultOutputPDF = My.Settings.DefaultOutputPDF

            DefaultNotifyEmailAddress = My.Settings.DefaultNotifyEmailAddress

            ' Clears the error text before OK's CanExecute first runs; that check then sets or
            ' clears it again.
            ErrorMessage = ""

            SendNewJobEmail = My.Settings.SendNewJobEmail
            EmailServerName = My.Settings.EmailServerName
            EmailPort = My.Settings.EmailPort
            EmailAddress = My.Settings.EmailAddress
            EmailPassword = My.Settings.EmailPassword
            EmailUseSSL = My.Settings.EmailUseSSL

            ' With no server name stored, the summary stays empty instead of showing a string of
            ' separators with blank fields.
            If String.IsNullOrEmpty(EmailServerName) Then
                EmailSettings = ""
            Else
                EmailSettings = EmailServerName & ", " & EmailPort & ", " & EmailAddress & ", " & EmailUseSSL.ToString
            End If

            ' Binding the window to itself lets the XAML refer to these dependency properties by
            ' name without a separate view model.
            Me.DataContext = Me
        End Sub

#End Region

    End Class

End Namespace
