Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports Xunit

''' <summary>
''' Runs SendMail against a fake SMTP server on the loopback address and checks the address pattern
''' against fixed cases.
''' </summary>
Public Class ToolsTests

    ''' <summary>
    ''' A small SMTP server on 127.0.0.1 for one session. It offers AUTH LOGIN and answers the
    ''' message with replyToMessage; it returns the login and what the client sent after DATA.
    ''' </summary>
    Private Shared Function ServeOneSession(listener As TcpListener, replyToMessage As String) As Task(Of String)
        ' The server runs on a worker task so that SendMail on the test thread can talk to it; the
        ' test then waits on the task's Result.
        Return Task.Run(Function()
                            Dim received As New StringBuilder
                            ' Accepts exactly one client; the loop ends on QUIT or when the client
                            ' closes the stream and ReadLine returns Nothing.
                            Using client As TcpClient = listener.AcceptTcpClient(), stream As NetworkStream = client.GetStream()
                                Dim reader As New StreamReader(stream)
                                ' AutoFlush sends each reply at once, and CRLF is the line ending
                                ' SMTP uses.
                                Dim writer As New StreamWriter(stream) With {.AutoFlush = True, .NewLine = vbCrLf}
                                ' The 220 greeting must come first; the client waits for it before
                                ' sending EHLO.
                                writer.WriteLine("220 localhost")
                                Do
                                    Dim line As String = reader.ReadLine()
                                    If line Is Nothing Then Exit Do
                                    Dim words As String() = line.Split(" "c)
                                    Select Case words(0).ToUpperInvariant()
                                        Case "EHLO"
                                            ' A "250-" line continues the reply and the final "250
                                            ' AUTH LOGIN" ends it; the tests expect the client to
                                            ' log in through this AUTH LOGIN offer.
                                            writer.WriteLine("250-localhost" & vbCrLf & "250 AUTH LOGIN")
                                        Case "AUTH"
                                            ' The client may put the user name on the AUTH line
                                            ' itself as a third word; otherwise the server sends a
                                            ' 334 prompt and reads the name from the next line.
                                            Dim user As String = If(words.Length > 2, words(2), Nothing)
                                            If user Is Nothing Then writer.WriteLine("334 VXNlcm5hbWU6") : user = reader.ReadLine()
                                            writer.WriteLine("334 UGFzc3dvcmQ6")
                                            Dim password As String = reader.ReadLine()
                                            received.AppendLine("LOGIN " & Encoding.ASCII.GetString(Convert.FromBase64String(user)) & " " & Encoding.ASCII.GetString(Convert.FromBase64String(password)))
                                            writer.WriteLine("235 ok")
                                        Case "DATA"
                                            writer.WriteLine("354 go ahead")
                                            line = reader.ReadLine()
                                            ' A lone "." ends the message; every line before it
                                            ' (headers, body, attachment parts) is recorded, but
                                            ' the dot itself is not.
                                            Do Until line = "."
                                                received.AppendLine(line)
                                                line = reader.ReadLine()
                                            Loop
                                            ' This reply decides the outcome: "250 queued" accepts
                                            ' the message, and "554 refused" makes the client's
                                            ' Send fail.
                                            writer.WriteLine(replyToMessage)
                                        Case "QUIT"
                                            writer.WriteLine("221 bye")
                                            Exit Do
                                        Case Else
                                            ' Every other command, such as MAIL FROM or RCPT TO,
                                            ' simply gets "250 ok".
                                            writer.WriteLine("250 ok")
                                    End Select
                                Loop
                            End Using
                            ' The result is the login line followed by the whole message text.
                            Return received.ToString()
                        End Function)
    End Function

    Private Shared Sub SendThrough(listener As TcpListener, attachments As List(Of String))
        ' The listener was bound to port 0, so the system picked a free port; it is read back and
        ' passed as a string, which SendMail converts with CInt.
        Dim port As String = CType(listener.LocalEndpoint, IPEndPoint).Port.ToString()
        ' SSL is off because the fake server speaks plain text.
        Tools.SendMail("sender@example.com", "dispatch@example.com", "GarbeRen: New Job Created ( Lot 1 ).", "<b>Name:</b> Lot 1<br />", attachments, "127.0.0.1", port, "secret", False)
    End Sub

    <Fact>
    Public Sub SendMailLogsInAndHandsOverTheHtmlMessageWithItsAttachment()
        Dim attachment As String = Path.Combine(Path.GetTempPath(), "garberen-attachment-" & Path.GetRandomFileName() & ".txt")
        File.WriteAllText(attachment, "lot report")
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Try
            ' The session task is running before SendMail connects, so the connection gets
            ' accepted and answered.
            Dim session As Task(Of String) = ServeOneSession(listener, "250 queued")
            SendThrough(listener, New List(Of String) From {attachment})
            ' Blocks until the session ends, so every sent line is in the result before the
            ' asserts run.
            Dim received As String = session.Result
            Assert.Contains("LOGIN sender@example.com secret", received)
            Assert.Contains("Subject: GarbeRen: New Job Created ( Lot 1 ).", received)
            Assert.Contains("Content-Type: text/html", received)
            Assert.Contains("<b>Name:</b> Lot 1<br />", received)
            ' The attachment's file name appears in the MIME part headers, which shows the
            ' attachment was included.
            Assert.Contains(Path.GetFileName(attachment), received)
        Finally
            ' In Finally so that the port is released and the temp file removed even when an
            ' assert fails.
            listener.Stop()
            File.Delete(attachment)
        End Try
    End Sub

    <Fact>
    Public Sub SendMailThrowsWhenTheServerRefusesTheMessage()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Try
            Dim session As Task(Of String) = ServeOneSession(listener, "554 refused")
            ' SendMail lets the SmtpException raised by the 554 reply reach the caller.
            Assert.Throws(Of Net.Mail.SmtpException)(Sub() SendThrough(listener, New List(Of String)))
        Finally
            listener.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub ValidateEmailAddressAcceptsWellFormedAndRefusesMalformedAddresses()
        Assert.True(Tools.ValidateEmailAddress("a@b.com"))
        Assert.True(Tools.ValidateEmailAddress("first.last@mail.example.org"))
        ' No domain after the @.
        Assert.False(Tools.ValidateEmailAddress("name@"))
        ' Spaces and no @.
        Assert.False(Tools.ValidateEmailAddress("no at sign"))
        ' Two @ signs.
        Assert.False(Tools.ValidateEmailAddress("a@b@c.com"))
        ' A space before the @.
        Assert.False(Tools.ValidateEmailAddress("a b@c.com"))
    End Sub

End Class
