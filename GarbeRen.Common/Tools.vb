Imports System.Net
Imports System.Net.Mail
Imports System.Text.RegularExpressions

''' <summary>
''' Mail helpers: the new-job notice and the address check of the Settings dialog.
''' </summary>
Public Module Tools

    ''' <summary>
    ''' Sends one HTML mail through the SMTP server, logging in as the sender. Errors reach the
    ''' caller.
    ''' </summary>
    Public Sub SendMail(fromAddress As String, toAddress As String, subject As String, body As String, attachments As List(Of String), serverName As String, port As String, password As String, useSsl As Boolean)
        Using message As New MailMessage(fromAddress, toAddress, subject, body)
            message.IsBodyHtml = True
            For Each attachmentPath As String In attachments
                message.Attachments.Add(New Attachment(attachmentPath))
            Next
            Using client As New SmtpClient(serverName, CInt(port))
                client.EnableSsl = useSsl
                client.Credentials = New NetworkCredential(fromAddress, password)
                client.Send(message)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' True for a well-formed address: one @ with a name before it and a dotted domain after it,
    ''' and no spaces.
    ''' </summary>
    Public Function ValidateEmailAddress(address As String) As Boolean
        Return Regex.IsMatch(address, "^[^@\s]+@[^@\s]+\.[^@\s]+$")
    End Function

End Module
