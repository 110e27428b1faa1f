Imports System.IO
Imports System.Net
Imports System.Net.Sockets

'テスト用の Dovecot POP3 サーバー（127.0.0.1、空きポート、テスト自身のメールボックス）
Public Class Dovecot
    Implements IDisposable

    ''' <summary>
    ''' Unique temp directory per instance, from 8 hex characters of a GUID.
    ''' </summary>
    Public ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "dovecot-" & Guid.NewGuid().ToString("N").Substring(0, 8))
    Public ReadOnly Port As Integer
    Public Const User As String = "alice"
    Public Const Password As String = "secret"

    'messages: 生のメール（CRLF 区切り）
    Public Sub New(ByVal ParamArray messages() As String)
        ' The OS picks a free port; the listener is stopped so dovecot can bind it.
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Port = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        ' Maildir layout with new, cur and tmp under the user's mailbox.
        Dim box As String = Path.Combine(Dir, "mail", User)
        For Each d As String In {"new", "cur", "tmp"}
            Directory.CreateDirectory(Path.Combine(box, d))
        Next
        For i As Integer = 0 To messages.Length - 1
            ' Files are named 1000.test, 1001.test, … in argument order and encoded in code page
            ' 932.
            File.WriteAllBytes(Path.Combine(box, "new", (1000 + i) & ".test"), Text.Encoding.GetEncoding(932).GetBytes(messages(i)))
        Next
        ' passwd-file entry with a {PLAIN} password.
        File.WriteAllText(Path.Combine(Dir, "passwd"), User & ":{PLAIN}" & Password & "::::::" & vbLf)
        ' POP3 only on loopback, plaintext login and APOP allowed, no SSL, IMAP listener on port
        ' 0; UIDLs are built from the message UID and UIDVALIDITY.
        File.WriteAllText(Path.Combine(Dir, "dovecot.conf"), String.Join(vbLf, {
            "base_dir = " & Dir & "/run", "state_dir = " & Dir & "/state", "log_path = " & Dir & "/dovecot.log",
            "protocols = pop3", "listen = 127.0.0.1", "default_internal_user = dovecot", "default_login_user = dovenull",
            "first_valid_uid = 1", "disable_plaintext_auth = no", "auth_mechanisms = plain apop", "ssl = no",
            "mail_location = maildir:" & Dir & "/mail/%u", "pop3_uidl_format = %08Xu%08Xv",
            "service pop3-login {", "inet_listener pop3 {", "port = " & Port, "}", "}",
            "service imap-login {", "inet_listener imap {", "port = 0", "}", "}",
            "passdb {", "driver = passwd-file", "args = " & Dir & "/passwd", "}",
            "userdb {", "driver = static", "args = uid=dovecot gid=dovecot home=" & Dir & "/mail/%u", "}", ""}))
        ' Lets the dovecot user traverse the directory.
        Run("chmod", "755 " & Dir)
        Run("chown", "-R dovecot:dovecot " & Path.Combine(Dir, "mail"))
        'デーモンが出力を握ったままにならないように
        Run("sh", "-c ""dovecot -c " & Path.Combine(Dir, "dovecot.conf") & " </dev/null >/dev/null 2>&1""")
        ' Up to 50 tries 100 ms apart (about 5 s); a successful connect returns from the
        ' constructor, otherwise the log is included in the exception.
        For i As Integer = 1 To 50
            Try
                Using c As New TcpClient("127.0.0.1", Port)
                    Return
                End Using
            Catch
                Threading.Thread.Sleep(100)
            End Try
        Next
        Throw New Exception("dovecot did not start: " & File.ReadAllText(Path.Combine(Dir, "dovecot.log")))
    End Sub

    'メールボックスに残っているメールの数
    Public Function MailCount() As Integer
        Dim box As String = Path.Combine(Dir, "mail", User)
        ' Counts files in new and cur, so a DELE shows up as a lower count.
        Return Directory.GetFiles(Path.Combine(box, "new")).Length + Directory.GetFiles(Path.Combine(box, "cur")).Length
    End Function

    '127.0.0.1 の Dovecot を指すアカウント
    Public Function Account(Optional ByVal strName As String = "test",
                            Optional ByVal nAlgorithm As CMailAccountManager.CMailAccount.ENUM_APOP_ALGORITHM = CMailAccountManager.CMailAccount.ENUM_APOP_ALGORITHM.NONE,
                            Optional ByVal nMode As CMailAccountManager.CMailAccount.ENUM_MAILCHECK_MODE = CMailAccountManager.CMailAccount.ENUM_MAILCHECK_MODE.LIST,
                            Optional ByVal strPassword As String = Password) As CMailAccountManager.CMailAccount
        Dim a As New CMailAccountManager.CMailAccount
        ' The system ID combines port and name, so accounts on different servers, or with
        ' different names, get different IDs.
        a.SetItems(strName, "127.0.0.1", Port, User, strPassword, nAlgorithm, nMode, True, New CMailAccountManager.CMailAccount.SMTPAccount)
        a.SetSystemID("ID" & Port & strName)
        Return a
    End Function

    Private Shared Sub Run(ByVal exe As String, ByVal args As String)
        ' Waits for exit; the exit code is not checked.
        Using p As Process = Process.Start(New ProcessStartInfo(exe, args) With {.UseShellExecute = False})
            p.WaitForExit()
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stops the daemon through the same config; the directory is left in place.
        Run("doveadm", "-c " & Path.Combine(Dir, "dovecot.conf") & " stop")
    End Sub
End Class
