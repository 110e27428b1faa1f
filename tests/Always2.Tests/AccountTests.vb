Imports System.IO
Imports APOP = Always2.CMailAccountManager.CMailAccount.ENUM_APOP_ALGORITHM
Imports MODE = Always2.CMailAccountManager.CMailAccount.ENUM_MAILCHECK_MODE

''' <summary>
''' Drives the real main form and its dialogs against a local POP server, checking that account and
''' ignore-rule edits reach menus, files and later runs.
''' </summary>
Public Class AccountTests

    '前のテスト（アカウントなしで終了）が立てたままのフラグ
    Public Sub New()
        ' xUnit builds a new instance for each test, so this runs before every test and clears the
        ' global left set by an earlier one.
        g_StartupError_NoAccount = False
    End Sub

    'モーダルを開くボタンは、ダイアログに答えるタイマーの外で押す
    Private Shared Sub Click(ByVal b As Button)
        ' BeginInvoke posts the click to the message loop, so the current handler returns before
        ' the button's modal dialog starts; a direct PerformClick would block here until that
        ' dialog closed. Buttons that open no dialog, such as btnRemove and btnOK below, are
        ' clicked directly.
        b.BeginInvoke(New MethodInvoker(AddressOf b.PerformClick))
    End Sub

    ''' <summary>
    ''' Sets Selected on every row, so rows matching the text become selected and all others are
    ''' cleared; no match leaves nothing selected.
    ''' </summary>
    Private Shared Sub SelectRow(ByVal lvw As ListView, ByVal strText As String)
        For Each item As ListViewItem In lvw.Items
            item.Selected = (item.Text = strText)
        Next
    End Sub

    ''' <summary>
    ''' Reads Text by late binding, so it works for menu items and list items alike; an element with
    ''' no Text member fails at run time.
    ''' </summary>
    Private Shared Function Texts(ByVal items As IEnumerable) As String()
        Dim ret As New List(Of String)
        For Each item As Object In items
            ret.Add(item.Text)
        Next
        Return ret.ToArray()
    End Function

    <Fact>
    Public Sub Accounts_NewEditRemoveInManager_MenusFollowAndEditKeepsCache()
        Using server As New Dovecot(MailCheckTests.Mail("kept")),
              w As New MainWindow(accounts:={server.Account("test"), server.Account("old")})
            ' This first check records both accounts' mail in their caches, which the final check
            ' relies on.
            w.Run(w.Form.mnuCommandMailCheck)
            ' Handlers are listed in the order the forms and message boxes are expected. The empty
            ' name is refused, then the duplicate name test, and only new is accepted. Each
            ' refusal is one Answer, giving the two messages asserted below.
            Using d As New Dialogs(Dialogs.OnForm(Of frmDlgPOPAccountManager)(Sub(f) Click(f.btnNew)),
                                   Dialogs.OnForm(Of frmDlgPOPAccount)(Sub(f)
                                                                           f.txtAccountName.Text = ""
                                                                           Click(f.btnOK)
                                                                       End Sub),
                                   Dialogs.Answer(DialogResult.OK),
                                   Dialogs.OnForm(Of frmDlgPOPAccount)(Sub(f)
                                                                           f.txtAccountName.Text = "test"
                                                                           Click(f.btnOK)
                                                                       End Sub),
                                   Dialogs.Answer(DialogResult.OK),
                                   Dialogs.OnForm(Of frmDlgPOPAccount)(Sub(f)
                                                                           f.txtAccountName.Text = "new"
                                                                           Click(f.btnOK)
                                                                       End Sub),
                                   Dialogs.OnForm(Of frmDlgPOPAccountManager)(Sub(f)
                                                                                  SelectRow(f.ListView1, "test")
                                                                                  Click(f.btnEdit)
                                                                              End Sub),
                                   Dialogs.OnForm(Of frmDlgPOPAccount)(Sub(f)
                                                                           ' Unchecking this is what makes Enabled False for
                                                                           ' test afterwards.
                                                                           f.chkPOPEnabled.Checked = False
                                                                           Click(f.btnOK)
                                                                       End Sub),
                                   Dialogs.OnForm(Of frmDlgPOPAccountManager)(Sub(f)
                                                                                  SelectRow(f.ListView1, "old")
                                                                                  ' Remove and OK are clicked directly since neither
                                                                                  ' opens a modal dialog; OK closes the manager and
                                                                                  ' ends the handler chain.
                                                                                  f.btnRemove.PerformClick()
                                                                                  f.btnOK.PerformClick()
                                                                              End Sub))
                w.Form.mnuViewAccount.PerformClick()
                Assert.True(d.Done)
                Assert.Equal({"アカウント名が空です", "既に同じ名前のアカウントが存在します。" & vbCrLf & "別の名前を指定してください。"}, d.Messages.ToArray())
            End Using
            ' The account old is gone and new is appended after test, both in the check-at submenu
            ' and in the dropdown of the toolbar button with image index 1.
            Assert.Equal({"test", "new"}, Texts(w.Form.mnuCommandMailCheckAt.MenuItems))
            For Each btn As ToolBarButton In w.Form.ToolBar1.Buttons
                If btn.ImageIndex = 1 Then Assert.Equal({"test", "new"}, Texts(btn.DropDownMenu.MenuItems))
            Next
            Assert.False(g_MailAccountManager.Item("test").Enabled)

            '編集したアカウントはキャッシュを引き継ぐ（新着にならない）、パスワードもそのまま
            w.Run(w.Form.mnuCommandMailCheckAt.MenuItems(0))
            ' One row with an empty NEW value shows that the mail seen at the first check stays
            ' known after the edit.
            Assert.Equal({""}, MainWindow.Column(w.Form.lvwMail, "NEW"))
        End Using
    End Sub

    <Fact>
    Public Sub Accounts_KeepTheirOrderAndSeenMailAcrossRestart()
        Using server As New Dovecot(MailCheckTests.Mail("seen"))
            Dim work As WorkDir
            ' The lambda reads g_MailAccountManager each time it is called, so after the manager
            ' is replaced below it reports the reloaded accounts.
            Dim Names As Func(Of String()) = Function() Enumerable.Range(0, g_MailAccountManager.Count).Select(Function(i) g_MailAccountManager.Item(i).Name).ToArray()
            '起動ごとに新しいプロセスと同じ乱数の並び（アカウントの ID は読んだ順に付き、キャッシュはその ID の名前）
            Rnd(-1) : Randomize(1)
            ' Work has a wrong password, which is why the second check shows two rows rather than
            ' three.
            Using w As New MainWindow(accounts:={server.Account("Home"), server.Account("Work", strPassword:="wrong"), server.Account("Club")})
                work = w.Work
                Assert.Equal({"Home", "Work", "Club"}, Names())
                w.Run(w.Form.mnuCommandMailCheck)
            End Using
            ' A fresh manager simulates a new process start, so the accounts must come back from
            ' the files in the work directory.
            g_MailAccountManager = New CMailAccountManager
            Rnd(-1) : Randomize(1)
            Using w As New MainWindow(work:=work)
                Assert.Equal({"Home", "Work", "Club"}, Names())
                w.Run(w.Form.mnuCommandMailCheck)
                ' Both rows have an empty NEW value: Home and Club found their caches again under
                ' the same IDs, so the mail is not new.
                Assert.Equal({"", ""}, MainWindow.Column(w.Form.lvwMail, "NEW"))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub Accounts_AfterExitAndRestartAreExactlyThoseLeft()
        Using server As New Dovecot()
            Dim work As WorkDir
            Using w As New MainWindow(accounts:={server.Account("test"), server.Account("old")})
                work = w.Work
                Using d As New Dialogs(Dialogs.OnForm(Of frmDlgPOPAccountManager)(Sub(f)
                                                                                      SelectRow(f.ListView1, "old")
                                                                                      ' The account old is removed before test is edited
                                                                                      ' within the same manager session, so one OK must
                                                                                      ' save both changes.
                                                                                      f.btnRemove.PerformClick()
                                                                                      SelectRow(f.ListView1, "test")
                                                                                      Click(f.btnEdit)
                                                                                  End Sub),
                                       Dialogs.OnForm(Of frmDlgPOPAccount)(Sub(f)
                                                                               f.txtPassword.Text = "pw2"
                                                                               ' Index 2 must come back as APOP.SHA1, and the
                                                                               ' checked chkMailCheck as MODE.UIDL, in the
                                                                               ' assertions after restart.
                                                                               f.cbxAPOPAlgorithm.SelectedIndex = 2
                                                                               f.chkMailCheck.Checked = True
                                                                               f.chkPOPEnabled.Checked = False
                                                                               f.chkSMTPEnabled.Checked = True
                                                                               f.txtMailAddress.Text = "alice@example.com"
                                                                               f.txtSMTP_Host.Text = "smtp.example"
                                                                               f.txtSMTP_UserName.Text = "al"
                                                                               f.txtSMTP_Port.Text = "2525"
                                                                               ' Each LF-separated address must come back as its
                                                                               ' own FROM condition.
                                                                               f.txtSMTP_Res_If.Text = "boss@example.com" & vbLf & "mom@example.com"     'Mono で Enter を打つと LF
                                                                               f.txtSMTP_Res_MailHeader.Text = "Subject: 留守" & vbLf & "X-Auto: 1"
                                                                               f.txtSMTP_Res_MailBody.Text = "不在です。" & vbLf & "戻りは月曜です。"
                                                                               Click(f.btnOK)
                                                                           End Sub),
                                       Dialogs.OnForm(Of frmDlgPOPAccountManager)(Sub(f) f.btnOK.PerformClick()))
                    w.Form.mnuViewAccount.PerformClick()
                    Assert.True(d.Done)
                End Using
            End Using
            g_MailAccountManager = New CMailAccountManager
            Using w As New MainWindow(work:=work)
                ' Only one account left proves the removal of old was saved along with the edit.
                Assert.Equal(1, g_MailAccountManager.Count)
                With g_MailAccountManager.Item(0)
                    ' Port is compared as text so all five values fit one string array; host and
                    ' user come from server.Account.
                    Assert.Equal({"test", "127.0.0.1", server.Port.ToString(), Dovecot.User, "pw2"}, {.Name, .Host, .Port.ToString(), .UserName, .Password})
                    Assert.Equal(APOP.SHA1, .Algorithm)
                    Assert.Equal(MODE.UIDL, .MailCheckMode)
                    Assert.False(.Enabled)
                    Assert.True(.SMTP.bEnabled)
                    Assert.Equal({"alice@example.com", "smtp.example", "al", "2525"}, {.SMTP.MailAddress, .SMTP.Host, .SMTP.UserName, .SMTP.Port.ToString()})
                    Assert.Equal({"FROM:boss@example.com", "FROM:mom@example.com"}, .SMTP.Responce.ConditionalItems.Select(Function(c) c.Name & ":" & c.Value).ToArray())
                    ' The LF line breaks typed in the dialog are expected back as CRLF in both
                    ' header and body.
                    Assert.Equal("Subject: 留守" & vbCrLf & "X-Auto: 1", .SMTP.Responce.Mail.Header)
                    Assert.Equal("不在です。" & vbCrLf & "戻りは月曜です。", .SMTP.Responce.Mail.Body)
                End With
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub IgnoreDialog_AddChangeRemove_OkSavesCancelKeeps_AfterRestart()
        Using server As New Dovecot()
            Dim work As WorkDir
            Using w As New MainWindow(server)
                work = w.Work
                Using d As New Dialogs(Dialogs.OnForm(Of frmDlgIgnoreMail)(Sub(f)
                                                                               f.txtValue.Text = "spam@example.com"
                                                                               ' The field box starts on FROM, as the row text
                                                                               ' selected below and the rows read after restart
                                                                               ' show.
                                                                               f.btnAdd.PerformClick()
                                                                               f.cbxField.SelectedItem = "SUBJECT"
                                                                               f.txtValue.Text = "sale"
                                                                               f.btnAdd.PerformClick()
                                                                               f.txtValue.Text = "gone"
                                                                               f.btnAdd.PerformClick()
                                                                               ' At this point the rows are FROM:spam, SUBJECT:sale
                                                                               ' and SUBJECT:gone, since the field box stays on
                                                                               ' SUBJECT after the second add; index 2, removed
                                                                               ' below, is gone.
                                                                               SelectRow(f.lvwItems, "FROM")
                                                                               f.txtValue.Text = "ads@example.com"
                                                                               f.btnChange.PerformClick()
                                                                               f.lvwItems.Items(2).Selected = True
                                                                               f.btnRemove.PerformClick()
                                                                               f.btnOK.PerformClick()
                                                                           End Sub),
                                       Dialogs.OnForm(Of frmDlgIgnoreMail)(Sub(f)
                                                                               ' The second session removes a row and cancels, so
                                                                               ' the file must keep the first session's result.
                                                                               f.lvwItems.Items(0).Selected = True
                                                                               f.btnRemove.PerformClick()
                                                                               f.btnCancel.PerformClick()
                                                                           End Sub))
                    w.Form.mnuViewIgnoreMailConditional.PerformClick()
                    ' The file is read by relative path, so it resolves against the current
                    ' directory, and it is checked before the second session changes anything.
                    Assert.Contains("Item=SUBJECT:sale", File.ReadAllText("ignore.dat"))
                    w.Form.mnuViewIgnoreMailConditional.PerformClick()
                    Assert.True(d.Done)
                End Using
            End Using
            ' A fresh manager makes the restarted window load its rules from ignore.dat.
            g_IgnoreMailConditionalManager = New CIgnoreMailConditionalManager
            Dim rows As New List(Of String)
            Using w As New MainWindow(work:=work),
                  d As New Dialogs(Dialogs.OnForm(Of frmDlgIgnoreMail)(Sub(f)
                                                                           For Each item As ListViewItem In f.lvwItems.Items
                                                                               ' SubItems(1) holds the value, so each row reads as
                                                                               ' field:value.
                                                                               rows.Add(item.Text & ":" & item.SubItems(1).Text)
                                                                           Next
                                                                           f.btnCancel.PerformClick()
                                                                       End Sub))
                w.Form.mnuViewIgnoreMailConditional.PerformClick()
                Assert.True(d.Done)
            End Using
            ' The ads row survives the cancelled removal, gone stays removed, and the saved order
            ' matches the list order.
            Assert.Equal({"FROM:ads@example.com", "SUBJECT:sale"}, rows.ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub IgnoreDialog_RuleSortsMailOnNextCheck()
        Using server As New Dovecot(MailCheckTests.Mail("hello"), MailCheckTests.Mail("offer", "shop@ads.example")),
              w As New MainWindow(server),
              d As New Dialogs(Dialogs.OnForm(Of frmDlgIgnoreMail)(Sub(f)
                                                                       ' With the default FROM field, this value is part of
                                                                       ' the offer mail's sender, which is enough for the
                                                                       ' rule to move it.
                                                                       f.txtValue.Text = "ads.example"
                                                                       f.btnAdd.PerformClick()
                                                                       f.btnOK.PerformClick()
                                                                   End Sub))
            w.Form.mnuViewIgnoreMailConditional.PerformClick()
            w.Run(w.Form.mnuCommandMailCheck)
            ' The rule applies on the next check without a restart: hello stays in lvwMail and
            ' offer lands in lvwIgnore.
            Assert.Equal({"hello"}, MainWindow.Column(w.Form.lvwMail, "SUBJECT"))
            Assert.Equal({"offer"}, MainWindow.Column(w.Form.lvwIgnore, "SUBJECT"))
        End Using
    End Sub
End Class
