' Runs the main window's event handlers and applies the user's settings to its menus, toolbar,
' status bar and mail lists. Timer1_Tick is the periodic driver: it starts automatic mail checks
' when the interval has passed, refreshes the status text and tray icon, and shows the new-mail
' popup. DoCommand and th_DoCommand share the busy flag m_bMailChecking and POP.AccessCommand.
' DoCommand sets a command and starts or resumes the worker thread. The worker runs that one
' command, resets the UI, clears the flag and suspends itself until the next command. Menu
' rebuilds detach the old items' handlers before creating new items, and window bounds are copied
' into g_AppSettings whenever the size changes.
Option Strict Off
Option Explicit On

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "メインウィンドウを閉じたり開いたりする"

    ''' <summary>
    ''' Minimizing hides the form instead of leaving it on the taskbar. Any other state is recorded
    ''' in m_BeforeWindowState, so that field always holds the last state that was not minimized.
    ''' </summary>
    Private Sub frmMain_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        Dim bFirstHide As Boolean

        ' While m_bShowing is set, size changes are ignored entirely, including the bound saving
        ' at the end.
        If m_bShowing Then Exit Sub

        If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then

            '隠す
            Me.Hide()
            ' m_bHiddenOnce marks the first hide in this run; only that hide may show the resident
            ' balloon.
            If m_bHiddenOnce = False Then
                m_bHiddenOnce = True
                bFirstHide = True
            End If

            '起動時にメインウィンドウを最小化するオプションが有効なら
            '次回起動時もメインウィンドウを最小化するよう設定変更する
            If g_AppSettings.Startup_Minimized = True Then
                CreateShortcutFile() 'アイコンファイルが削除されているならば再生成する
            End If

            '初回の隠しならバルーンヘルプを表示しておく
            If g_AppSettings.NotifyBalloon_FirstMessage And bFirstHide Then
                ' The setting is cleared before the balloon is shown, so the balloon appears at
                ' most once for as long as this setting keeps its value.
                g_AppSettings.NotifyBalloon_FirstMessage = False

                Dim strBalloonTitle As String
                Dim strBalloonSubText As String

                strBalloonTitle = "Always2 は常駐しています"
                strBalloonSubText = _
                    "メインウィンドウを表示する時はアイコンをダブルクリックして下さい。" + _
                    " Always2 を終了するには ファイル -> 終了 で終了します。"

                With NotifyIcon1
                    .BalloonIcon = Always2.CNotifyIcon.ENUM_NOTIFYICON_ICONS.NIIF_INFO
                    .BalloonTitle = strBalloonTitle
                    .BalloonSubText = strBalloonSubText

                    .ShowBalloon()
                End With

            End If
        Else
            m_BeforeWindowState = Me.WindowState
        End If

        ' Runs for every handled size change, but Save_WindowBounds only stores bounds in the
        ' Normal state, so minimized or maximized sizes never overwrite them.
        Save_WindowBounds()
    End Sub

    ''' <summary>
    ''' Every show or hide turns the new-mail indication off. On a hide the pending new-mail id is
    ''' also dropped, so Timer1_Tick neither flags the tray icon nor pops up for that mail.
    ''' </summary>
    Private Sub frmMain_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        ' フォームのVisibleプロパティが変わる時に呼び出される

        OnDisableNewMail()
        If Me.Visible = False Then
            m_Preserve_NewMail_MailID = Nothing
        End If

    End Sub

#End Region 'メインウィンドウを閉じたり開いたりする

#Region "リストビューでの動作に関するイベント"
    ''' <summary>
    ''' One handler serves both lists, because SetupMenuSelectEnabled reads whichever list the
    ''' selected tab shows.
    ''' </summary>
    Private Sub lvwCommon_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwMail.SelectedIndexChanged, lvwIgnore.SelectedIndexChanged
        SetupMenuSelectEnabled()
    End Sub
#End Region 'リストビューでの動作に関するイベント

#Region "各種ステータス表示"
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' The timer is stopped for the whole tick and restarted at the end, so the DoEvents call
        ' below cannot run a second tick inside this one.
        Timer1.Stop()

        'カウントダウンタイマー
        If g_AppSettings.MailCheck_Interval > 0 Then
            If g_AppSettings.MailCheck_Auto Then
                Dim nSecound As Integer
                ' Elapsed seconds since DoCommand last stored the tick count. For example, an
                ' offset of 10000 ms and a TickCount of 190000 ms give 180 s, which meets an
                ' interval of 180. CInt rounds, so 179.5 s also counts as 180.
                nSecound = CInt((System.Environment.TickCount - m_MailCheck_OffsetTime) / 1000.0!)
                If nSecound >= g_AppSettings.MailCheck_Interval Then

                    'スレッドが実行中でなければメールチェックを実行する
                    If m_Thread_POP.ThreadState <> System.Threading.ThreadState.Running Then
                        ' Marks the check as timer-started, so DoCommand keeps any pending
                        ' new-mail id instead of discarding it.
                        m_bMailCheckFromCallTimer = True
                        DoCommand(CPOPSocket.ENUM_ACCESS_COMMAND.CHECK)
                    End If

                End If
            End If
        End If

        ' The date and calendar line is written only while no check is running.
        If m_bMailChecking = False Then
            Dim buf As String
            Dim objQreki As Collection

            '日付と旧暦を表示
            buf = modString.MyFormatDateTime(Now, True, True, False)
            objQreki = modQreki.MyQreki(Now)

            modStatus.StatusSecondInfo("" & _
                buf & "　" & _
                objQreki("六曜") & "　" & _
                objQreki("十干十二支") & Chr(0))
        End If

        ' A minimize that was deferred is applied once. DoEvents first lets pending window
        ' messages finish, and the minimize then goes through frmMain_SizeChanged, which hides the
        ' form.
        If m_bMinimized Then
            m_bMinimized = False
            System.Windows.Forms.Application.DoEvents()
            Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        End If

        ' Runs on every tick, so column widths the user drags in lvwMail reach the settings
        ' without a separate resize handler.
        Setup_ListViewColumnToSetting()

        ' A pending tray click is consumed exactly once. The flag is cleared first, then the show
        ' command runs as if its menu item were clicked.
        If NotifyClicked Then
            NotifyClicked = False

            OnDisableNewMail()
            Me.mnuTasktrayShowAlways2.PerformClick()
            Me.Focus() 'これがないと最初の一行が入力されない
        End If

        ' The tray icon's alert state simply follows whether a new-mail id is still pending.
        If (m_Preserve_NewMail_MailID Is Nothing) = False Then
            NotifyIcon_Update(True, True)
        Else
            NotifyIcon_Update(False, False)
        End If

        'ポップアップ
        If m_bNewMailShowed = False And m_bMailChecking = False And (m_Preserve_NewMail_MailID Is Nothing = False) Then
            If m_Thread_POP.ThreadState <> System.Threading.ThreadState.Running Then

                m_bNewMailShowed = True

                OnNewMail()
            End If
        End If

        Timer1.Start()
    End Sub

    ''' <summary>
    ''' The tooltip is rebuilt on each hover from the current time. If the calendar calculation or a
    ''' key lookup in its collection throws, the tooltip is switched off instead of showing partial
    ''' text.
    ''' </summary>
    Private Sub StatusBar1_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles StatusBar1.MouseHover
        Dim objQreki As Collection
        Dim tips As String

        Try
            objQreki = modQreki.MyQreki(Now)
            tips = "" & _
                "日付: " & Now.ToLongDateString() & vbCrLf & _
                "旧暦: " & objQreki("旧暦") & vbCrLf & _
                "六曜: " & objQreki("六曜") & vbCrLf & _
                "十干十二支: " & objQreki("十干十二支")

            With ToolTip1
                .ShowAlways = True
                .SetToolTip(Me.StatusBar1, tips)
                .Active = True
            End With
        Catch
            ToolTip1.Active = False
        End Try
    End Sub

    Private Sub StatusBar1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles StatusBar1.MouseLeave
        ToolTip1.RemoveAll()
    End Sub

#End Region '各種ステータス表示

#Region "カラムヘッダのクリックで並べ替え"
    ''' <summary>
    ''' The clicked header text is turned into a sort key, and the order comes from
    ''' m_ColumnSorter.SwitchingSortMode. Setup_ListViewColumnSort also stores the key and order in
    ''' the settings, and the View menu's checks are refreshed afterwards to match.
    ''' </summary>
    Private Sub lvwCommon_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwMail.ColumnClick, lvwIgnore.ColumnClick

        Dim lvw As System.Windows.Forms.ListView
        lvw = CType(sender, System.Windows.Forms.ListView)

        Setup_ListViewColumnSort(lvw, modSaveSettings.ConvColumn_NameToKey(lvw.Columns.Item(e.Column).Text), _
            m_ColumnSorter.SwitchingSortMode())
        Setup_ColumnSortMenuChecked()

    End Sub
#End Region 'カラムヘッダのクリックで並べ替え

#Region "リモートコントローラ"
    Private Sub NotifyIcon_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseDown
        ' Only the right button opens the tray menu; other buttons do nothing here.
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            PopupMenu(Me.mnuNotifyIcon, Me.Handle)
        End If
    End Sub

#End Region 'リモートコントローラ

#Region "タブコントロールイベント"
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        ' Tab changes that happen while the form is still loading are ignored.
        If m_FormLoaded = False Then Exit Sub

        SetupMenuSelectEnabled()

        '現在フォーカスがあるコントロールで生成できるポップアップメニューを変更
        Select Case Me.TabControl1.SelectedIndex
            Case 0
                Me.lvwMail.Focus()
                ' The same MenuItem objects are regrouped under a new context menu for the list on
                ' the active tab. A menu item can sit in only one menu at a time, so the active
                ' list always owns them.
                Me.lvwMail.ContextMenu = New System.Windows.Forms.ContextMenu( _
                    New System.Windows.Forms.MenuItem() {Me.mnuPopupOpenMail, Me.mnuPopup1, Me.mnuPopupResponceMail, Me.mnuPopupNewMail, Me.mnuPopup2, Me.mnuPopupDeleteMail, Me.mnuPopup3, Me.mnuPopupMailProperty})
            Case 1
                Me.lvwIgnore.Focus()
                Me.lvwIgnore.ContextMenu = New System.Windows.Forms.ContextMenu( _
                    New System.Windows.Forms.MenuItem() {Me.mnuPopupOpenMail, Me.mnuPopup1, Me.mnuPopupResponceMail, Me.mnuPopupNewMail, Me.mnuPopup2, Me.mnuPopupDeleteMail, Me.mnuPopup3, Me.mnuPopupMailProperty})
            Case 2
                Me.RichTextBox1.Focus()
        End Select

    End Sub
#End Region

#Region "LED制御があるならタイマー処理"
    ''' <summary>
    ''' Each tick inverts the chosen keyboard LEDs, which makes them blink. Pattern 0 is NumLock, 1
    ''' CapsLock, 2 ScrollLock, 3 to 5 are pairs and 6 is all three; any other value toggles
    ''' nothing.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        If g_AppSettings.NotifyLED_Use = False Then Exit Sub

        Dim objKeyboard As CKeyboardEmulator
        With objKeyboard
            Select Case g_AppSettings.NotifyLED_Pattern
                Case 0 : .NumLock = Not .NumLock
                Case 1 : .CapsLock = Not .CapsLock
                Case 2 : .ScrollLock = Not .ScrollLock
                Case 3 : .NumLock = Not .NumLock : .CapsLock = Not .CapsLock
                Case 4 : .NumLock = Not .NumLock : .ScrollLock = Not .ScrollLock
                Case 5 : .CapsLock = Not .CapsLock : .ScrollLock = Not .ScrollLock
                Case 6 : .NumLock = Not .NumLock : .CapsLock = Not .CapsLock : .ScrollLock = Not .ScrollLock
            End Select
        End With
    End Sub
#End Region 'LED制御があるならタイマー処理

#Region "ツールバー"
    ''' <summary>
    ''' Buttons are told apart by ImageIndex, and each one forwards to a menu item's PerformClick,
    ''' so toolbar and menu share one code path. Unknown indexes are ignored.
    ''' </summary>
    Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        'ImageIndex でボタンを識別；手間いらず
        Select Case e.Button.ImageIndex
            Case TOOLBAR_BUTTONS.MAILCHECK  '"メール取集("
                mnuCommandMailCheck.PerformClick()
            Case TOOLBAR_BUTTONS.OPENMAIL  '"開く("
                mnuCommandOpenMail.PerformClick()
            Case TOOLBAR_BUTTONS.SAVEAS  '"名前を指定して保存..("
                mnuFileMailSaveAs.PerformClick()
            Case TOOLBAR_BUTTONS.DELETEMAIL  '"メールを削除("
                mnuCommandDeleteMail.PerformClick()
            Case TOOLBAR_BUTTONS.IGNOREMAIL  '"除外リスト("
                mnuViewIgnoreMailConditional.PerformClick()
            Case TOOLBAR_BUTTONS.MAILACCOUNT  '"アカウント設定("
                mnuViewAccount.PerformClick()
            Case TOOLBAR_BUTTONS.SETTING  '"設定("
                mnuViewSetting.PerformClick()
            Case TOOLBAR_BUTTONS.ABOUT  '"ヘルプ("
                mnuHelpAbout.PerformClick()
            Case TOOLBAR_BUTTONS.SHELLMAILER
                mnuViewShellMailer.PerformClick()
            Case Else
        End Select
    End Sub
#End Region 'ツールバー

#Region "ステータスバー関連"
    Sub StatusbarPanels_CreateSecondInfo()
        'パネルに余白を追加、第二パネル用
        Dim p As System.Windows.Forms.StatusBarPanel
        ' Failures are swallowed, so the status bar simply keeps its current panels.
        Try
            p = StatusBar1.Panels.Add("")
            p.AutoSize = StatusBarPanelAutoSize.Contents
            p.BorderStyle = StatusBarPanelBorderStyle.Sunken
        Catch
        End Try
    End Sub
    Sub StatusbarPanels_RemoveSecondInfo()
        Try
            ' Removes the panel at index 1. If there is no such panel, the exception is swallowed.
            StatusBar1.Panels.RemoveAt(1)
        Catch
        End Try
    End Sub
#End Region 'ステータスバー関連

#Region "アカウントメニューを再更新する"
    ''' <summary>
    ''' Keeps three parallel arrays in which index n is the same account in each. Account1 items go
    ''' in the command menu and Account2 items in the tray menu. Account3 items are also added to
    ''' the tray menu first, but Setup_ToolbarDropDownMenu then places them in the toolbar's
    ''' mail-check drop-down.
    ''' </summary>
    Sub RefreshAccountMenu()
        Dim nIndex As Integer
        Dim strAccountName As String  'ユーザー設定のアカウント名（実際のアドレスと異なる場合あり）

        'メニューが更新されたら、関連付けていたイベントを解除
        '関連付けを解除する操作 AddHandler に対する RemoveHandler

        If (m_Menus_Account1 Is Nothing) = False Then
            ' Handlers are detached from the old items before the arrays are replaced, so
            ' discarded items no longer call the account handlers.
            If m_Menus_Account1.Length > 0 Then
                For nIndex = 0 To m_Menus_Account1.Length - 1
                    RemoveHandler m_Menus_Account1(nIndex).Click, AddressOf mnuMenus_Account_Click
                    RemoveHandler m_Menus_Account1(nIndex).Select, AddressOf mnuMenus_Account_Select
                Next
            End If
        End If
        If (m_Menus_Account2 Is Nothing) = False Then
            If m_Menus_Account2.Length > 0 Then
                For nIndex = 0 To m_Menus_Account2.Length - 1
                    RemoveHandler m_Menus_Account2(nIndex).Click, AddressOf mnuMenus_Account_Click
                    RemoveHandler m_Menus_Account2(nIndex).Select, AddressOf mnuMenus_Account_Select
                Next
            End If
        End If
        If (m_Menus_Account3 Is Nothing) = False Then
            If m_Menus_Account3.Length > 0 Then
                For nIndex = 0 To m_Menus_Account3.Length - 1
                    RemoveHandler m_Menus_Account3(nIndex).Click, AddressOf mnuMenus_Account_Click
                    RemoveHandler m_Menus_Account3(nIndex).Select, AddressOf mnuMenus_Account_Select
                Next
            End If
        End If

        ' With zero accounts, ReDim to -1 gives empty arrays, and the loop below adds nothing.
        ReDim m_Menus_Account1(g_MailAccountManager.Count - 1)
        ReDim m_Menus_Account2(g_MailAccountManager.Count - 1)
        ReDim m_Menus_Account3(g_MailAccountManager.Count - 1)

        mnuCommandMailCheckAt.MenuItems.Clear()
        mnuTasktrayMailCheckAt.MenuItems.Clear()

        For nIndex = 0 To g_MailAccountManager.Count - 1
            strAccountName = g_MailAccountManager.Item(nIndex).Name

            'アカウントを選択すると、直接にチェックを実行する、なので２段目のメニューを作る必要はない筈
            m_Menus_Account1(nIndex) = Me.mnuCommandMailCheckAt.MenuItems.Add(strAccountName)
            m_Menus_Account2(nIndex) = Me.mnuTasktrayMailCheckAt.MenuItems.Add(strAccountName)
            m_Menus_Account3(nIndex) = Me.mnuTasktrayMailCheckAt.MenuItems.Add(strAccountName)

            'イベントを関連付け
            AddHandler m_Menus_Account1(nIndex).Click, AddressOf mnuMenus_Account_Click
            AddHandler m_Menus_Account1(nIndex).Select, AddressOf mnuMenus_Account_Select
            AddHandler m_Menus_Account2(nIndex).Click, AddressOf mnuMenus_Account_Click
            AddHandler m_Menus_Account2(nIndex).Select, AddressOf mnuMenus_Account_Select
            AddHandler m_Menus_Account3(nIndex).Click, AddressOf mnuMenus_Account_Click
            AddHandler m_Menus_Account3(nIndex).Select, AddressOf mnuMenus_Account_Select
        Next

        ' Must run after the arrays are refilled, because it builds the toolbar drop-down from
        ' m_Menus_Account3.
        Setup_ToolbarDropDownMenu()
    End Sub
#End Region 'アカウントメニューを再更新する

#Region "メインウィンドウの位置およびサイズを保持する"
    Sub Save_WindowBounds()
        ' When the condition below holds, the stored bounds are applied first and then read back.
        ' The stored values are therefore saved again in place of the invalid position, and
        ' m_bUnMove is cleared, so this happens at most once per setting of that flag.
        If WindowState = System.Windows.Forms.FormWindowState.Normal Then
            ' When Left or Top reads -32768 (Windows), or the window parked at the start is shown
            ' (Mono reads no such value), the stored bounds are reapplied instead of saving that position.
            If Me.Left = -32768 Or Me.Top = -32768 Or (m_bUnMove And Me.Visible) Then
                '隠しウィンドウに対する Left/Top の自動設定
                '値が不正である場合、一瞬だけ開き幅から計算して自動設定するように変更

                m_bUnMove = False

                With g_AppSettings.MainWindow_Bounds
                    Me.SetBounds(.Left, .Top, .Width, .Height)
                End With

            End If

            With g_AppSettings
                .MainWindow_Bounds.Left = Me.Left
                .MainWindow_Bounds.Top = Me.Top
                .MainWindow_Bounds.Width = Me.Width
                .MainWindow_Bounds.Height = Me.Height
            End With
        End If
    End Sub

    Sub defdir()
        ' Sets the current directory to the executable's folder, so relative paths resolve there.
        System.Environment.CurrentDirectory = System.Windows.Forms.Application.StartupPath
    End Sub

    Sub Setup_ListViewColumnToSetting()
        Dim nColumn As Integer  'カラムインデックス
        Dim nO As Integer       '設定配列index
        Dim lvw As System.Windows.Forms.ListView

        lvw = Me.lvwMail

        ' ReDim makes a fresh array, so every entry starts with default values. Only the SIZE
        ' column is set to right alignment; the rest keep the default Left. Only lvwMail's columns
        ' are read.
        ReDim g_AppSettings.MainWindow_Column_Visibles(lvw.Columns.Count - 1)
        For nColumn = 0 To lvw.Columns.Count - 1
            With g_AppSettings
                nO = nColumn
                .MainWindow_Column_Visibles(nO).Name = lvw.Columns(nColumn).Text
                .MainWindow_Column_Visibles(nO).Width = lvw.Columns(nColumn).Width
                If modSaveSettings.ConvColumn_NameToKey(lvw.Columns(nColumn).Text) = "SIZE" Then
                    .MainWindow_Column_Visibles(nO).Align = HorizontalAlignment.Right
                End If
            End With
        Next nColumn
    End Sub

    ''' <summary>
    ''' Enables commands from the selection in the list on the active tab. For example, tab 0 with
    ''' two rows selected enables open, delete and save-as, but disables properties and reply. Tab 2
    ''' disables all of them.
    ''' </summary>
    Sub SetupMenuSelectEnabled()
        Dim bValue As Boolean
        Dim bIsOverTwo As Boolean
        Dim nIndex As Integer
        Dim btn As System.Windows.Forms.ToolBarButton

        '選択状態の更新
        If Me.TabControl1.SelectedIndex = 0 Then
            bValue = (Me.lvwMail.SelectedItems.Count > 0)
            bIsOverTwo = (Me.lvwMail.SelectedItems.Count > 1)
        ElseIf Me.TabControl1.SelectedIndex = 1 Then
            bValue = (Me.lvwIgnore.SelectedItems.Count > 0)
            bIsOverTwo = (Me.lvwIgnore.SelectedItems.Count > 1)
        Else
            bValue = False
            bIsOverTwo = False
        End If

        Me.mnuCommandOpenMail.Enabled = bValue
        Me.mnuCommandDeleteMail.Enabled = bValue
        Me.tbbOpen.Enabled = bValue
        Me.tbbDelete.Enabled = bValue

        'メール情報表示、返信は同時には不可能；
        '選択は一つのときのみ操作可能に変更
        Me.mnuCommandMailProperty.Enabled = bValue And Not bIsOverTwo

        Me.mnuPopupOpenMail.Enabled = bValue
        Me.mnuPopupDeleteMail.Enabled = bValue
        Me.mnuPopupMailProperty.Enabled = bValue And Not bIsOverTwo
        Me.mnuPopupResponceMail.Enabled = bValue And Not bIsOverTwo
        Me.mnuCommandResponceMail.Enabled = bValue And Not bIsOverTwo

        Me.mnuFileMailSaveAs.Enabled = bValue
        Me.tbbSaveAs.Enabled = bValue

        ' Toolbar buttons are also matched by ImageIndex, so any button using these images follows
        ' the selection, not only the tbb fields set above.
        For nIndex = 0 To Me.ToolBar1.Buttons.Count - 1
            btn = Me.ToolBar1.Buttons(nIndex)
            Select Case btn.ImageIndex
                Case TOOLBAR_BUTTONS.OPENMAIL, TOOLBAR_BUTTONS.SAVEAS, TOOLBAR_BUTTONS.DELETEMAIL
                    btn.Enabled = bValue
            End Select
        Next
    End Sub
#End Region 'メインウィンドウの位置およびサイズを保持する

#Region "最前面表示"
    ''' <summary>
    ''' Keeps the setting, the menu check and the form's TopMost flag in step.
    ''' </summary>
    Sub Setup_TopMost(ByVal b As Boolean)
        g_AppSettings.MainWindow_TopMost = b
        Me.mnuViewTopMost.Checked = b
        Me.TopMost = b
    End Sub
#End Region '最前面表示

#Region "すべての設定を更新する"
    Sub DoSetting()
        ' Hiding first raises frmMain_VisibleChanged, which drops any pending new-mail id.
        Me.Visible = False
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal

        ' The stored bounds are applied only when saving bounds is enabled; otherwise the form
        ' keeps its current size and place.
        If g_AppSettings.MainWindow_SaveBounds Then
            With g_AppSettings.MainWindow_Bounds
                Me.SetBounds(.Left, .Top, .Width, .Height)
            End With
        End If

        Me.Update()

    End Sub


    Sub Setup_Log()
        With RichTextBox1
            ' Fonts are built from the stored descriptions, and colours are stored as ARGB
            ' integers.
            .Font = g_AppSettings.MainWindow_Log_Font.CreateFont()
            .ForeColor = System.Drawing.Color.FromArgb(g_AppSettings.MainWindow_Log_Text_Color)
            .BackColor = System.Drawing.Color.FromArgb(g_AppSettings.MainWindow_Log_Back_Color)
        End With
    End Sub

    '一覧の書式設定を更新
    Sub Setup_ListView()
        With Me.lvwMail
            .Font = g_AppSettings.MainWindow_MailList_Font.CreateFont()
            .ForeColor = System.Drawing.Color.FromArgb(g_AppSettings.MainWindow_MailList_Text_Color)
            .BackColor = System.Drawing.Color.FromArgb(g_AppSettings.MainWindow_MailList_Back_Color)
        End With

        With Me.lvwIgnore
            .Font = g_AppSettings.MainWindow_MailList_Font.CreateFont()
            .ForeColor = System.Drawing.Color.FromArgb(g_AppSettings.MainWindow_MailList_Text_Color)
            .BackColor = System.Drawing.Color.FromArgb(g_AppSettings.MainWindow_MailList_Back_Color)
        End With
    End Sub

    'タブの書式設定を更新
    Sub Setup_Tab()
        Me.TabControl1.Font = g_AppSettings.MainWindow_Tab_Font.CreateFont()
    End Sub

    'ステータスバーの書式設定を更新
    Sub Setup_Statusbar()
        Me.StatusBar1.Font = g_AppSettings.MainWindow_Statusbar_Font.CreateFont()
    End Sub

    'ソートキー設定用コンテキストメニュー設定処理
    Sub Setup_ColumnSortKeyMenu()
        Dim nIndex As Integer

        ' The bound comes from the old menu array, so every old item is removed even when fewer
        ' columns are shown now.
        For nIndex = 0 To If(m_Menus_ColumnSortKeys Is Nothing, -1, UBound(m_Menus_ColumnSortKeys))
            ' Each old item is handled in its own Try, so one failure does not stop the rest from
            ' being detached and disposed.
            Try
                RemoveHandler m_Menus_ColumnSortKeys(nIndex).Click, AddressOf mnuMenus_ColumnSortKey_Click
                RemoveHandler m_Menus_ColumnSortKeys(nIndex).Select, AddressOf mnuMenus_ColumnSortKey_Select
                m_Menus_ColumnSortKeys(nIndex).Dispose()
            Catch
            End Try
        Next

        ' One sort-key item is created per column in MainWindow_Column_Visibles, in the same
        ' order. An empty column list leaves the submenu without items.
        ReDim m_Menus_ColumnSortKeys(g_AppSettings.MainWindow_Column_Visibles.Length - 1)
        For nIndex = 0 To g_AppSettings.MainWindow_Column_Visibles.Length - 1
            m_Menus_ColumnSortKeys(nIndex) = Me.mnuViewColumnSort.MenuItems.Add("")
            m_Menus_ColumnSortKeys(nIndex).Text = g_AppSettings.MainWindow_Column_Visibles(nIndex).Name

            AddHandler m_Menus_ColumnSortKeys(nIndex).Click, AddressOf mnuMenus_ColumnSortKey_Click
            AddHandler m_Menus_ColumnSortKeys(nIndex).Select, AddressOf mnuMenus_ColumnSortKey_Select
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the columns from the settings in stored order, so column order, widths and
    ''' alignment follow MainWindow_Column_Visibles exactly.
    ''' </summary>
    Sub Setup_ListViewColumn(ByVal lvw As System.Windows.Forms.ListView)
        Dim nIndex As Integer
        Dim c As CAppSettings.COLUMN_HEADER

        lvw.Columns.Clear()

        For nIndex = 0 To g_AppSettings.MainWindow_Column_Visibles.Length - 1
            With g_AppSettings
                c = .MainWindow_Column_Visibles(nIndex)
                lvw.Columns.Add(c.Name, c.Width, c.Align)
            End With
        Next

    End Sub

    Sub Setup_ListViewColumnSort(ByVal lvw As System.Windows.Forms.ListView, ByVal strSortKey As String, _
            ByVal nSortOrder As System.Windows.Forms.SortOrder)

        Dim nColumn As Integer

        Try
            nColumn = ConvColumn_KeyToColumnIndex(lvw, strSortKey)
            ' An unknown key leaves the sorter and the stored sort settings untouched.
            If nColumn < 0 Then Exit Sub

            m_ColumnSorter.ColumnIndex = nColumn

            ' Received dates compare as date-times and sizes as integers, so for example 9 sorts
            ' before 10. Every other key compares as text.
            Select Case strSortKey
                Case "RECEIVED_DATE"
                    m_ColumnSorter.CompareMode = CListViewColumnSorter.ENUM_COMPARE_MODE.DateTime
                Case "SIZE"
                    m_ColumnSorter.CompareMode = CListViewColumnSorter.ENUM_COMPARE_MODE.Integer
                Case Else
                    m_ColumnSorter.CompareMode = CListViewColumnSorter.ENUM_COMPARE_MODE.String
            End Select

            m_ColumnSorter.SortMode = nSortOrder

            g_AppSettings.MainWindow_Column_Sort_Order = nSortOrder
            g_AppSettings.MainWindow_Column_Sort_Key = strSortKey

            ' Clearing the sorter first makes the assignment below take effect even when the same
            ' sorter object is already set, so the list is sorted again.
            lvw.ListViewItemSorter = Nothing
            lvw.ListViewItemSorter = m_ColumnSorter
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first column whose header text maps to the key. If no header matches, it returns
    ''' -1.
    ''' </summary>
    Function ConvColumn_KeyToColumnIndex(ByVal lvw As System.Windows.Forms.ListView, ByVal strKey As String) As Integer
        Dim nColumn As Integer

        For nColumn = 0 To lvw.Columns.Count - 1
            If ConvColumn_NameToKey(lvw.Columns(nColumn).Text) = strKey Then
                Return nColumn
            End If
        Next nColumn

        Return -1
    End Function

    Sub Setup_ToolbarDropDownMenu()
        Dim btn As System.Windows.Forms.ToolBarButton

        For Each btn In Me.ToolBar1.Buttons
            If btn.ImageIndex = TOOLBAR_BUTTONS.MAILCHECK Then
                ' The mail-check button gets the per-account menu built by RefreshAccountMenu, so
                ' this must run after that rebuild.
                btn.DropDownMenu = _
                    New System.Windows.Forms.ContextMenu(m_Menus_Account3)
            ElseIf Not btn.DropDownMenu Is Nothing Then
                ' Mono refuses Nothing here, so an empty menu takes the old one's place.
                btn.DropDownMenu = New System.Windows.Forms.ContextMenu
            End If
        Next
    End Sub

    Sub Setup_Toolbar(ByVal b As Boolean)
        Me.mnuViewToolbar.Checked = b
        Me.ToolBar1.Visible = b
        g_AppSettings.MainWindow_Toolbar_Visible = b

        Setup_ToolbarDropDownMenu()
    End Sub

    Sub Setup_Toolbar_Text(ByVal b As Boolean)
        Dim nButton As Integer

        Me.mnuViewToolbarText.Checked = b

        ' With labels on, each button that has a tooltip shows the tooltip as its label; the shell
        ' mailer button gets a short fixed label instead. The taller buttons and bar make room for
        ' the text, and labels-off returns to 30x30 buttons on a 40-pixel bar.
        If b Then
            For nButton = 0 To Me.ToolBar1.Buttons.Count - 1
                If Me.ToolBar1.Buttons(nButton).ToolTipText <> "" Then
                    If Me.ToolBar1.Buttons(nButton).ImageIndex = TOOLBAR_BUTTONS.SHELLMAILER Then
                        Me.ToolBar1.Buttons(nButton).Text = "メーラー"
                    Else
                        Me.ToolBar1.Buttons(nButton).Text = Me.ToolBar1.Buttons(nButton).ToolTipText
                    End If
                End If
            Next

            Me.ToolBar1.ButtonSize = New System.Drawing.Size(40, 40)
            Me.ToolBar1.Height = 60
        Else
            For nButton = 0 To Me.ToolBar1.Buttons.Count - 1
                Me.ToolBar1.Buttons(nButton).Text = Nothing
            Next

            Me.ToolBar1.ButtonSize = New System.Drawing.Size(30, 30)
            Me.ToolBar1.Height = 40
        End If

        ' The account menus and the toolbar drop-down are rebuilt after the resize.
        ' RefreshAccountMenu already calls Setup_ToolbarDropDownMenu, so the last line runs it a
        ' second time.
        RefreshAccountMenu()

        g_AppSettings.MainWindow_Toolbar_Text_Visible = b

        Setup_ToolbarDropDownMenu()
    End Sub

    Sub Setup_Statusbar(ByVal b As Boolean)
        Me.mnuViewStatusbar.Checked = b
        Me.StatusBar1.Visible = b
        g_AppSettings.MainWindow_Statusbar_Visible = b
    End Sub

    Sub Setup_ListViewBackgroundImage()
        Dim strFile As String
        Dim g As Graphics, b As Image

        ' When the background option is off, the path is empty, reading fails and the catch below
        ' takes over.
        strFile = If(g_AppSettings.MainWindow_MailList_UseBackgroundImage, g_AppSettings.MainWindow_MailList_BackgroundImage, "")

        '順番は　①　画像　②　カラー

        'テンポラリディレクトリに背景を作成

        Dim strTemp As String
        strTemp = Application.StartupPath + "\Temp\_MailListBackground.jpg"

        Try
            ' The image is drawn first, then the list background colour is laid over it with
            ' MainWindow_MailList_Back_Alpha.
            'Mono の GDI+ はファイル名で開くと失敗することがあるので、読んだバイトから作る
            b = New Bitmap(Image.FromStream(New System.IO.MemoryStream(System.IO.File.ReadAllBytes(strFile))))
            g = Graphics.FromImage(b)

            '余白を考慮してカレントカラーを描画
            g.FillRectangle(New SolidBrush(Color.FromArgb(g_AppSettings.MainWindow_MailList_Back_Alpha, _
                Color.FromArgb(g_AppSettings.MainWindow_MailList_Back_Color))), _
                0, 0, b.Width, b.Height)

            'Mono の GDI+ は \ の入ったパスに保存できないので、ストリームに保存する
            Using fs As New System.IO.FileStream(strTemp, System.IO.FileMode.Create)
                b.Save(fs, System.Drawing.Imaging.ImageFormat.Jpeg)
            End Using
            g.Dispose()
            b.Dispose()
        Catch
            ' Any failure, including a missing Temp folder or an unreadable image, passes an empty
            ' path to SetBackgroundImage instead of the temp file.
            strTemp = ""
        End Try

        CListViewBackgroundImage.SetBackgroundImage(Me.lvwMail, strTemp)
    End Sub

#End Region 'すべての設定を更新する

#Region "メールチェックあるいはメールを開く"
    ''' <summary>
    ''' Runs a check directly on the calling thread instead of through DoCommand. th_DoCommand uses
    ''' it to refresh the list after a delete.
    ''' </summary>
    Sub _MailCheck()
        POP.AccessCommand = CPOPSocket.ENUM_ACCESS_COMMAND.CHECK
        m_MailCheck_AtID = "" 'モードを指定しない

        MailCheck()
    End Sub

    ''' <summary>
    ''' The countdown restarts even when a check is already running and the call returns early.
    ''' Calls not made by the timer discard the pending new-mail id.
    ''' </summary>
    Sub DoCommand(ByVal nCommand As CPOPSocket.ENUM_ACCESS_COMMAND, Optional ByVal strMailCheckAtID As String = "")
        'タイマをリセット
        m_MailCheck_OffsetTime = System.Environment.TickCount

        '新着チェックが有効であれば無効にする
        OnDisableNewMail()
        If Not m_bMailCheckFromCallTimer Then
            m_Preserve_NewMail_MailID = Nothing
        End If

        '実行中なら何もしない
        If m_bMailChecking Then Exit Sub

        '解釈
        m_bMailChecking = True
        POP.NewMailCount = 0
        POP.AccessCommand = nCommand
        m_MailCheck_AtID = strMailCheckAtID

        '初回（設定の保存とか読込にて）の場合は
        '実行する処理をカスタムして直ぐに保留状態にする。
        If m_Thread_POP.ThreadState = Threading.ThreadState.Unstarted Then
            m_Thread_POP.Start()
        Else
            ' The worker clears m_bMailChecking just before it suspends itself, so a new command
            ' can arrive in that gap. Waiting for the Suspended bit keeps Resume from being called
            ' on a thread that is not yet suspended.
            Do While (m_Thread_POP.ThreadState And Threading.ThreadState.Suspended) = 0
                Threading.Thread.Sleep(1)
            Loop
            m_Thread_POP.Resume()
        End If
    End Sub

    ''' <summary>
    ''' Body of the worker thread. Each pass runs one command, resets the progress bar and status
    ''' panels, clears the busy flag and suspends; DoCommand's Resume starts the next pass. The loop
    ''' repeats for as long as the thread is not a background thread.
    ''' </summary>
    Private Sub th_DoCommand()
        Dim bResult As Boolean
        Dim bRefresh As Boolean

        'フォームロード時点で一旦 Suspend しておく（初回）
        'あらかじめホスト時点での操作（操作とはコマンド、オプション）が定められている場合は処理を行うが、
        'そうでない場合は次へ
        Do
            ' A refresh is asked for only by the delete of this pass.
            bRefresh = False
            Select Case POP.AccessCommand
                Case CPOPSocket.ENUM_ACCESS_COMMAND.CHECK
                    bResult = MailCheck()
                Case CPOPSocket.ENUM_ACCESS_COMMAND.OPEN
                    bResult = MailPreview()
                Case CPOPSocket.ENUM_ACCESS_COMMAND.DELETE
                    bRefresh = False
                    bResult = MailDelete(bRefresh)
            End Select

            ' Only a delete can set bRefresh. g_DeleteAfterMailCheck is set for the length of the
            ' follow-up check, and bResult still reports the delete.
            If bRefresh Then
                POP.g_DeleteAfterMailCheck = True
                _MailCheck()
                POP.g_DeleteAfterMailCheck = False
            End If

            ' The status text is written only on success. For example, three items in lvwMail give
            ' "3件のメールがあります".
            If bResult Then
                Dim s As String
                If lvwMail.Items.Count = 0 Then
                    s = "メールはありません"
                Else
                    s = lvwMail.Items.Count & "件のメールがあります"
                End If
                StatusInfo(s)
                NotifyIcon_Tooltip(s)
            End If

            '連続実行をモードに設定してあっても、実行モードのまま保持しておくのであり、
            '内部処理には委譲していない

            POP.AccessCommand = CPOPSocket.ENUM_ACCESS_COMMAND.NONE
            ' Resets the progress bar and status panels after every pass, whether or not the
            ' command succeeded.
            Me.ProgressBar1.Value = 0
            Me.ProgressBar1.Visible = False
            StatusbarPanels_RemoveSecondInfo()
            StatusbarPanels_CreateSecondInfo()


            'ログファイルの内容を出力する（これを入れないとメモリを食う）
            If RichTextBox1.TextLength > 65536 Then
                FileWrite_Logger()
            End If

            ' Cleared after every pass, so only the check that the timer started is treated as
            ' timer-started.
            m_bMailCheckFromCallTimer = False

            ' Cleared only now, so a new command from DoCommand is not reset above; DoCommand waits
            ' until the thread has parked before it resumes it.
            m_bMailChecking = False

            m_Thread_POP.Suspend()
        Loop While m_Thread_POP.IsBackground = False
    End Sub

#End Region 'メールチェックあるいはメールを開く
End Class
