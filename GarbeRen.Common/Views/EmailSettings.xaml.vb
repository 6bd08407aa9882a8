Imports System.Windows

Namespace Views
''' <summary>
''' Dialog for the SMTP server, port, sender address, password and SSL. The caller reads the values
''' after OK.
''' </summary>
Partial Public Class EmailSettings
    Inherits Window

    Public Property ServerName As String
    Public Property Port As String
    Public Property EmailAddress As String
    Public Property EmailPassword As String
    Public Property UseSSL As Boolean

    Public Sub New(serverName As String, port As String, emailAddress As String, emailPassword As String, useSsl As Boolean)
        InitializeComponent()
        Me.ServerName = serverName
        Me.Port = port
        Me.EmailAddress = emailAddress
        Me.EmailPassword = emailPassword
        Me.UseSSL = useSsl
        pwdEmailPassword.Password = emailPassword
        DataContext = Me
    End Sub

    Private Sub Ok_Click(sender As Object, e As RoutedEventArgs)
        ' A password box has no binding, so its value is taken here.
        EmailPassword = pwdEmailPassword.Password
        DialogResult = True
    End Sub
End Class
End Namespace
