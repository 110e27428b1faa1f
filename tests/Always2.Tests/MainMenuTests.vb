Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices

''' <summary>
''' Drives the main window's menus, toolbar, tray icon and option dialogs end to end, and checks
''' what is shown, what is saved and which programs are launched. Each test builds a MainWindow over
''' one or more Dovecot servers. It acts through PerformClick, PerformSelect or reflection on
''' protected WndProc and On* methods, and it answers every modal dialog with a Dialogs handler
''' registered before the click that opens it. The shared helpers read private fields, flatten item
''' texts and check marks into strings, and bring a tab page forward before pressing a button on it.
''' Some tests start xdotool or openbox and wait with MainWindow.Pump, so they depend on an X
''' display.
''' </summary>
Public Class MainMenuTests
    ''' <summary>
    ''' Matches non-public instance members only. Every reflection lookup here uses it, so a public
    ''' member with the same name would not be found.
    ''' </summary>
    Private Const NonPublic As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    'WndProc（フォームやタスクトレイのアイコン）にメッセージを渡す
    Private Shared Sub Send(ByVal target As Object, ByVal nMsg As Integer, ByVal wParam As Integer, ByVal lParam As IntPtr)
        ' Finds the protected WndProc on the target's runtime type and calls it directly, so the
        ' message is handled at once and not queued. The Message always carries the main form's
        ' handle, even when the target is the tray icon. Errors from the handler come back wrapped
        ' in TargetInvocationException.
        target.GetType().GetMethod("WndProc", NonPublic).Invoke(target, {Message.Create(g_MainForm.Handle, nMsg, New IntPtr(wParam), lParam)})
    End Sub

    Private Shared Function Field(Of T)(ByVal w As MainWindow, ByVal strName As String) As T
        ' Reads a private field declared on frmMain from the window's form and casts it to T. A
        ' misspelled name makes GetField return Nothing, and the call then fails with
        ' NullReferenceException.
        Return CType(GetType(frmMain).GetField(strName, NonPublic).GetValue(w.Form), T)
    End Function

    Private Shared Function Texts(ByVal items As IEnumerable) As String()
        Dim ret As New List(Of String)
        For Each o As Object In items
            ' Takes the Text of a column header or a menu item, and otherwise casts to a toolbar
            ' button. An item of any other type fails that last cast. The result keeps the
            ' collection's order.
            ret.Add(If(TypeOf o Is ColumnHeader, CType(o, ColumnHeader).Text, If(TypeOf o Is MenuItem, CType(o, MenuItem).Text, CType(o, ToolBarButton).Text)))
        Next
        Return ret.ToArray()
    End Function

    'メニュー項目のチェック（"1" と "0"）
    Private Shared Function Checks(ByVal menu As MenuItem) As String
        ' Builds one character per direct child, "1" when checked. A menu of five items with the
        ' second and fifth checked gives "01001". Sub-menus are not walked, and an empty menu
        ' gives "".
        Dim s As String = ""
        For Each item As MenuItem In menu.MenuItems
            s &= If(item.Checked, "1", "0")
        Next
        Return s
    End Function

    'ボタンのあるタブを開いて押す（見えないボタンは押せない）
    Private Shared Sub Press(ByVal btn As Button)
        Dim c As Control = btn
        ' Climbs parents to the enclosing TabPage. The button must sit on one; otherwise c becomes
        ' Nothing and reading its Parent throws.
        Do Until TypeOf c Is TabPage
            c = c.Parent
        Loop
        ' Selecting the tab makes the button visible before it is clicked.
        CType(c.Parent, TabControl).SelectedTab = c
        btn.PerformClick()
    End Sub

    <Fact>
    Public Sub MenuHelp_SelectShowsDescriptionAndMenuCompleteClears()
        Using w As New MainWindow(New Dovecot())
            ' Raising Select makes the form write the item's help line into the first status
            ' panel.
            w.Form.mnuViewSetting.PerformSelect()
            Assert.Equal("オプション ダイアログを表示します", w.Form.StatusBar1.Panels(0).Text)
            w.Form.mnuPopupDeleteMail.PerformSelect()
            Assert.Equal("選択したメールを削除します", w.Form.StatusBar1.Panels(0).Text)
            ' Calls Form.OnMenuComplete directly, the path taken when a menu closes normally.
            GetType(Form).GetMethod("OnMenuComplete", NonPublic).Invoke(w.Form, {EventArgs.Empty})
            Assert.Equal("", w.Form.StatusBar1.Panels(0).Text)
            'Esc や外のクリックで閉じた時（Mono は Collapse だけ）と、上のメニューや区切りを選んだ時も消える
            w.Form.mnuViewSetting.PerformSelect()
            GetType(MainMenu).GetMethod("OnCollapse", NonPublic).Invoke(w.Form.MainMenu1, {EventArgs.Empty})
            Assert.Equal("", w.Form.StatusBar1.Panels(0).Text)
            For Each item As MenuItem In {w.Form.mnuFile, w.Form.mnuView3, w.Form.mnuPopup}
                ' Each pass first puts a description back, so an empty panel afterwards proves
                ' that selecting this item cleared it.
                w.Form.mnuViewSetting.PerformSelect()
                item.PerformSelect()
                Assert.Equal("", w.Form.StatusBar1.Panels(0).Text)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ViewMenu_TogglesBarsAndTopMostSavesThemAndEditsToolbar()
        Using w As New MainWindow(New Dovecot())
            ' Each click flips one view item. The asserts below show the bars and toolbar text
            ' ending off and TopMost ending on.
            w.Form.mnuViewToolbar.PerformClick()
            w.Form.mnuViewToolbarText.PerformClick()
            w.Form.mnuViewStatusbar.PerformClick()
            w.Form.mnuViewTopMost.PerformClick()
            ' Or does not short-circuit, so all three values are evaluated, and any one still true
            ' fails the test.
            Assert.False(w.Form.ToolBar1.Visible Or w.Form.mnuViewToolbar.Checked Or w.Form.mnuViewToolbarText.Checked)
            Assert.False(w.Form.StatusBar1.Visible Or w.Form.mnuViewStatusbar.Checked)
            Assert.True(w.Form.TopMost And w.Form.mnuViewTopMost.Checked)

            'ツールバーの編集：先頭のボタン（メールチェック）を外す
            Using d As New Dialogs(Dialogs.OnForm(Of frmDlgEditToolbarButton)(Sub(f)
                                                                                   ' Focusing the first row of the destination list
                                                                                   ' chooses the button that Remove takes out.
                                                                                   f.lvwDest.Items(0).Focused = True
                                                                                   f.btnRemove.PerformClick()
                                                                                   f.btnOK.PerformClick()
                                                                               End Sub))
                w.Form.mnuViewEditToolbar.PerformClick()
                Assert.True(d.Done)
            End Using
            Assert.Equal(12, w.Form.ToolBar1.Buttons.Count)
            ' The removed head button used image 1, the index the toolbar test clicks to start a
            ' mail check, so the new first button must not carry it.
            Assert.NotEqual(1, w.Form.ToolBar1.Buttons(0).ImageIndex)
            ' Every caption is empty because toolbar text was switched off above, so joining them
            ' gives "".
            Assert.Equal("", String.Join("", Texts(w.Form.ToolBar1.Buttons)))
            ' The window is disposed before app-settings.dat is read, so the checks see what is on
            ' disk after shutdown. The Using block disposes it again at its end.
            w.Dispose()
            Dim s As String = File.ReadAllText(Path.Combine(w.Work.Dir, "app-settings.dat"))
            For Each strLine As String In {"MainWindow_Toolbar_Visible=False", "MainWindow_Toolbar_Text_Visible=False", "MainWindow_Statusbar_Visible=False", "MainWindow_TopMost=True"}
                Assert.Contains(strLine, s)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub Columns_DialogChoosesColumnsAndSortMenusSortBothLists()
        ' The subjects b, a and c come in a different order from their days 2, 3 and 1, so sorting
        ' by subject and sorting by date give different lists.
        Using server As New Dovecot(MailCheckTests.Mail("b", nDay:=2), MailCheckTests.Mail("a", nDay:=3), MailCheckTests.Mail("c", nDay:=1)), w As New MainWindow(server)
            w.Run(w.Form.mnuCommandMailCheck)
            '件名と日付だけにして、日付を先頭へ
            Using d As New Dialogs(Dialogs.OnForm(Of frmDlgColumnVisibles)(Sub(f)
                                                                                For Each item As ListViewItem In f.ListView1.Items
                                                                                    ' Keeps only the subject and date rows checked and
                                                                                    ' selects the date row, so the Move Up presses below
                                                                                    ' move that row.
                                                                                    item.Checked = (item.Text = "件名" Or item.Text = "日付")
                                                                                    If item.Text = "日付" Then item.Selected = True
                                                                                Next
                                                                                ' Five Move Up presses carry the selected date row
                                                                                ' above the subject row; the column assert below
                                                                                ' shows date ending first.
                                                                                For i As Integer = 1 To 5
                                                                                    f.btnMoveUp.PerformClick()
                                                                                Next
                                                                                f.btnOK.PerformClick()
                                                                            End Sub))
                w.Run(w.Form.mnuViewColumnVisible)
            End Using
            Assert.Equal({"日付", "件名"}, Texts(w.Form.lvwMail.Columns))
            Assert.Equal({"日付", "件名"}, Texts(w.Form.lvwIgnore.Columns))
            Assert.Equal(3, w.Form.lvwMail.Items.Count)
            ' The sort menu lists the two directions, a separator, then one entry per visible
            ' column in column order.
            Assert.Equal({"昇順", "降順", "-", "日付", "件名"}, Texts(w.Form.mnuViewColumnSort.MenuItems))

            '件名で降順
            w.Form.mnuViewColumnSort.MenuItems(4).PerformClick()
            ' Entry 4 (subject) was chosen just above and now entry 1 (descending). The list reads
            ' c, b, a and the checks read "01001": descending and subject marked.
            w.Form.mnuViewColumnSort.MenuItems(1).PerformClick()
            Assert.Equal({"c", "b", "a"}, MainWindow.Column(w.Form.lvwMail, "SUBJECT"))
            Assert.Equal("01001", Checks(w.Form.mnuViewColumnSort))
            ' Both lists share one sorter object, so a sort choice applies to each of them.
            Assert.Same(w.Form.lvwMail.ListViewItemSorter, w.Form.lvwIgnore.ListViewItemSorter)

            '見出しのクリックで昇順に戻る
            GetType(ListView).GetMethod("OnColumnClick", NonPublic).Invoke(w.Form.lvwMail, {New ColumnClickEventArgs(1)})
            ' Header index 1 is the subject column in the new date, subject order. Clicking it
            ' sets ascending again, and the checks become "10001".
            Assert.Equal({"a", "b", "c"}, MainWindow.Column(w.Form.lvwMail, "SUBJECT"))
            Assert.Equal("10001", Checks(w.Form.mnuViewColumnSort))
        End Using
    End Sub

    <Fact>
    Public Sub Mailer_StartsChosenMailerAndOpensMailtoLinks()
        ' The server holds one mail, whose sender address the reply commands below pass to the
        ' mailer.
        Using fake As New FakePrograms, server As New Dovecot(MailCheckTests.Mail("hi", "hanako@example.com")), w As New MainWindow(server)
            Dim strMailer As String = fake.Add("mymailer")
            ' Calls(n) returns the recorded command lines. It is called with the running count
            ' after each launch, and the whole list is compared at the end.
            Dim Calls As Func(Of Integer, String()) = AddressOf fake.Calls
            w.Run(w.Form.mnuCommandMailCheck)
            '指定のメーラー（ファイルを選ぶダイアログ）
            Using d As New Dialogs(Dialogs.OnForm(Of Form)(Sub(f)
                                                               Dim combo As ComboBox = Nothing
                                                               Dim find As Action(Of Control) = Sub(c)
                                                                                                    For Each cc As Control In c.Controls
                                                                                                        ' Matches the exact ComboBox type in DropDown style,
                                                                                                        ' which is the editable name box. The search covers
                                                                                                        ' every nested control and keeps the last match. If
                                                                                                        ' none is found, combo stays Nothing and setting its
                                                                                                        ' Text throws.
                                                                                                        If cc.GetType() Is GetType(ComboBox) AndAlso CType(cc, ComboBox).DropDownStyle = ComboBoxStyle.DropDown Then combo = cc
                                                                                                        find(cc)
                                                                                                    Next
                                                                                                End Sub
                                                               find(f)
                                                               combo.Text = strMailer
                                                               ' AcceptButton is the dialog's confirming button, so
                                                               ' clicking it accepts the typed path.
                                                               CType(f.AcceptButton, Button).PerformClick()
                                                           End Sub))
                w.Form.mnuViewSelectMailerCustom.PerformClick()
                ' Pumps messages for up to 5000 ms, stopping early once the handler has finished.
                MainWindow.Pump(5000, Function() d.Done)
            End Using
            Environment.CurrentDirectory = w.Work.Dir
            Assert.Equal(strMailer, g_AppSettings.Mailer_CustomPath)
            Assert.True(w.Form.mnuViewSelectMailerCustom.Checked And Not w.Form.mnuViewSelectMailerStandard.Checked)
            Dim btn As ToolBarButton = w.Form.ToolBar1.Buttons(2)
            ' Button 2 shows the program's file name as its tooltip and keeps the full path in
            ' Tag.
            Assert.Equal({"mymailer", strMailer}, {btn.ToolTipText, CStr(btn.Tag)})

            '起動時に閉じる（最小化して隠すのはウィンドウマネージャーのある X でだけ見える）
            w.Form.mnuViewShellMailerAndClose.PerformClick()
            Assert.True(g_AppSettings.Mailer_ShellAndClose And w.Form.mnuViewShellMailerAndClose.Checked)
            w.Form.mnuViewShellMailer.PerformClick()
            ' The program name is followed by a trailing space when it is started with no
            ' argument.
            Assert.Equal({"mymailer "}, Calls(1))

            '標準のメーラーは mailto:、新規作成と返信も
            w.Form.mnuViewShellMailerAndClose.PerformClick()
            ' Choosing the standard mailer clears the custom path and stores "mailto:" in the
            ' button, which the final list shows opened through xdg-open.
            w.Form.mnuViewSelectMailerStandard.PerformClick()
            Assert.Equal("", g_AppSettings.Mailer_CustomPath)
            Assert.Equal("mailto:", CStr(w.Form.ToolBar1.Buttons(2).Tag))
            w.Form.mnuViewShellMailer.PerformClick()
            Calls(2)
            w.Form.mnuCommandNewMail.PerformClick()
            Calls(3)
            w.Form.lvwMail.Items(0).Selected = True
            ' With a mail selected, Reply adds the sender's address after mailto:, unlike New
            ' mail.
            w.Form.mnuCommandResponceMail.PerformClick()
            Calls(4)
            '一覧のポップアップ（右クリック）の新規作成と返信も同じ。Mono は隠したメニューの項目を見せない
            Assert.All(w.Form.lvwMail.ContextMenu.MenuItems.Cast(Of MenuItem), Sub(m) Assert.True(m.Visible))
            w.Form.mnuPopupNewMail.PerformClick()
            Calls(5)
            w.Form.mnuPopupResponceMail.PerformClick()
            ' Six launches in order: the custom mailer, then the standard mailer by the button,
            ' New, Reply, popup New and popup Reply. Only the two replies carry the address.
            Assert.Equal({"mymailer ", "xdg-open mailto:", "xdg-open mailto:", "xdg-open mailto:hanako@example.com", "xdg-open mailto:", "xdg-open mailto:hanako@example.com"}, Calls(6))
        End Using
    End Sub

    <Fact>
    Public Sub Tray_CloseBoxDoubleClickBalloonClickMenuCopiesAndSnap()
        ' The extra settings line turns on edge snapping, which the move checks at the end rely
        ' on.
        Using w As New MainWindow(New Dovecot(), "MainWindow_SnapOnScreenEdge=True")
            '閉じるボタン（Mono は SC_CLOSE の後に WM_CLOSE も送る）では終了しない
            Send(w.Form, &H112, &HF060, IntPtr.Zero)
            Send(w.Form, &H10, 0, IntPtr.Zero)
            MainWindow.Pump(500)
            Assert.False(w.Form.IsDisposed)
            'アイコンのダブルクリックとバルーンのクリックで表示
            For Each nMouse As Integer In {&H203, &H405}
                w.Form.Hide()
                ' Message 1125 carries the mouse event in lParam: &H203 for the icon double-click
                ' and &H405 for the balloon click.
                Send(w.NotifyIcon, 1125, 0, New IntPtr(nMouse))
                Assert.True(w.Form.Visible)
            Next

            'Windows のメニューで何も選ばれなかった時の 0 では何もしない
            Send(w.Form, &H112, 0, IntPtr.Zero)
            'メニューの複製は元の項目を呼ぶ（オプション）
            Using d As New Dialogs(Dialogs.OnForm(Of frmDlgSetting)(Sub(f) f.btnCancel.PerformClick()))
                ' Entry 11 (zero-based) of the private tray menu copy must open the Options
                ' dialog, which the handler cancels.
                Field(Of CIconMenuItem())(w, "mnuTaskTray2")(11).PerformClick()
                Assert.True(d.Done)
            End Using

            '画面の端に近づけて動かすと端にくっつく
            Dim rc As IntPtr = Marshal.AllocHGlobal(16)
            Dim v() As Integer = {5, 300, 405, 500}     '左、上、右、下
            For i As Integer = 0 To 3
                Marshal.WriteInt32(rc, i * 4, v(i))
            Next
            Send(w.Form, &H216, 0, rc)
            ' A left edge of 5 snaps, so the handler rewrites the rectangle in place and left
            ' becomes 0.
            Assert.Equal(0, Marshal.ReadInt32(rc, 0))
            Marshal.FreeHGlobal(rc)
            'Mono は WM_MOVING を送らないので、動いた後に同じ規則で
            w.Form.Location = New Point(2, 300)
            MainWindow.Pump(300)
            ' After the pump lets the move handler run, location (2, 300) snaps to (0, 300).
            Assert.Equal(New Point(0, 300), w.Form.Location)
        End Using
    End Sub

    <Fact>
    Public Sub TrayMenu_OpensAtThePointerAndReachesTheAccountItemNotWhileDisabled()
        ' Each server holds one mail, so the list shows which account was checked. The safety
        ' timer fires on a pool thread, first after 15000 ms and then every 15000 ms, so it posts
        ' the Hide call to the form's thread with BeginInvoke.
        Using a As New Dovecot(MailCheckTests.Mail("for a")), b As New Dovecot(MailCheckTests.Mail("for b")),
              w As New MainWindow(accounts:={a.Account("a"), b.Account("b")}),
              safety As New Threading.Timer(Sub(o) w.Form.BeginInvoke(New MethodInvoker(Sub() GetType(ContextMenu).GetMethod("Hide", NonPublic).Invoke(Field(Of ContextMenu)(w, "mnuNotifyIcon"), Nothing))), Nothing, 15000, 15000)
            '（safety：開いたまま残ったメニューは、テストを止めないように 15 秒ごとに閉じる）
            'モーダルのダイアログが窓を無効にしている間は開かない（Mono のメニューはクリックを受けず閉じない）
            w.Form.Enabled = False
            ' A menu that opened would hold the call until it closed, so a return within 5000 ms
            ' shows that it stayed shut.
            Dim t As Integer = Environment.TickCount
            Send(w.NotifyIcon, 1125, 0, New IntPtr(&H204))
            Assert.True(Environment.TickCount - t < 5000, "the menu opened over a disabled window")
            w.Form.Enabled = True

            'タスクトレイに隠れた時、右ボタンでポインタの位置に開き、X のクリックで 指定してメールチェック -> b を選ぶ
            w.Form.Hide()
            ' Parks the pointer at (100, 100) so the menu opens at a known place and the scripted
            ' moves below land on fixed screen points.
            Process.Start(New ProcessStartInfo("xdotool", "mousemove 100 100") With {.UseShellExecute = False}).WaitForExit()
            ' Started before Send, the script waits 1 s for the menu, steps the pointer through it
            ' to the submenu item and clicks.
            Using x As Process = Process.Start(New ProcessStartInfo("xdotool", "sleep 1 mousemove 120 164 sleep 0.5 mousemove 295 164 sleep 0.5 mousemove 295 181 sleep 0.5 click 1") With {.UseShellExecute = False})
                ' Disposing the Process object at End Using releases the handle; it neither waits
                ' for the script nor kills it.
                Send(w.NotifyIcon, 1125, 0, New IntPtr(&H204))
            End Using
            Assert.True(MainWindow.Pump(20000, Function() w.Form.lvwMail.Items.Count > 0), "no account was checked")
            Assert.Equal({"for b"}, MainWindow.Column(w.Form.lvwMail, "SUBJECT"))
        End Using
    End Sub

    <Fact>
    Public Sub Options_OkAppliesAndSavesAtOnceCancelKeepsTestButtonsGoToStandIns()
        ' A small PNG in the temp folder is the background image selected in the dialog.
        Dim strImage As String = Path.Combine(Path.GetTempPath(), "always2-bg.png")
        Using b As New Bitmap(8, 8)
            b.Save(strImage)
        End Using
        Directory.CreateDirectory(Path.Combine(Application.StartupPath, "Temp"))
        Using w As New MainWindow(New Dovecot())
            ' StandIn.Lines runs the action and returns the text logged meanwhile, which is then
            ' searched for the native calls the options caused.
            Dim log As String = StandIn.Lines(Sub()
                                                  Using d As New Dialogs(Dialogs.OnForm(Of frmDlgSetting)(Sub(f)
                                                                                                              ' Index 30 is saved as an interval of 1800, so each
                                                                                                              ' index step is 60 (30 × 60 = 1800).
                                                                                                              f.cbxMailCheck_IntervalMinutes.SelectedIndex = 30
                                                                                                              ' Font rows are edited through their Tag objects.
                                                                                                              ' Row 0 feeds the mail lists, row 1 the text box
                                                                                                              ' colour, and rows 2 and 3 the tab control and
                                                                                                              ' status bar, as the asserts below check.
                                                                                                              Dim fc As CAppSettings.FontAndColor = f.lvwFont.Items(0).Tag
                                                                                                              fc.Font.SetFont(fc.Font.FaceName, 14, 0)
                                                                                                              fc.BackColor = Color.Red
                                                                                                              CType(f.lvwFont.Items(1).Tag, CAppSettings.FontAndColor).TextColor = Color.Blue
                                                                                                              CType(f.lvwFont.Items(2).Tag, CAppSettings.FontAndColor).Font.Size = 13
                                                                                                              CType(f.lvwFont.Items(3).Tag, CAppSettings.FontAndColor).Font.Size = 12
                                                                                                              f.chkMainWnd_MailList_UseBackgroundImage.Checked = True
                                                                                                              ' The image path is read from the button's Tag, so
                                                                                                              ' setting Tag skips the file picker.
                                                                                                              f.btnMainWnd_MailList_BackgroundImage.Tag = strImage
                                                                                                              f.lvwIcon.Items(0).SubItems(1).Text = Application.StartupPath & "/Resource/ic_new.ico"
                                                                                                              '通知ウィンドウとサウンドのテスト
                                                                                                              f.chkNotifyWnd_AutoShow.CheckState = CheckState.Checked
                                                                                                              Press(f.btnNotifyWnd_Show)
                                                                                                              f.chkSound_AutoPlay.Checked = True
                                                                                                              f.lvwSound.Items(0).SubItems(1).Text = "/tmp/always2-test.wav"
                                                                                                              f.lvwSound.Items(0).Selected = True
                                                                                                              ' Plays the selected row's file, which shows up in
                                                                                                              ' the log as PlaySoundW with that name.
                                                                                                              Press(f.btnSound_Play)
                                                                                                              f.btnOK.PerformClick()
                                                                                                          End Sub))
                                                      w.Form.mnuViewSetting.PerformClick()
                                                      Assert.True(d.Done)
                                                  End Using
                                              End Sub)
            Assert.Contains("SetWindowPos", log)
            Assert.Contains("PlaySoundW name=""/tmp/always2-test.wav""", log)
            Assert.Contains("NIM_MODIFY", log)       'タスクトレイのアイコンを設定し直した
            Assert.Equal(14, w.Form.lvwMail.Font.Size)
            Assert.Equal(Color.Red.ToArgb(), w.Form.lvwIgnore.BackColor.ToArgb())
            Assert.Equal(Color.Blue.ToArgb(), w.Form.RichTextBox1.ForeColor.ToArgb())
            Assert.Equal({13.0!, 12.0!}, {w.Form.TabControl1.Font.Size, w.Form.StatusBar1.Font.Size})
            Assert.NotNull(w.Form.lvwMail.BackgroundImage)
            ' The interval menu has eighteen items, and only the eleventh is checked, which
            ' matches index 30.
            Assert.Equal("00000000001" & New String("0"c, 7), Checks(w.Form.mnuEasyOptionAutoMailCheckInterval))
            ' Read from the current directory straight after OK, without disposing, so the options
            ' are written when the dialog is accepted.
            Dim strSaved As String = File.ReadAllText("app-settings.dat")
            Assert.Contains("MailCheck_Interval=1800", strSaved)
            Assert.Contains("MainWindow_MailList_UseBackgroundImage=True", strSaved)

            '開き直すと変更が見え、キャンセルでは何も変わらない
            Dim nMinutes As Integer
            Using d As New Dialogs(Dialogs.OnForm(Of frmDlgSetting)(Sub(f)
                                                                        ' Captured before any change, so it shows the value
                                                                        ' the reopened dialog loaded.
                                                                        nMinutes = f.cbxMailCheck_IntervalMinutes.SelectedIndex
                                                                        f.cbxMailCheck_IntervalMinutes.SelectedIndex = 5
                                                                        f.chkMainWnd_MailList_UseBackgroundImage.Checked = False
                                                                        f.btnCancel.PerformClick()
                                                                    End Sub))
                w.Form.mnuViewSetting.PerformClick()
            End Using
            Assert.Equal(30, nMinutes)
            Assert.Equal(1800, g_AppSettings.MailCheck_Interval)
            Assert.NotNull(w.Form.lvwMail.BackgroundImage)
            ' The file is unchanged, so Cancel wrote nothing.
            Assert.Equal(strSaved, File.ReadAllText("app-settings.dat"))
        End Using
    End Sub

    <Fact>
    Public Sub NotifyTest_WholePictureAfterTheBorderAndTheEdgeChange()
        '枠を替えた窓が元の小さな大きさのままになるのはウィンドウマネージャーの下だけ
        Dim wm As Process = Process.Start(New ProcessStartInfo("openbox") With {.UseShellExecute = False})
        ' Gives the window manager a second to start before the window is created.
        Threading.Thread.Sleep(1000)
        Try
            Using w As New MainWindow(New Dovecot(), "NotifyWindow_BorderStyle=3")
                Dim size As Size, top, bottom As Point
                Using d As New Dialogs(Dialogs.OnForm(Of frmDlgSetting)(Sub(f)
                                                                            f.chkNotifyWnd_AutoShow.CheckState = CheckState.Checked
                                                                            f.chkNotifyWnd_BorderStyle.Checked = False
                                                                            f.cbxNotifyWnd_SnapScreen.SelectedIndex = 1
                                                                            ' A short wait lets the first notify window hide
                                                                            ' within the 4000 ms pump below, before it is shown
                                                                            ' at the other edge.
                                                                            f.txtNotifyWnd_ShowWaitTime.Text = "1"
                                                                            Press(f.btnNotifyWnd_Show)
                                                                            MainWindow.Pump(1500)
                                                                            size = g_FormNotify.Size
                                                                            top = g_FormNotify.PictureBox1.Location
                                                                            '上端で隠れた後の下端
                                                                            MainWindow.Pump(4000, Function() Not g_FormNotify.Visible)
                                                                            f.cbxNotifyWnd_SnapScreen.SelectedIndex = 3
                                                                            Press(f.btnNotifyWnd_Show)
                                                                            MainWindow.Pump(1500)
                                                                            bottom = g_FormNotify.PictureBox1.Location
                                                                            f.btnCancel.PerformClick()
                                                                        End Sub))
                    w.Form.mnuViewSetting.PerformClick()
                End Using
                ' The window keeps 136×128 and the picture stays at the origin at both edges, so
                ' nothing is offset by the removed border.
                Assert.Equal(New Size(136, 128), size)
                Assert.Equal({Point.Empty, Point.Empty}, {top, bottom})
            End Using
        Finally
            ' Runs in Finally, so the window manager is killed even when an assertion fails.
            wm.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub Toolbar_ButtonsReachTheMenuItems()
        Using server As New Dovecot(MailCheckTests.Mail("tb")), w As New MainWindow(server)
            ' Clicks every toolbar button whose image index is n by calling the protected
            ' OnButtonClick.
            Dim click As Action(Of Integer) = Sub(n)
                                                  For Each b As ToolBarButton In w.Form.ToolBar1.Buttons
                                                      If b.ImageIndex = n Then GetType(ToolBar).GetMethod("OnButtonClick", NonPublic).Invoke(w.Form.ToolBar1, {New ToolBarButtonClickEventArgs(b)})
                                                  Next
                                              End Sub
            ' The two handlers cancel the Options dialog and answer a message box with OK.
            ' Messages keeps the message texts in order.
            Using d As New Dialogs(Dialogs.OnForm(Of frmDlgSetting)(Sub(f) f.btnCancel.PerformClick()), Dialogs.Answer(DialogResult.OK))
                ' Image 7 opens Options, and image 8 shows the version message checked below.
                click(7)
                click(8)
                Assert.True(d.Done)
                Assert.StartsWith("Always2 version", d.Messages(0))
            End Using
            ' Image 1 starts a mail check, so the status line must report the server's single mail
            ' within 20000 ms.
            click(1)
            Assert.True(MainWindow.Pump(20000, Function() w.Form.StatusBar1.Panels(0).Text = "1件のメールがあります"))
        End Using
    End Sub
End Class
