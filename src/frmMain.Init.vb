' Builds and tears down the main window. The Load handler first checks the manifest and the
' licence, then calls InitAlways, which calls InitMenus to create every menu item before anything
' refers to one. InitAlways then loads accounts, settings and ignore rules, and wires the sort,
' interval and tray menus, status bar, list views, tray icon, notify form, timer and POP worker
' thread, reading g_AppSettings only after LoadSetting has filled it. Fields and globals such as
' g_MailAccountManager and g_AppSettings are set here and shared with the rest of the form. The
' Closed handler saves state and releases resources unless m_bNoSaveSetting was set by a failed
' start, and the Move handler stores window bounds unless m_bUnMove is set.
Option Strict Off
Option Explicit On 

Imports System.IO
Imports System.Windows.Forms.VisualStyles
Imports System.Xml.XPath
Imports System.Threading
Imports Microsoft.VisualBasic.Compatibility
Imports System.Net.Sockets
Imports System.Threading.Thread
Imports System.Resources
Imports nsShellLink
Imports nsMail

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Creates each menu item as a form field and attaches the File, View, Command, Easy settings,
	''' Help, tray and popup menus to MainMenu1 in that order. The tray and popup top-level menus
	''' are hidden so that they only hold items that InitAlways later reuses or copies.
	''' </summary>
	Public Sub InitMenus()
		'ファイル メニュー
		mnuFile = New System.Windows.Forms.MenuItem("ファイル(&F)")
		' The ImageList indices chosen here are repeated for the popup and tray copies built
		' later, so changing an icon means changing each copy too.
		mnuFileMailSaveAs = New CIconMenuItem("名前を付けて保存(&A)...", "メールに名前を付けて保存します", ImageList1.Images(3))
		mnuFile1 = New CIconMenuItem("--")
		mnuCommandResponceMail = New CIconMenuItem("メーラーで返信(&R)...", "メーラーのメールの新規作成を表示します")
		mnuCommandNewMail = New CIconMenuItem("メーラーで新規作成(&N)...", "メーラーのメールの新規作成を表示します")
		mnuFile2 = New CIconMenuItem("--")
		mnuFileExit = New CIconMenuItem("終了(&X)", "アプリケーションを終了します", ImageList3.Images(2))
		With mnuFile.MenuItems
			.Add(mnuFileMailSaveAs)
			.Add(mnuFile1)
			.Add(mnuCommandResponceMail)
			.Add(mnuCommandNewMail)
			.Add(mnuFile2)
			.Add(mnuFileExit)
		End With
		mnuFileMailSaveAs.Shortcut = Shortcut.CtrlS
		mnuCommandResponceMail.Shortcut = Shortcut.CtrlR
		mnuCommandNewMail.Shortcut = Shortcut.CtrlN

		'ファイル メニューの追加
		MainMenu1.MenuItems.Add(mnuFile)


		'表示 メニュー
		mnuView = New System.Windows.Forms.MenuItem("表示(&V)")
		mnuViewToolbar = New CIconMenuItem("ツールバー(&T)", "ツールバーを表示/非表示にします")
		mnuViewToolbarText = New CIconMenuItem("ツールバーにボタン名(&B)", "ツールバーのボタンにテキストを表示/非表示にします")
		mnuViewStatusbar = New CIconMenuItem("ステータスバー(&S)", "ステータスバーを表示/非表示にします")
		mnuView1 = New CIconMenuItem("--")
		mnuViewEditToolbar = New CIconMenuItem("ツールバーの編集(&E)...", "ツールバーのボタンを編集します")
		mnuView2 = New CIconMenuItem("--")
		mnuViewShellMailer = New CIconMenuItem("メーラーの起動(&M)", "メーラーを起動します")
		mnuViewSelectMailer = New CIconMenuItem("起動するメーラーの選択(&L)", "")
		mnuViewSelectMailerStandard = New CIconMenuItem("標準のメーラー(&S)", "標準のメーラーを起動するようにします")
		mnuViewSelectMailerCustom = New CIconMenuItem("指定のメーラー(&C)...", "指定したメーラーを起動するようにします")
		mnuViewShellMailerAndClose = New CIconMenuItem("メーラーの起動時に閉じる(&H)", "メーラーが起動したらウィンドウを閉じる/閉じないにします")
		mnuView3 = New CIconMenuItem("--")
		mnuViewTopMost = New CIconMenuItem("常に手前(&M)", "メインウィンドウを常に手前に表示します")
		mnuView4 = New CIconMenuItem("--")
		mnuViewColumnSort = New CIconMenuItem("アイテムのソート(&S)", "", ImageList3.Images(0))
		mnuViewColumnVisible = New CIconMenuItem("表示項目の設定(&C)...", "表示項目の表示/非表示を設定するダイアログを表示します")
		mnuView5 = New CIconMenuItem("--")
		mnuViewIgnoreMailConditional = New CIconMenuItem("無視メール(&G)...", "無視メール ダイアログを表示します", ImageList1.Images(5))
		mnuViewAccount = New CIconMenuItem("アカウント(&A)...", "メールアカウント ダイアログを表示します", ImageList1.Images(6))
		mnuViewSetting = New CIconMenuItem("オプション(&O)...", "オプション ダイアログを表示します", ImageList1.Images(7))
		With mnuView.MenuItems
			.Add(mnuViewToolbar)
			.Add(mnuViewToolbarText)
			.Add(mnuViewStatusbar)
			.Add(mnuView1)
			.Add(mnuViewEditToolbar)
			.Add(mnuView2)
			.Add(mnuViewShellMailer)
			.Add(mnuViewSelectMailer)
			' The two mailer choices form a submenu of mnuViewSelectMailer rather than items of
			' the View menu; InitAlways checks one of them according to Mailer_CustomPath.
			mnuViewSelectMailer.MenuItems.Add(mnuViewSelectMailerStandard)
			mnuViewSelectMailer.MenuItems.Add(mnuViewSelectMailerCustom)
			.Add(mnuViewShellMailerAndClose)
			.Add(mnuView3)
			.Add(mnuViewTopMost)
			.Add(mnuView4)
			.Add(mnuViewColumnSort)
			.Add(mnuViewColumnVisible)
			.Add(mnuView5)
			.Add(mnuViewIgnoreMailConditional)
			.Add(mnuViewAccount)
			.Add(mnuViewSetting)
		End With
		mnuViewIgnoreMailConditional.Shortcut = Shortcut.CtrlG
		mnuViewSetting.Shortcut = Shortcut.CtrlO
		mnuViewAccount.Shortcut = Shortcut.CtrlA
		mnuViewShellMailer.Shortcut = Shortcut.CtrlL
		'表示 メニューの追加
		MainMenu1.MenuItems.Add(mnuView)

		'コマンド メニュー
		mnuCommand = New System.Windows.Forms.MenuItem("コマンド(&C)")
		mnuCommandMailCheck = New CIconMenuItem("メールチェック(&M)", "すべてのメールアカウントをメールチェックします", ImageList1.Images(1))
		mnuCommandMailCheckAt = New CIconMenuItem("指定してメールチェック(&T)", "指定したメールアカウントをメールチェックします")
		mnuCommand1 = New CIconMenuItem("--")
		mnuCommandOpenMail = New CIconMenuItem("メールを開く(&O)...", "選択したメールを開きます", ImageList1.Images(2))
		mnuCommand2 = New CIconMenuItem("--")
		mnuCommandDeleteMail = New CIconMenuItem("メールの削除(&D)...", "選択したメールを削除します", ImageList1.Images(4))
		mnuCommand3 = New CIconMenuItem("--")
		mnuCommandMailProperty = New CIconMenuItem("メールのプロパティ(&P)...", "選択したメールのプロパティを表示します")
		With mnuCommand.MenuItems
			.Add(mnuCommandMailCheck)
			.Add(mnuCommandMailCheckAt)
			.Add(mnuCommand1)
			.Add(mnuCommandOpenMail)
			.Add(mnuCommand2)
			.Add(mnuCommandDeleteMail)
			.Add(mnuCommand3)
			.Add(mnuCommandMailProperty)
		End With
		mnuCommandMailCheck.Shortcut = Shortcut.CtrlM
		' With Del as a shortcut, the Delete key fires this item whenever it is enabled;
		' InitAlways starts it disabled.
		mnuCommandDeleteMail.Shortcut = Shortcut.Del
		'コマンド メニュー
		MainMenu1.MenuItems.Add(mnuCommand)

		'簡易設定
		mnuEasy = New System.Windows.Forms.MenuItem("簡易設定(&E)")
		' The interval submenu is left empty here; InitAlways adds one child per m_Intervals
		' entry.
		mnuEasyOptionAutoMailCheckInterval = New CIconMenuItem("自動メールチェック間隔(&I)", "")
		With mnuEasy.MenuItems
			.Add(mnuEasyOptionAutoMailCheckInterval)
		End With
		'簡易設定 メニュー
		MainMenu1.MenuItems.Add(mnuEasy)

		'ヘルプ メニュー
		mnuHelp = New System.Windows.Forms.MenuItem("ヘルプ(&H)")
		mnuHelpAbout = New CIconMenuItem("バージョン情報(&A)...", "アプリケーションのバージョン情報 ダイアログを表示します", ImageList1.Images(8))
		mnuHelp1 = New CIconMenuItem("--")
		mnuHelpSystem = New CIconMenuItem("システム(&S)", "")
		mnuHelpSystemDeleteAllMailCheckCache = New CIconMenuItem("新着状態のクリア(&C)", "メールキャッシュファイルを削除し新着状態をクリアにします")
		mnuHelp2 = New CIconMenuItem("--")
		mnuHelpRestrictCancellation = New CIconMenuItem("制限の解除(&R)...", "シェアウェアの制限を解除します")
		With mnuHelp.MenuItems
			.Add(mnuHelpAbout)
			.Add(mnuHelp1)
			.Add(mnuHelpSystem)
			mnuHelpSystem.MenuItems.Add(mnuHelpSystemDeleteAllMailCheckCache)
			.Add(mnuHelp2)
			.Add(mnuHelpRestrictCancellation)
		End With
		'ヘルプ メニュー
		MainMenu1.MenuItems.Add(mnuHelp)

		'タスクトレイ
		mnuTasktray = New System.Windows.Forms.MenuItem("タスクトレイ")
		mnuTasktrayShowAlways2 = New CIconMenuItem("Always2の表示(&W)")
		mnuTasktrayMailCheckAt = New CIconMenuItem("指定してメールチェック(&T)")
		With mnuTasktray.MenuItems
			.Add(mnuTasktrayShowAlways2)
			.Add(mnuTasktrayMailCheckAt)
		End With
		mnuTasktray.Visible = False
		'Mono は隠したメニューの項目まで隠すので、タスクトレイのメニューに移す項目は見えるままにする
		mnuTasktrayMailCheckAt.Visible = True
		MainMenu1.MenuItems.Add(mnuTasktray)

		'ポップアップメール
		mnuPopup = New System.Windows.Forms.MenuItem("メールリスト")
		' Popup items copy the Description of their Command or File menu counterparts, so both
		' show the same help text.
		mnuPopupOpenMail = New CIconMenuItem("メールを開く(&O)...", mnuCommandOpenMail.Description, ImageList1.Images(2))
		mnuPopup1 = New CIconMenuItem("--")
		mnuPopupResponceMail = New CIconMenuItem("メールで返信(&R)...", mnuCommandResponceMail.Description)
		mnuPopupNewMail = New CIconMenuItem("メーラーで新規作成(&N)...", mnuCommandNewMail.Description)
		mnuPopup2 = New CIconMenuItem("--")
		mnuPopupDeleteMail = New CIconMenuItem("メールの削除(&D)...", mnuCommandDeleteMail.Description, ImageList1.Images(4))
		mnuPopup3 = New CIconMenuItem("--")
		mnuPopupMailProperty = New CIconMenuItem("メールのプロパティ(&P)...", mnuCommandMailProperty.Description)
		With mnuPopup.MenuItems
			.Add(mnuPopupOpenMail)
			.Add(mnuPopup1)
			.Add(mnuPopupResponceMail)
			.Add(mnuPopupNewMail)
			.Add(mnuPopup2)
			.Add(mnuPopupDeleteMail)
			.Add(mnuPopup3)
			.Add(mnuPopupMailProperty)
		End With
		mnuPopup.Visible = False

		MainMenu1.MenuItems.Add(mnuPopup)

		' Runs only after the Help menu, including the restriction-release item, has been built.
		If HasLisence Then
			SetupLisence()
		End If

	End Sub

	''' <summary>
	''' Runs once from the Load handler after the licence check; the order of steps matters because
	''' later steps read menu fields, loaded settings and the account manager created earlier.
	''' </summary>
	Public Sub InitAlways()


		'メニューの追加
		InitMenus()

		m_MailSaveAs_FilePath = ""
		g_MainForm = Me
		' Passing Me.Handle forces the form's window handle to exist before the tray icon is bound
		' to it.
		NotifyIcon1 = New CNotifyIcon(Me.Handle, CNotifyIcon.ENUM_CHARCTERSET.UNICODE)
		g_MailAccountManager = New CMailAccountManager

		m_ColumnSorter = New CListViewColumnSorter(Windows.Forms.SortOrder.Ascending)
		g_IgnoreMailConditionalManager = New CIgnoreMailConditionalManager

		' Runs before LoadMailAccount and the other loads below.
		CFile.CreateSystemFolder()

		Timer2.Enabled = False

		' Ten entries (indices 0 to 9), each holding a key name, a Japanese caption and an
		' alignment; only SIZE is right-aligned.
		g_Columns = New CAppSettings.COLUMN_KEYNAME(9) {}
		g_Columns(0).SetItem("ATTACH", "添付", Windows.Forms.HorizontalAlignment.Left)
		g_Columns(1).SetItem("PRIORITY", "重要", Windows.Forms.HorizontalAlignment.Left)
		g_Columns(2).SetItem("NEW", "新着", Windows.Forms.HorizontalAlignment.Left)
		g_Columns(3).SetItem("FROM", "送信者", Windows.Forms.HorizontalAlignment.Left)
		g_Columns(4).SetItem("SUBJECT", "件名", Windows.Forms.HorizontalAlignment.Left)
		g_Columns(5).SetItem("BODY", "本文", Windows.Forms.HorizontalAlignment.Left)
		g_Columns(6).SetItem("RECEIVED_DATE", "日付", Windows.Forms.HorizontalAlignment.Left)
		g_Columns(7).SetItem("SIZE", "サイズ", Windows.Forms.HorizontalAlignment.Right)
		g_Columns(8).SetItem("MAILER", "メーラー", Windows.Forms.HorizontalAlignment.Left)
		g_Columns(9).SetItem("ACCOUNT", "アカウント", Windows.Forms.HorizontalAlignment.Left)

		LoadMailAccount()

		' With no account, the account dialog is opened through PerformClick while
		' g_StartupError_NoAccount is True. If it still leaves zero accounts, the form closes and
		' InitAlways returns before settings, timers or POP are created.
		If g_MailAccountManager.Count = 0 Then
			MsgBox("メールチェックに使用するアカウントを登録してください", MsgBoxStyle.Information)
			Do
				g_StartupError_NoAccount = True
				mnuViewAccount.PerformClick()

				If g_MailAccountManager.Count = 0 Then
					'一つもアカウントが登録されていない場合
					Me.Close()
					Exit Sub
				Else
					g_StartupError_NoAccount = False
					'１つ以上のアカウントが登録されていた
					If MsgBox("さらにメールアカウントを登録しますか？", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) = MsgBoxResult.No Then
						Exit Do
					End If
				End If

			Loop
		End If

		' Every g_AppSettings value read from here on comes from this load, so nothing above this
		' line can use settings.
		LoadSetting()

		DoSetting()

		LoadIgnoreMailConditional()

		Me.Text = "Always2"


		' Index 0 is ascending and index 1 descending, and both share one pair of handlers. Any
		' stored order other than Ascending, including None, checks the descending item.
		m_Menus_ColumnSortOrder = New MenuItem(1) {}
		m_Menus_ColumnSortOrder(0) = mnuViewColumnSort.MenuItems.Add("昇順")
		AddHandler m_Menus_ColumnSortOrder(0).Click, AddressOf mnuMenus_ColumnSortOrder_Click
		AddHandler m_Menus_ColumnSortOrder(0).Select, AddressOf mnuMenus_ColumnSortOrder_Select

		m_Menus_ColumnSortOrder(1) = mnuViewColumnSort.MenuItems.Add("降順")
		AddHandler m_Menus_ColumnSortOrder(1).Click, AddressOf mnuMenus_ColumnSortOrder_Click
		AddHandler m_Menus_ColumnSortOrder(1).Select, AddressOf mnuMenus_ColumnSortOrder_Select

		mnuViewColumnSort.MenuItems.Add("-")
		If g_AppSettings.MainWindow_Column_Sort_Order = Windows.Forms.SortOrder.Ascending Then
			m_Menus_ColumnSortOrder(0).Checked = True
		Else
			m_Menus_ColumnSortOrder(1).Checked = True
		End If

		' Mail-specific commands start disabled; SetupMenuSelectEnabled is called near the end of
		' InitAlways.
		mnuCommandOpenMail.Enabled = False
		mnuCommandDeleteMail.Enabled = False
		mnuCommandMailProperty.Enabled = False
		mnuPopupOpenMail.Enabled = False
		mnuPopupDeleteMail.Enabled = False
		mnuPopupMailProperty.Enabled = False

		mnuPopup.Visible = False
		'Mono は隠したメニューの項目まで隠し、一覧のポップアップに移しても出ないので、項目は見えるままにする
		For Each item As MenuItem In mnuPopup.MenuItems
			item.Visible = True
		Next


		' Calls the tab handler directly with the selected tab as sender and Nothing as the event
		' args, so the handler must not depend on e.
		TabControl1_SelectedIndexChanged(TabControl1.SelectedTab, Nothing)


		'間隔選択メニュー
		ReDim m_Menus_Interval1(UBound(m_Intervals))
		' ReDim to UBound(m_Intervals) keeps the same index range, so m_Menus_Interval1(w) always
		' matches m_Intervals(w); the caption comes from ConvSecondToTimeString.
		For w As Integer = 0 To UBound(m_Intervals)
			m_Menus_Interval1(w) = mnuEasyOptionAutoMailCheckInterval.MenuItems.Add("")
			m_Menus_Interval1(w).Text = ConvSecondToTimeString(m_Intervals(w))
			AddHandler m_Menus_Interval1(w).Click, AddressOf mnuMenus_Interval_Click
			AddHandler m_Menus_Interval1(w).Select, AddressOf mnuMenus_Interval_Select
		Next

		mnuFileMailSaveAs.Enabled = False

		RefreshAccountMenu()



		' A MenuItem can belong to only one menu, so the tray needs its own interval submenu and
		' its own parallel array, m_Menus_Interval2, sharing the same handlers.
		Dim mnuTrayInterval As CIconMenuItem

		mnuTrayInterval = New CIconMenuItem(mnuEasyOptionAutoMailCheckInterval.Text)




		'間隔選択メニュー
		ReDim m_Menus_Interval2(UBound(m_Intervals))
		For w As Integer = 0 To UBound(m_Intervals)
			m_Menus_Interval2(w) = mnuTrayInterval.MenuItems.Add("")
			m_Menus_Interval2(w).Text = ConvSecondToTimeString(m_Intervals(w))
			AddHandler m_Menus_Interval2(w).Click, AddressOf mnuMenus_Interval_Click
			AddHandler m_Menus_Interval2(w).Select, AddressOf mnuMenus_Interval_Select
		Next


		' Sixteen entries (0 to 15) whose order is the tray menu order. Entry 3 ends up as
		' mnuTasktrayMailCheckAt itself, moved from the hidden tray menu, and entry 5 is the tray
		' interval submenu; the rest are new items copying text and icons.
		ReDim mnuTaskTray2(15)
		mnuTaskTray2(0) = New CIconMenuItem(mnuTasktrayShowAlways2.Text)
		mnuTaskTray2(1) = New CIconMenuItem("--")
		mnuTaskTray2(2) = New CIconMenuItem(mnuCommandMailCheck.Text, ImageList1.Images(1))
		mnuTaskTray2(3) = New CIconMenuItem(mnuTasktrayMailCheckAt.Text)
		mnuTaskTray2(3) = mnuTasktrayMailCheckAt
		mnuTaskTray2(4) = New CIconMenuItem("--")
		mnuTaskTray2(5) = mnuTrayInterval
		mnuTaskTray2(6) = New CIconMenuItem("--")
		mnuTaskTray2(7) = New CIconMenuItem(mnuViewShellMailer.Text)
		mnuTaskTray2(8) = New CIconMenuItem("--")
		mnuTaskTray2(9) = New CIconMenuItem(mnuViewIgnoreMailConditional.Text, ImageList1.Images(5))
		mnuTaskTray2(10) = New CIconMenuItem(mnuViewAccount.Text, ImageList1.Images(6))
		mnuTaskTray2(11) = New CIconMenuItem(mnuViewSetting.Text, ImageList1.Images(7))
		mnuTaskTray2(12) = New CIconMenuItem("--")
		mnuTaskTray2(13) = New CIconMenuItem(mnuFileExit.Text, ImageList3.Images(2))
		mnuTaskTray2(14) = New CIconMenuItem("--")
		mnuTaskTray2(15) = New CIconMenuItem("キャンセル")


		Dim nPos As Integer

		For w As Integer = 0 To UBound(mnuTaskTray2)
			' Cuts each caption at the first "(" to drop the access-key suffix: for "メールチェック(&M)",
			' InStr returns 8, nPos is 7 and the text becomes "メールチェック". For "--" or "キャンセル",
			' InStr returns 0, nPos is -1 and the text stays. A caption starting with "(" also
			' stays, because nPos is 0.
			nPos = InStr(mnuTaskTray2(w).Text, "(") - 1
			If nPos > 0 Then
				mnuTaskTray2(w).Text = Mid(mnuTaskTray2(w).Text, 1, nPos)
			End If

			' Every tray entry, including the moved mnuTasktrayMailCheckAt, gets
			' mnuTaskTray2_Click added.
			AddHandler mnuTaskTray2(w).Click, AddressOf mnuTaskTray2_Click
		Next

		' Needs an exact match. If MailCheck_Interval is not one of m_Intervals, no interval is
		' checked in either menu.
		For w As Integer = 0 To UBound(m_Intervals)
			If g_AppSettings.MailCheck_Interval = m_Intervals(w) Then
				m_Menus_Interval1(w).Checked = True
				m_Menus_Interval2(w).Checked = True
			End If
		Next


		Setup_ColumnSortKeyMenu()


		' Item captions are turned back into keys through ConvColumn_NameToKey before they are
		' compared with the stored sort key.
		For w As Integer = 0 To UBound(m_Menus_ColumnSortKeys)
			If ConvColumn_NameToKey(m_Menus_ColumnSortKeys(w).Text) = g_AppSettings.MainWindow_Column_Sort_Key Then
				m_Menus_ColumnSortKeys(w).Checked = True
			End If
		Next


		mnuViewShellMailerAndClose.Checked = g_AppSettings.Mailer_ShellAndClose
		RefreshToolbar()

		' An empty custom path means the standard mailer is used.
		If g_AppSettings.Mailer_CustomPath = "" Then
			mnuViewSelectMailerStandard.Checked = True
			mnuViewSelectMailerCustom.Checked = False
		Else
			mnuViewSelectMailerStandard.Checked = False
			mnuViewSelectMailerCustom.Checked = True
		End If

		ToolBar1.Appearance = ToolBarAppearance.Flat
		Setup_Toolbar(g_AppSettings.MainWindow_Toolbar_Visible)
		Setup_Toolbar_Text(g_AppSettings.MainWindow_Toolbar_Text_Visible)

		'Statusbar
		StatusBar1.ShowPanels = True
		' The first panel is set to Spring so it takes whatever width the panels added by
		' StatusbarPanels_CreateSecondInfo leave free.
		Dim sp1 As StatusBarPanel
		sp1 = StatusBar1.Panels.Add("")
		sp1.AutoSize = StatusBarPanelAutoSize.Spring
		sp1.BorderStyle = StatusBarPanelBorderStyle.None

		Call StatusbarPanels_CreateSecondInfo()

		'プログレスバー
		ProgressBar1.Maximum = 100
		' The progress bar uses a 0 to 100 range and starts hidden.
		ProgressBar1.Minimum = 0
		ProgressBar1.Value = 0
		ProgressBar1.Visible = False

		Setup_Statusbar(g_AppSettings.MainWindow_Statusbar_Visible)



		With lvwMail
			.View = View.Details
			.FullRowSelect = True
			.HideSelection = False
			.LabelEdit = False
			.AllowColumnReorder = False
		End With

		With lvwIgnore
			.View = View.Details
			.FullRowSelect = True
			.HideSelection = False
			.LabelEdit = False
			.AllowColumnReorder = False
		End With

		Setup_ListView()

		' Both list views get the same columns and the same stored sort key and order.
		Setup_ListViewColumn(Me.lvwMail)
		Setup_ListViewColumnSort(Me.lvwMail, g_AppSettings.MainWindow_Column_Sort_Key, g_AppSettings.MainWindow_Column_Sort_Order)

		Setup_ListViewColumn(Me.lvwIgnore)
		Setup_ListViewColumnSort(Me.lvwIgnore, g_AppSettings.MainWindow_Column_Sort_Key, g_AppSettings.MainWindow_Column_Sort_Order)

		' The icon is added first, then reset to its idle state with an empty tooltip.
		NotifyIcon1.Add()
		NotifyIcon_Update(False, False)

		NotifyIcon_Tooltip("")

		' The tray context menu takes its items in mnuTaskTray2 array order.
		mnuNotifyIcon = New ContextMenu(mnuTaskTray2)


		StatusInfo(" ")

		RichTextBox1.DetectUrls = False

		' Writes a banner to the log: a line of 50 dashes, then the product version line framed by
		' blank lines.
		Info(RepeatString("-", 50))
		Info("")
		Info("-        Always2 version " + Application.ProductVersion & "  POP LOGGER        -" + vbNewLine)
		Info("")

		Setup_Log()
		Setup_TopMost(g_AppSettings.MainWindow_TopMost)

		' The notify form is shown once at (-32767, -32767) and hidden again at once, so its
		' window is created without being seen on screen.
		g_FormNotify = New frmNotify
		g_FormNotify.Location = New Point(-32767, -32767)
		g_FormNotify.FormBorderStyle = g_AppSettings.NotifyWindow_BorderStyle
		g_FormNotify.Show()
		g_FormNotify.Hide()


		' Stores the current Environment.TickCount in milliseconds as a baseline; Timer1 then
		' ticks every 1000 ms.
		m_MailCheck_OffsetTime = Environment.TickCount

		Timer1.Interval = 1000
		Timer1.Start()

		POP = New CPOPSocket()

		' The worker thread is created with th_DoCommand as its entry point but is not started
		' here.
		m_Thread_POP = New System.Threading.Thread(AddressOf th_DoCommand)

		If g_AppSettings.Startup_MailCheck Then
			DoCommand(CPOPSocket.ENUM_ACCESS_COMMAND.CHECK, "")
		End If


		' While m_bUnMove is True, frmMain_Move skips saving bounds, so moving the form to
		' Integer.MinValue and hiding it does not overwrite the stored window position.
		m_bMinimized = g_AppSettings.Startup_Minimized
		If m_bMinimized Then
			m_bUnMove = True
			Me.Location = New Point(Integer.MinValue, Integer.MinValue)
			VisibleEx(False)
		End If

		Setup_ListViewBackgroundImage()

		Setup_Tab()
		Setup_Statusbar()

		LoadVirusPattern()

		SetupMenuSelectEnabled()

		m_FormLoaded = True

		' m_FormLoaded is set before each tab is selected in turn and the list view is selected
		' last, so each tab's selection handling runs with loading complete.
		TabControl1.SelectedIndex = TabControl1SelectIndex.ListView
		TabControl1.SelectedIndex = TabControl1SelectIndex.Log
		TabControl1.SelectedIndex = TabControl1SelectIndex.Preview

		TabControl1.SelectedIndex = TabControl1SelectIndex.ListView

		' The startup shortcut prompt is skipped when the app starts minimised.
		If g_AppSettings.Startup_Minimized = False Then
			CreateShortcutFile()
		End If

	End Sub

	''' <summary>
	''' With Option Strict Off, the ProductVersion string is converted implicitly to a Single; for
	''' example "2.5" becomes 2.5.
	''' </summary>
	Public Function GetAppVersion() As Single
		Return Application.ProductVersion
	End Function

	Public Sub CreateShortcutFile()

		' The prompt is shown at most once per run, and only when the stored version is older. If
		' the stored value is 2.5, a current 2.5 exits here, while 2.4 goes on. The version is
		' stored before the question, so answering No also hides the prompt until the next
		' version.
		If m_bShortcutAsked Then Exit Sub
		m_bShortcutAsked = True

		If g_AppSettings.CreatedShortcutFileVersion >= GetAppVersion() Then
			Exit Sub
		End If

		g_AppSettings.CreatedShortcutFileVersion = GetAppVersion()

		If MsgBox("スタートアップに Always2 のショートカットファイルを" + vbNewLine + _
				  "作成しても、よろしいですか？" + vbNewLine + _
				  "既にスタートアップに古いAlways2のショートカットファイルがあれば" + vbNewLine + _
				  "削除した後、新しいショートカットファイルが作成されます。" + vbNewLine + vbNewLine + _
				  "このメッセージは次回から表示されません。", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "ショートカットの作成") = MsgBoxResult.No Then
			Exit Sub
		End If

		'Mono ではスタートアップのフォルダが "" なので、デスクトップの自動起動のフォルダ（~/.config/autostart）にする
		Dim strStartup As String = Environment.GetFolderPath(Environment.SpecialFolder.Startup)
		' Falls back to an autostart folder under the application data folder when the platform
		' reports no startup folder.
		If strStartup = "" Then strStartup = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "autostart")

		Try
			' The wildcard removes any earlier Always2 shortcut. Errors, such as having no file to
			' delete, are ignored so that creation still goes ahead.
			Kill(strStartup & "\Always2*.lnk")
		Catch
		End Try

		Dim v As nsShellLink.ShellLink
		v = New nsShellLink.ShellLink
		v.Unlock("YOUR-SHELLLINK-UNLOCK-KEY")
		Dim path As String
		path = strStartup
		path = path & "\"
		With v
			.Target = Application.ExecutablePath
			.WorkingDirectory = Application.StartupPath
			' The file name comes from the executable name; for Always2.exe it is Always2.lnk in
			' the startup folder, which the wildcard delete above matches next time.
			.ShortCutFile = path & System.IO.Path.GetFileNameWithoutExtension(.Target) & ".lnk"
			.Description = "Always2"
			.Save()
		End With

	End Sub

	''' <summary>
	''' The manifest check comes first. Any failure sets m_bNoSaveSetting so the Closed handler
	''' skips saving. Without a licence, InitAlways runs only if DoRestrictCancellation succeeds and
	''' HasLisence is then True.
	''' </summary>
	Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

		If SetupManifestFile() = False Then
			m_bNoSaveSetting = True
			Me.Close()
			Exit Sub
		End If

		If Lisence() = True Then
			InitAlways()
		Else
			If DoRestrictCancellation() Then
				If HasLisence Then
					InitAlways()
				Else
					m_bNoSaveSetting = True
					Me.Close()
				End If
			Else
				m_bNoSaveSetting = True
				Me.Close()
			End If
		End If

	End Sub

	''' <summary>
	''' The save path marks the POP thread as background so it cannot keep the process alive, and
	''' resumes it if it is suspended. It clamps negative window coordinates to 0 (a Left of -8 is
	''' stored as 0) and then saves accounts, settings and ignore rules before destroying POP,
	''' writing the log and removing the tray icon. Any exception is swallowed, so Application.Exit
	''' always runs.
	''' </summary>
	Private Sub frmMain_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed

		Try
			If m_bNoSaveSetting = False Then
				m_Thread_POP.IsBackground = True

				If (m_Thread_POP.ThreadState And (Threading.ThreadState.Suspended Or Threading.ThreadState.SuspendRequested)) <> 0 Then
					m_Thread_POP.Resume()
				End If

				If g_AppSettings.MainWindow_Bounds.Left < 0 Then
					g_AppSettings.MainWindow_Bounds.Left = 0
				End If

				If g_AppSettings.MainWindow_Bounds.Top < 0 Then
					g_AppSettings.MainWindow_Bounds.Top = 0
				End If

				OnDisableNewMail()

				SaveMailAccount()
				SaveSetting()
				SaveIgnoreMailConditional()

				POP.Destroy()

				FileWrite_Logger()

				NotifyIcon1.Delete()
			End If
		Catch
		End Try

		Application.Exit()

	End Sub

	''' <summary>
	''' Stores the window bounds on each move, except while m_bUnMove is set for the minimised
	''' start.
	''' </summary>
	Private Sub frmMain_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move

		If m_bUnMove Then
			Exit Sub
		End If

		Save_WindowBounds()

	End Sub

End Class
