Imports System.IO
Imports System.Net
Imports System.Net.Sockets

Public Class AutoReplyTests

    'Debian の aiosmtpd（受け取ったメールを標準出力に書く）を 127.0.0.1 の空きポートで動かす
    Private Class SmtpServer
        Implements IDisposable
        ''' <summary>
        ''' Free loopback port picked by the OS; the listener below is opened only to learn it and
        ''' then stopped, so the server process can bind the same port.
        ''' </summary>
        Public ReadOnly Port As Integer
        ''' <summary>
        ''' Temp file that receives the server's stdout and stderr; Received reads it and Dispose
        ''' deletes it.
        ''' </summary>
        Private ReadOnly m_Out As String = Path.GetTempFileName()
        Private ReadOnly m_Process As Process

        Public Sub New()
            ' Port 0 lets the OS assign an unused port.
            Dim l As New TcpListener(IPAddress.Loopback, 0)
            l.Start()
            Port = CType(l.LocalEndpoint, IPEndPoint).Port
            l.Stop()
            ' The exec makes python replace the shell, so Kill in Dispose reaches the server
            ' itself and not only the sh wrapper; -u keeps python from buffering, so received mail
            ' appears in the file without delay.
            m_Process = Process.Start(New ProcessStartInfo("sh", "-c ""exec /usr/bin/python3 -u -m aiosmtpd -n -l 127.0.0.1:" & Port & " > " & m_Out & " 2>&1""") With {.UseShellExecute = False})
            ' Pumps until a TCP connection to the port succeeds, meaning the server is listening,
            ' with 10000 as the limit.
            MainWindow.Pump(10000, Function()
                                       Try
                                           Using c As New TcpClient("127.0.0.1", Port)
                                               Return True
                                           End Using
                                       Catch
                                           Return False
                                       End Try
                                   End Function)
        End Sub

        Public ReadOnly Property Received As String
            Get
                ' FileShare.ReadWrite is needed because the shell redirection still holds the file
                ' open for writing.
                Using f As New FileStream(m_Out, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    ' Returns everything written so far; the tests count the MESSAGE FOLLOWS and
                    ' END MESSAGE markers that appear once per received mail.
                    Return New StreamReader(f).ReadToEnd()
                End Using
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Kill comes first so the process no longer writes to the file being deleted.
            m_Process.Kill()
            File.Delete(m_Out)
        End Sub
    End Class

    ''' <summary>
    ''' Takes the Dovecot account and points its SMTP side at the local test server, with one
    ''' auto-reply condition on the FROM header.
    ''' </summary>
    Private Shared Function Account(ByVal server As Dovecot, ByVal nSmtpPort As Integer) As CMailAccountManager.CMailAccount
        Dim acc As CMailAccountManager.CMailAccount = server.Account()
        With acc.SMTP
            .bEnabled = True
            .MailAddress = "alice@example.com"
            .Host = "127.0.0.1"
            .Port = nSmtpPort
            .UserName = "always2"
            ' A single FROM condition, so only mail from this sender should get a reply.
            .Responce.ConditionalItems = {New CMailAccountManager.CMailAccount.AutoResponceAccount.Conditional With {.Name = "FROM", .Value = "taro@example.com"}}
            .Responce.Mail.Header = "Subject: Auto reply"
            .Responce.Mail.Body = "Thank you for your mail."
        End With
        Return acc
    End Function

    <Fact>
    Public Sub NewMailFromListedSender_GetsExactlyOneReply()
        ' One mail comes from the listed sender, written with a display name, and one from another
        ' sender; only the first may trigger a reply.
        Using smtp As New SmtpServer(),
              server As New Dovecot(MailCheckTests.Mail("question", "Taro <taro@example.com>"), MailCheckTests.Mail("other", "jiro@example.com", nDay:=2)),
              w As New MainWindow(accounts:={Account(server, smtp.Port)})
            w.Run(w.Form.mnuCommandMailCheck)
            ' Waits until at least one complete message has reached the SMTP server.
            Assert.True(MainWindow.Pump(5000, Function() smtp.Received.Contains("END MESSAGE")))
            ' A second check of the same, no longer new, mail must not reply again; the 500 ms
            ' pump gives any wrong extra reply time to arrive.
            w.Run(w.Form.mnuCommandMailCheck)
            MainWindow.Pump(500)
            Dim received As String = smtp.Received
            ' Number of markers is parts minus one, e.g. one marker splits the text into 2 parts,
            ' giving 1.
            Assert.Equal(1, Split(received, "MESSAGE FOLLOWS").Length - 1)
            ' The reply goes to the bare address even though the From header carried a display
            ' name.
            Assert.Contains("To: taro@example.com", received)
            Assert.Contains("Subject: Auto reply", received)
            Assert.Contains("Thank you for your mail.", received)
            ' The log window must show the SMTP dialogue and the "auto-replied" message.
            Dim log As String = w.Form.RichTextBox1.Text
            Assert.Contains("MAIL FROM: alice@example.com", log)
            Assert.Contains("RCPT TO: taro@example.com", log)
            Assert.Contains("自動返信しました", log)
        End Using
    End Sub

    <Fact>
    Public Sub UnreachableSmtpServer_IsLoggedAndTheCheckGoesOn()
        ' Port 1 has no listener, so the auto-reply connection is refused.
        Using server As New Dovecot(MailCheckTests.Mail("question", "taro@example.com"), MailCheckTests.Mail("next", "taro@example.com", nDay:=2)),
              w As New MainWindow(accounts:={Account(server, 1)})
            w.Run(w.Form.mnuCommandMailCheck)
            Assert.Contains("自動返信: 127.0.0.1 に接続できませんでした", w.Form.RichTextBox1.Text)
            ' Both mails are still listed in order, so the SMTP failure does not stop the mail
            ' check.
            Assert.Equal({"question", "next"}, MainWindow.Column(w.Form.lvwMail, "SUBJECT"))
        End Using
    End Sub

    'SMTP の返答は複数行でも、分かれて届いても一つとして読み、本文の "." で始まる行は "." を重ねて送る
    <Fact>
    Public Sub Sendmail_ReadsWholeMultiLineRepliesAndDotStuffsTheBody()
        ' Hand-written one-connection SMTP server on a free port, served by the thread below.
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim data As New List(Of String)
        Dim th As New Threading.Thread(Sub()
                                           Using c As TcpClient = l.AcceptTcpClient(), r As New StreamReader(c.GetStream()), wr As New StreamWriter(c.GetStream())
                                               wr.NewLine = vbCrLf
                                               wr.AutoFlush = True
                                               ' The greeting is a multi-line reply: "220-"
                                               ' continues, "220 " ends it; the 300 ms pause splits
                                               ' it across reads, so the client must read until the
                                               ' final line.
                                               wr.WriteLine("220-smtp.example")
                                               Threading.Thread.Sleep(300)
                                               wr.WriteLine("220 ready")
                                               Dim s As String = r.ReadLine()
                                               ' Every command is answered with 250 until QUIT or
                                               ' end of stream.
                                               Do Until s Is Nothing OrElse s = "QUIT"
                                                   If s = "DATA" Then
                                                       wr.WriteLine("354 go on")
                                                       s = r.ReadLine()
                                                       ' DATA lines are stored exactly as sent, still
                                                       ' dot-stuffed, up to the lone "." terminator.
                                                       Do Until s = "."
                                                           data.Add(s)
                                                           s = r.ReadLine()
                                                       Loop
                                                   End If
                                                   wr.WriteLine("250 ok")
                                                   s = r.ReadLine()
                                               Loop
                                               wr.WriteLine("221 bye")
                                           End Using
                                       End Sub)
        th.Start()
        ' Body lines ".first", "..", ".", "." and "last" each start with a dot, except the last,
        ' and so must be sent with an extra leading dot.
        Dim result As SENDMAIL_RESULTS = Sendmail("127.0.0.1", "always2", "alice@example.com", "taro@example.com",
                                                  "Subject: dots" & vbCrLf & vbCrLf & ".first" & vbCrLf & ".." & vbCrLf & "." & vbCrLf & "." & vbCrLf & "last", CType(l.LocalEndpoint, IPEndPoint).Port)
        ' Joins with a timeout so the test cannot hang if the client never sends QUIT.
        th.Join(5000)
        l.Stop()
        Assert.Equal(SENDMAIL_RESULTS.SUCCESS, result)
        ' Skips the header up to the first empty line, then expects ".first"→"..first",
        ' ".."→"...", "."→"..", "."→"..", with "last" unchanged.
        Assert.Equal({"..first", "...", "..", "..", "last"}, data.Skip(data.IndexOf("") + 1).ToArray())
        'ヘッダーだけのメール
        Assert.Equal(SENDMAIL_RESULTS.SUCCESS, Sendmail("127.0.0.1", "always2", "alice@example.com", "taro@example.com", "Subject: no body", bResultOnly:=True))
    End Sub
End Class
