Imports System.IO

Public Class StartTests

    <Fact>
    Public Sub MainWindow_LoadsBehindLicenceWithPreparedAccount()
        Using server As New Dovecot(), w As New MainWindow(server)
            Assert.True(w.Form.Visible)
            Assert.Equal("Always2", w.Form.Text)
            Assert.Equal(1, g_MailAccountManager.Count)
            ' The account was saved with an encrypted password, so equality here shows it was
            ' decrypted on load.
            Assert.Equal(Dovecot.Password, g_MailAccountManager.Item(0).Password)
            Assert.Equal(1, w.Form.mnuCommandMailCheckAt.MenuItems.Count)
            Assert.Equal(10, w.Form.lvwMail.Columns.Count)
            '時計と旧暦は毎秒
            Assert.True(MainWindow.Pump(3000, Function() w.Form.StatusBar1.Panels(1).Text.Contains(modQreki.MyQreki(Now)("十干十二支"))))
        End Using
    End Sub

    <Fact>
    Public Sub Licence_RefusesKeyAndClosesWithoutSaving()
        ' Handlers are used in order: the first fills the licence form with a key and presses OK,
        ' and the second answers OK to the error message that follows.
        Using d As New Dialogs(Dialogs.OnForm(Of frmDlgLisence)(Sub(f)
                                                                    f.txtKey.Text = "ABCD-EFGH-IJKL-MNOP"
                                                                    f.btnOK.PerformClick()
                                                                End Sub),
                               Dialogs.Answer(DialogResult.OK))
            ' With the licence flag off, the licence dialog appears during startup.
            Dim w As New MainWindow(bLisence:=False)
            Assert.True(MainWindow.Pump(5000, Function() w.Form.IsDisposed))
            Assert.False(modLisence.HasLisence)
            Assert.Equal({"不正なライセンス キーが入力されました。"}, d.Messages.ToArray())
            Assert.False(File.Exists("Lisence.dat"))
            ' No server and no accounts were passed, so nothing in Account means nothing was
            ' written after the refusal.
            Assert.Equal(0, Directory.GetFiles("Account").Length)
            ' The form is already disposed, so Dispose skips the exit click and only restores the
            ' directory.
            w.Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub Exit_SavesAccountAndBoundsForNextStart()
        Using server As New Dovecot()
            Dim work As WorkDir
            Dim h As IntPtr, th As Threading.Thread
            Using w As New MainWindow(server)
                work = w.Work
                ' Running a mail check starts the POP thread, so the exit below has a live thread
                ' to end.
                w.Run(w.Form.mnuCommandMailCheck)
                w.Form.SetBounds(40, 50, 500, 300)
                MainWindow.Pump(300)
                ' The handle and the thread are captured while the form is alive, so they can be
                ' checked after it is closed.
                h = w.Form.Handle
                th = CType(GetType(frmMain).GetField("m_Thread_POP", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(w.Form), Threading.Thread)
            End Using
            '終了で POP スレッドが終わり、閉じた窓の handle にはトレイも残らない（Mono の Form.ActiveForm が落ちない）
            Assert.True(th.Join(3000))
            Assert.Null(Control.FromHandle(h))
            Assert.Equal(0, Application.OpenForms.Count)
            ' Reopening with work:= skips the WorkDir reset, so the account manager is cleared
            ' here. This way, what follows can only come from the saved files.
            g_MailAccountManager = New CMailAccountManager
            Using w As New MainWindow(work:=work)
                Assert.Equal(New Rectangle(40, 50, 500, 300), w.Form.Bounds)
                ' The name comes from server.Account(), saved on the first start.
                Assert.Equal("test", g_MailAccountManager.Item(0).Name)
                Assert.Equal(Dovecot.Password, g_MailAccountManager.Item(0).Password)
                Assert.Equal(server.Port, g_MailAccountManager.Item(0).Port)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub MinimizedStart_ShowsAtTheSavedBoundsAndThenRecordsMoves()
        ' These settings are appended after the defaults written by MainWindow, so the test relies
        ' on the later Startup_Minimized value being the one read.
        Using w As New MainWindow(New Dovecot(), "Startup_Minimized=True" & vbCrLf & "MainWindow_Bounds_Left=60" & vbCrLf & "MainWindow_Bounds_Top=70" & vbCrLf &
                                  "MainWindow_Bounds_Width=500" & vbCrLf & "MainWindow_Bounds_Height=300")
            '画面の外に置いた窓（ウィンドウマネージャーの無い Xvfb では最小化されない）をトレイから表示する
            w.Form.mnuTasktrayShowAlways2.PerformClick()
            MainWindow.Pump(300)
            Assert.Equal(New Rectangle(60, 70, 500, 300), w.Form.Bounds)
            w.Form.Location = New Point(100, 120)
            MainWindow.Pump(300)
            ' Only the position is compared, which shows that a move alone updates the saved
            ' bounds.
            Assert.Equal({100, 120}, {g_AppSettings.MainWindow_Bounds.Left, g_AppSettings.MainWindow_Bounds.Top})
        End Using
    End Sub

    <Fact>
    Public Sub StartupShortcut_GoesToTheAutostartFolderAndReplacesOldOnes()
        ' A unique config folder keeps the autostart folder out of the real user profile.
        Dim strConfig As String = Path.Combine(Path.GetTempPath(), "always2-config-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Dim strAutostart As String = Path.Combine(strConfig, "autostart")
        Directory.CreateDirectory(strAutostart)
        ' The stale shortcut is there to show that creating a new one removes older files.
        File.WriteAllText(Path.Combine(strAutostart, "Always2-old.lnk"), "")
        Dim strOld As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", strConfig)
        Try
            ' A shortcut version of 0 makes the app ask about creating a shortcut, and the queued
            ' answer is Yes.
            Using d As New Dialogs(Dialogs.Answer(DialogResult.Yes)), w As New MainWindow(New Dovecot(), "CreatedShortcutFileVersion=0")
                Assert.True(MainWindow.Pump(5000, Function() d.Done))
                ' Exactly one file remains, named after the running exe, so the old one was
                ' replaced.
                Assert.Equal({"Always2.Tests.lnk"}, Directory.GetFiles(strAutostart).Select(AddressOf Path.GetFileName).ToArray())
                Assert.Contains("Exec=" & Application.ExecutablePath, File.ReadAllText(Path.Combine(strAutostart, "Always2.Tests.lnk")))
            End Using
        Finally
            ' The variable is restored in Finally so later tests see the original value even if an
            ' assert fails.
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", strOld)
        End Try
    End Sub

    <Fact>
    Public Sub NoAccount_AccountDialogOpensAndCancelEndsProgram()
        '一つ登録して「さらに登録しますか？」に いいえ
        Using d As New Dialogs(Dialogs.Answer(DialogResult.OK),
                               Dialogs.OnForm(Of frmDlgPOPAccount)(Sub(f)
                                                                       f.txtAccountName.Text = "first"
                                                                       f.txtHost.Text = "127.0.0.1"
                                                                       f.btnOK.PerformClick()
                                                                   End Sub),
                               Dialogs.Answer(DialogResult.No)),
              w As New MainWindow()
            ' With no server or accounts, the app opens the account dialog at startup. The three
            ' queued answers cover a message, the account form and the question about more
            ' accounts.
            Assert.True(d.Done)
            ' Messages(1) is the second message shown, after the one answered with OK.
            Assert.Equal("さらにメールアカウントを登録しますか？", d.Messages(1))
            Assert.False(w.Form.IsDisposed)
            Assert.Equal("first", g_MailAccountManager.Item(0).Name)
            Assert.Equal(1, w.Form.mnuCommandMailCheckAt.MenuItems.Count)
        End Using
        '登録せずに閉じると終了する
        Using d As New Dialogs(Dialogs.Answer(DialogResult.OK), Dialogs.OnForm(Of frmDlgPOPAccount)(Sub(f) f.btnCancel.PerformClick()))
            ' This time the account form is cancelled, so the app closes with no account
            ' registered.
            Dim w As New MainWindow()
            Assert.True(MainWindow.Pump(5000, Function() w.Form.IsDisposed))
            w.Dispose()
        End Using
    End Sub
End Class
