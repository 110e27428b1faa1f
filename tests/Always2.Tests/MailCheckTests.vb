Imports System.IO
Imports APOP = Always2.CMailAccountManager.CMailAccount.ENUM_APOP_ALGORITHM
Imports MODE = Always2.CMailAccountManager.CMailAccount.ENUM_MAILCHECK_MODE

Public Class MailCheckTests

    ''' <summary>
    ''' nDay gives each mail its own Date header; the body is converted with ToJISW_Text to match
    ''' the ISO-2022-JP charset header.
    ''' </summary>
    Public Shared Function Mail(ByVal strSubject As String, Optional ByVal strFrom As String = "Taro <taro@example.com>", Optional ByVal strBody As String = "こんにちは", Optional ByVal nDay As Integer = 1) As String
        Return "From: " & strFrom & vbCrLf & "To: alice@example.com" & vbCrLf & "Subject: " & strSubject & vbCrLf &
               "Date: Tue, " & nDay & " Dec 2026 09:00:00 +0900" & vbCrLf & "X-Mailer: TestMailer" & vbCrLf &
               "Content-Type: text/plain; charset=ISO-2022-JP" & vbCrLf & vbCrLf & ToJISW_Text(strBody) & vbCrLf
    End Function

    <Fact>
    Public Sub CheckAll_ListsEveryAccountWithBothLoginsAndModes()
        ' Two accounts on one server: USER/PASS with LIST mode, and APOP MD5 with UIDL mode; each
        ' must see both mails.
        Using server As New Dovecot(Mail("one", nDay:=1), Mail("two", "jiro@example.com", nDay:=2)),
              w As New MainWindow(accounts:={server.Account("plain"), server.Account("apop", APOP.MD5, MODE.UIDL)})
            w.Run(w.Form.mnuCommandMailCheck)
            Dim lvw As ListView = w.Form.lvwMail
            Dim rows As New List(Of String)
            ' Rows are joined as "account:subject:from" and sorted, so listing order does not
            ' matter.
            For i As Integer = 0 To lvw.Items.Count - 1
                rows.Add(MainWindow.Column(lvw, "ACCOUNT")(i) & ":" & MainWindow.Column(lvw, "SUBJECT")(i) & ":" & MainWindow.Column(lvw, "FROM")(i))
            Next
            rows.Sort()
            ' The FROM column shows the bare address even when the header had a display name.
            Assert.Equal({"apop:one:taro@example.com", "apop:two:jiro@example.com", "plain:one:taro@example.com", "plain:two:jiro@example.com"}, rows.ToArray())
            ' The ISO-2022-JP body is shown decoded.
            Assert.Equal("こんにちは", MainWindow.Column(lvw, "BODY")(0))
            Assert.Equal({"新着", "新着", "新着", "新着"}, MainWindow.Column(lvw, "NEW"))
            Assert.Equal("TestMailer", MainWindow.Column(lvw, "MAILER")(0))
            ' A mail of a few hundred bytes shows as "1KB".
            Assert.Equal("1KB", MainWindow.Column(lvw, "SIZE")(0))
            Dim acc As CMailAccountManager.CMailAccount = g_MailAccountManager.Item(MainWindow.Column(lvw, "ACCOUNT")(0))
            ' The Tag is the account's system ID, "_" and the raw Date header.
            Assert.Equal(acc.SystemID & "_Tue, 1 Dec 2026 09:00:00 +0900", lvw.Items(0).Tag)
            ' "There are 4 mails" must appear in both the status bar and the end of the tray
            ' tooltip.
            Assert.Equal("4件のメールがあります", w.Form.StatusBar1.Panels(0).Text)
            Assert.EndsWith("4件のメールがあります", w.NotifyIcon.Tooltip)
            Dim log As String = w.Form.RichTextBox1.Text
            Assert.Contains("USER alice", log)
            ' The trailing space separates the user from the APOP digest.
            Assert.Contains("APOP alice ", log)
            Assert.Contains("UIDL", log)
            ' No "abnormal termination" in the log.
            Assert.DoesNotContain("異常終了", log)
        End Using
    End Sub

    <Fact>
    Public Sub IgnoreRule_MovesMailToIgnoreListAndAutoDeletesOldOnes()
        '差出人の名前に "spam" があっても、件名の条件は件名だけを見る
        Using server As New Dovecot(Mail("hello", "=?ISO-2022-JP?B?" & Convert.ToBase64String(ToJISW_Bytes("spam太郎")) & "?= <taro@example.com>"), Mail("cheap spam offer")),
              w As New MainWindow(server, "Ignore_AutoDeleteMail=True" & vbCrLf & "Ignore_AutoDeleteMail_DelayDays=0")
            ' The FROM item matches no mail, yet the mail with "spam" in its subject is still
            ' ignored by this group.
            g_IgnoreMailConditionalManager.Items(0).Items = {New CIgnoreMailConditionalManager.ItemGroup.Item With {.Name = "FROM", .Value = "nobody@none.example"},
                                                             New CIgnoreMailConditionalManager.ItemGroup.Item With {.Name = "SUBJECT", .Value = "spam"}}
            w.Run(w.Form.mnuCommandMailCheck)
            Assert.Equal({"hello"}, MainWindow.Column(w.Form.lvwMail, "SUBJECT"))
            Assert.Equal({"cheap spam offer"}, MainWindow.Column(w.Form.lvwIgnore, "SUBJECT"))
            ' With a delay of 0 days the ignored mail 2 is deleted at once, leaving one mail on
            ' the server.
            Assert.Contains("DELE 2", w.Form.RichTextBox1.Text)
            Assert.Equal(1, server.MailCount())
        End Using
    End Sub

    <Fact>
    Public Sub IgnoreRule_AutoDeletesOnlyIgnoredMailReceivedAtLeastTheDelayAgo()
        ' Prepends a Received header dated nDays before now; invariant culture gives English day
        ' and month names.
        Dim Received As Func(Of Integer, String, String) = Function(nDays, strMail) "Received: from mx.example by pop.example; " & Now.AddDays(-nDays).ToString("ddd, d MMM yyyy HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & " +0900" & vbCrLf & strMail
        ' Old spam (30 days), new spam (0 days) and an old mail that matches no rule.
        Using server As New Dovecot(Received(30, Mail("old spam", "spam@junk.example", nDay:=1)), Received(0, Mail("new spam", "spam@junk.example", nDay:=2)), Received(30, Mail("old friend", "bob@example.org", nDay:=3))),
              w As New MainWindow(server, "Ignore_AutoDeleteMail=True" & vbLf & "Ignore_AutoDeleteMail_DelayDays=15" & vbLf)     'Linux で手で書き足した行
            g_IgnoreMailConditionalManager.Items(0).Items = {New CIgnoreMailConditionalManager.ItemGroup.Item With {.Name = "FROM", .Value = "spam@junk.example"}}
            w.Run(w.Form.mnuCommandMailCheck)
            Assert.Equal({"old friend"}, MainWindow.Column(w.Form.lvwMail, "SUBJECT"))
            ' Only old spam passes the 15-day delay (30 ≥ 15) and is deleted; new spam stays, so 2
            ' mails remain.
            Assert.Contains("DELE 1", w.Form.RichTextBox1.Text)
            Assert.Equal(2, server.MailCount())
            ' On the next check the remaining new spam is still ignored and is the only entry in
            ' the ignore list.
            w.Run(w.Form.mnuCommandMailCheck)
            Assert.Equal({"new spam"}, MainWindow.Column(w.Form.lvwIgnore, "SUBJECT"))
        End Using
    End Sub

    'チェックの後始末の途中（最後のログの後）に出たコマンドで、POP スレッドが止まったままにならない
    <Fact>
    Public Sub Command_GivenWhileTheLastOneIsEnding_LeavesTheNextOneWorking()
        Using server As New Dovecot(Mail("twice")), w As New MainWindow(server)
            ' Makes sure the extra command is sent only once.
            Dim bSent As Boolean
            AddHandler w.Form.RichTextBox1.TextChanged, Sub()
                                                            ' Waits for the "processing finished normally" log
                                                            ' line, which marks the end of the check.
                                                            If bSent OrElse Not w.Form.RichTextBox1.Text.Contains("処理は正常に終了しました") Then Return
                                                            bSent = True
                                                            ' BeginInvoke plus a 300 ms sleep issues CHECK while
                                                            ' the first check is still winding down.
                                                            w.Form.BeginInvoke(New MethodInvoker(Sub()
                                                                                                     Threading.Thread.Sleep(300)
                                                                                                     w.Form.DoCommand(CPOPSocket.ENUM_ACCESS_COMMAND.CHECK)
                                                                                                 End Sub))
                                                        End Sub
            w.Run(w.Form.mnuCommandMailCheck)
            Assert.True(bSent)
            ' A later check must still run; the mail appears once, not twice.
            w.Run(w.Form.mnuCommandMailCheck)
            Assert.Equal({"twice"}, MainWindow.Column(w.Form.lvwMail, "SUBJECT"))
        End Using
    End Sub

    <Fact>
    Public Sub AccountMenu_ChecksOnlyThatAccount()
        Using a As New Dovecot(Mail("for a")), b As New Dovecot(Mail("for b")),
              w As New MainWindow(accounts:={a.Account("a"), b.Account("b")})
            ' One submenu item per account.
            Assert.Equal(2, w.Form.mnuCommandMailCheckAt.MenuItems.Count)
            For Each item As MenuItem In w.Form.mnuCommandMailCheckAt.MenuItems
                If item.Text = "b" Then w.Run(item)
            Next
            Assert.Equal({"for b"}, MainWindow.Column(w.Form.lvwMail, "SUBJECT"))
        End Using
    End Sub

    <Fact>
    Public Sub IntervalMenu_TicksBothMenusAndTimerChecksByItself()
        Using server As New Dovecot(Mail("auto")), w As New MainWindow(server)
            Dim items As Menu.MenuItemCollection = w.Form.mnuEasyOptionAutoMailCheckInterval.MenuItems
            ' items(1) is the 30 setting; clicking it must check it and uncheck items(0).
            items(1).PerformClick()
            Assert.Equal(30, g_AppSettings.MailCheck_Interval)
            Assert.True(items(1).Checked)
            Assert.False(items(0).Checked)
            ' With an interval of 1 the timer alone must start a check and list the mail within
            ' 15000.
            g_AppSettings.MailCheck_Interval = 1
            Assert.True(MainWindow.Pump(15000, Function() w.Form.lvwMail.Items.Count = 1))
            Assert.Contains("メールチェックを開始します", w.Form.RichTextBox1.Text)
        End Using
    End Sub

    <Fact>
    Public Sub NewMail_BalloonSoundAndLedsGoToTheStandInOnce()
        ' Options turn on the new-mail sound file, keyboard LEDs and the auto-shown notification
        ' window.
        Using server As New Dovecot(Mail("first news", "hanako@example.com")),
              w As New MainWindow(server, "Sound_Play=True" & vbCrLf & "Sound_UseNewMail=True" & vbCrLf & "Sound_NewMail=/tmp/new.wav" & vbCrLf & "NotifyLED_Use=True" & vbCrLf & "NotifyLED_Pattern=0" & vbCrLf & "NotifyWindow_AutoShow=True")
            ' The main form is hidden, so notice of new mail goes to the tray and the notification
            ' window.
            w.Form.Hide()
            Dim log As String = StandIn.Lines(Sub()
                                                  w.Run(w.Form.mnuCommandMailCheck)
                                                  MainWindow.Pump(3000)
                                              End Sub)
            ' Balloon text: one new mail, with sender and subject.
            Assert.Contains("1件の新着メールがあります", log)
            Assert.Contains("送信者: hanako@example.com", log)
            Assert.Contains("件名: first news", log)
            Assert.Contains("/tmp/new.wav", log)
            ' keybd_event comes from the LED notice, SetWindowPos from the notification window.
            Assert.Contains("keybd_event", log)
            Assert.Contains("SetWindowPos", log)
            Assert.False(g_FormNotify.IsDisposed)
            '通知ウィンドウは Mono ではフォーム自身が最前面に出す
            Assert.True(g_FormNotify.Visible And g_FormNotify.TopMost)

            '同じメールは二度目には新着にならない
            log = StandIn.Lines(Sub()
                                    w.Run(w.Form.mnuCommandMailCheck)
                                    MainWindow.Pump(2500)
                                End Sub)
            ' On the second check the NEW column is empty and no balloon follows.
            Assert.Equal({""}, MainWindow.Column(w.Form.lvwMail, "NEW"))
            Assert.DoesNotContain("新着メールがあります", log)
        End Using
    End Sub

    <Fact>
    Public Sub NewMail_NoBalloonWhenTheOptionIsOff()
        ' With balloons off the mail is still marked new, but no balloon text is recorded.
        Using server As New Dovecot(Mail("quiet")), w As New MainWindow(server, "NotifyBalloon_Use=False")
            Dim log As String = StandIn.Lines(Sub()
                                                  w.Run(w.Form.mnuCommandMailCheck)
                                                  MainWindow.Pump(2500)
                                              End Sub)
            Assert.Equal({"新着"}, MainWindow.Column(w.Form.lvwMail, "NEW"))
            Assert.DoesNotContain("新着メールがあります", log)
        End Using
    End Sub

    <Fact>
    Public Sub Errors_WrongPasswordAndDeadHostAreLoggedAndProgramStaysUsable()
        Using server As New Dovecot(Mail("after error")),
              w As New MainWindow(accounts:={server.Account("bad", strPassword:="wrong"), server.Account("good")})
            ' Port 1 gives a refused connection; the account is added straight to the manager next
            ' to the two from the window.
            Dim dead As CMailAccountManager.CMailAccount = server.Account("dead")
            dead.Port = 1
            g_MailAccountManager.Add(dead)
            w.Run(w.Form.mnuCommandMailCheck)
            Dim log As String = w.Form.RichTextBox1.Text
            Assert.Contains("PASSコマンドに失敗しました", log)
            Assert.Contains("127.0.0.1 (port:1) に接続できませんでした", log)
            ' The good account's mail is still listed despite the two failures.
            Assert.Equal({"after error"}, MainWindow.Column(w.Form.lvwMail, "SUBJECT"))
            w.Run(w.Form.mnuCommandMailCheck)
            ' A second check keeps the single row and does not duplicate it.
            Assert.Equal(1, w.Form.lvwMail.Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub Log_IsWrittenToPopLogWhenTheOptionIsOn()
        Using server As New Dovecot(Mail("logged")), w As New MainWindow(server, "Logger_Output=True")
            w.Run(w.Form.mnuCommandMailCheck)
            ' Disposed before the log file is read.
            w.Dispose()
            Dim strFile As String = Directory.GetFiles(w.Work.Dir, "*pop.log", SearchOption.AllDirectories)(0)
            ' pop.log is written in code page 932 and must contain the USER command.
            Assert.Contains("USER alice", File.ReadAllText(strFile, Text.Encoding.GetEncoding(932)))
        End Using
    End Sub
End Class
