Option Strict On
Option Explicit On


<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "15.9.0.0"), _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
Partial Friend NotInheritable Class MySettings
    Inherits Global.System.Configuration.ApplicationSettingsBase

    Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
    Private Shared addedHandler As Boolean

    Private Shared addedHandlerLockObject As New Object

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
        If My.Application.SaveMySettingsOnExit Then
            My.Settings.Save()
        End If
    End Sub
#End If
#End Region

    Public Shared ReadOnly Property [Default]() As MySettings
        Get

#If _MyType = "WindowsForms" Then
               If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
#End If
            Return defaultInstance
        End Get
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("")> _
    Public Property DispatchQueueFolder() As String
        Get
            Return CType(Me("DispatchQueueFolder"), String)
        End Get
        Set(ByVal value As String)
            Me("DispatchQueueFolder") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("")> _
    Public Property DefaultJobLocation() As String
        Get
            Return CType(Me("DefaultJobLocation"), String)
        End Get
        Set(ByVal value As String)
            Me("DefaultJobLocation") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("False")> _
    Public Property DefaultOutputDWF() As Boolean
        Get
            Return CType(Me("DefaultOutputDWF"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("DefaultOutputDWF") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("False")> _
    Public Property DefaultOutputDWFx() As Boolean
        Get
            Return CType(Me("DefaultOutputDWFx"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("DefaultOutputDWFx") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("False")> _
    Public Property DefaultOutputPDF() As Boolean
        Get
            Return CType(Me("DefaultOutputPDF"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("DefaultOutputPDF") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("")> _
    Public Property DefaultNotifyEmailAddress() As String
        Get
            Return CType(Me("DefaultNotifyEmailAddress"), String)
        End Get
        Set(ByVal value As String)
            Me("DefaultNotifyEmailAddress") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public Property NeedSettingsUpgrade() As Boolean
        Get
            Return CType(Me("NeedSettingsUpgrade"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("NeedSettingsUpgrade") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("smtp.office365.com")> _
    Public Property EmailServerName() As String
        Get
            Return CType(Me("EmailServerName"), String)
        End Get
        Set(ByVal value As String)
            Me("EmailServerName") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("587")> _
    Public Property EmailPort() As String
        Get
            Return CType(Me("EmailPort"), String)
        End Get
        Set(ByVal value As String)
            Me("EmailPort") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("")> _
    Public Property EmailAddress() As String
        Get
            Return CType(Me("EmailAddress"), String)
        End Get
        Set(ByVal value As String)
            Me("EmailAddress") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("")> _
    Public Property EmailPassword() As String
        Get
            Return CType(Me("EmailPassword"), String)
        End Get
        Set(ByVal value As String)
            Me("EmailPassword") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public Property EmailUseSSL() As Boolean
        Get
            Return CType(Me("EmailUseSSL"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("EmailUseSSL") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("False")> _
    Public Property SendNewJobEmail() As Boolean
        Get
            Return CType(Me("SendNewJobEmail"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("SendNewJobEmail") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("1")> _
    Public Property GarbeRenPlatform() As Integer
        Get
            Return CType(Me("GarbeRenPlatform"), Integer)
        End Get
        Set(ByVal value As Integer)
            Me("GarbeRenPlatform") = value
        End Set
    End Property
End Class

Namespace My
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.GarbeRen.Dispatch.MySettings
            Get
                Return Global.GarbeRen.Dispatch.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
