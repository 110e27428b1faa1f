<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmDlgSetting
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents chkStartup_MailCheck As System.Windows.Forms.CheckBox
    Friend WithEvents chkStartup_Minimized As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtNotifyWnd_ShowWaitTime As System.Windows.Forms.TextBox
    Friend WithEvents cbxNotifyWnd_SnapScreen As System.Windows.Forms.ComboBox
    Friend WithEvents btnFont_ChangeBackgroundColor As System.Windows.Forms.Button
    Friend WithEvents picFont_Preview As System.Windows.Forms.PictureBox
    Friend WithEvents btnFont_ChangeFont As System.Windows.Forms.Button
    Friend WithEvents btnNotifyWnd_ChangeImage As System.Windows.Forms.Button
    Friend WithEvents btnNotifyWnd_Show As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cbxMailCheck_IntervalHour As System.Windows.Forms.ComboBox
    Friend WithEvents cbxMailCheck_IntervalSeconds As System.Windows.Forms.ComboBox
    Friend WithEvents cbxMailCheck_IntervalMinutes As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents chkMainWnd_WindowSaveBounds As System.Windows.Forms.CheckBox
    Friend WithEvents chkPreviewWnd_WindowSaveBounds As System.Windows.Forms.CheckBox
    Friend WithEvents chkPreviewWnd_AttachAutoShowImage As System.Windows.Forms.CheckBox
    Friend WithEvents chkMainWnd_SaveLog As System.Windows.Forms.CheckBox
    Friend WithEvents TrackBar1 As System.Windows.Forms.TrackBar
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents btnMainWnd_MailList_BackgroundImage As System.Windows.Forms.Button
    Friend WithEvents chkMailCheck_Auto As System.Windows.Forms.CheckBox
    Friend WithEvents chkNotifyWnd_AutoShow As System.Windows.Forms.CheckBox
    Friend WithEvents picMainWnd_MailList_BackgroundImage As System.Windows.Forms.PictureBox
    Friend WithEvents chkMainWnd_MailList_UseBackgroundImage As System.Windows.Forms.CheckBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents picNotifyWnd_BackgroundImage As System.Windows.Forms.PictureBox
    Friend WithEvents TabPage01 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage02 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage03 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage04 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage05 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage06 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage07 As System.Windows.Forms.TabPage
    Friend WithEvents chkNotifyWnd_AutoHideen As System.Windows.Forms.CheckBox
    Friend WithEvents chkNotifyWnd_UseFade As System.Windows.Forms.CheckBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents lvwFont As System.Windows.Forms.ListView
    Friend WithEvents lvwIcon As System.Windows.Forms.ListView
    Friend WithEvents TabPage08 As System.Windows.Forms.TabPage
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents lvwSound As System.Windows.Forms.ListView
    Friend WithEvents btnIcon_ChangeFile As System.Windows.Forms.Button
    Friend WithEvents btnSound_ChangeFile As System.Windows.Forms.Button
    Friend WithEvents chkMainWnd_SnapOnScreenEdge As System.Windows.Forms.CheckBox
    Friend WithEvents btnSound_Stop As System.Windows.Forms.Button
    Friend WithEvents btnSound_Play As System.Windows.Forms.Button
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents btnNotifyWnd_ChangeTransparencyColor As System.Windows.Forms.Button
    Friend WithEvents chkNotifyWnd_UseTransparency As System.Windows.Forms.CheckBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents chkNotifyWnd_BorderStyle As System.Windows.Forms.CheckBox
    Friend WithEvents chkSound_AutoPlay As System.Windows.Forms.CheckBox
    Friend WithEvents iglIcon As System.Windows.Forms.ImageList
    Friend WithEvents chkNotifyLED_Use As System.Windows.Forms.CheckBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents cmbNotifyLED_Pattern As System.Windows.Forms.ComboBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents TabPage10 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage09 As System.Windows.Forms.TabPage
    Friend WithEvents chkNotifyBalloon_Use As System.Windows.Forms.CheckBox
    Friend WithEvents chkMainWnd_AutoShow As System.Windows.Forms.CheckBox
    Friend WithEvents chkPreviewWnd_Virus As System.Windows.Forms.CheckBox
    Friend WithEvents chkDeleteMailToMailCheck As System.Windows.Forms.CheckBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage01 = New System.Windows.Forms.TabPage()
        Me.chkDeleteMailToMailCheck = New System.Windows.Forms.CheckBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cbxMailCheck_IntervalSeconds = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cbxMailCheck_IntervalMinutes = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cbxMailCheck_IntervalHour = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkMailCheck_Auto = New System.Windows.Forms.CheckBox()
        Me.TabPage02 = New System.Windows.Forms.TabPage()
        Me.chkStartup_Minimized = New System.Windows.Forms.CheckBox()
        Me.chkStartup_MailCheck = New System.Windows.Forms.CheckBox()
        Me.TabPage03 = New System.Windows.Forms.TabPage()
        Me.chkMainWnd_AutoShow = New System.Windows.Forms.CheckBox()
        Me.chkMainWnd_SnapOnScreenEdge = New System.Windows.Forms.CheckBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.picMainWnd_MailList_BackgroundImage = New System.Windows.Forms.PictureBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.btnMainWnd_MailList_BackgroundImage = New System.Windows.Forms.Button()
        Me.chkMainWnd_MailList_UseBackgroundImage = New System.Windows.Forms.CheckBox()
        Me.TrackBar1 = New System.Windows.Forms.TrackBar()
        Me.chkMainWnd_SaveLog = New System.Windows.Forms.CheckBox()
        Me.chkMainWnd_WindowSaveBounds = New System.Windows.Forms.CheckBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TabPage04 = New System.Windows.Forms.TabPage()
        Me.chkPreviewWnd_Virus = New System.Windows.Forms.CheckBox()
        Me.chkPreviewWnd_AttachAutoShowImage = New System.Windows.Forms.CheckBox()
        Me.chkPreviewWnd_WindowSaveBounds = New System.Windows.Forms.CheckBox()
        Me.TabPage05 = New System.Windows.Forms.TabPage()
        Me.chkNotifyWnd_BorderStyle = New System.Windows.Forms.CheckBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.chkNotifyWnd_UseTransparency = New System.Windows.Forms.CheckBox()
        Me.btnNotifyWnd_ChangeTransparencyColor = New System.Windows.Forms.Button()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.chkNotifyWnd_UseFade = New System.Windows.Forms.CheckBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.picNotifyWnd_BackgroundImage = New System.Windows.Forms.PictureBox()
        Me.txtNotifyWnd_ShowWaitTime = New System.Windows.Forms.TextBox()
        Me.chkNotifyWnd_AutoShow = New System.Windows.Forms.CheckBox()
        Me.chkNotifyWnd_AutoHideen = New System.Windows.Forms.CheckBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.btnNotifyWnd_Show = New System.Windows.Forms.Button()
        Me.btnNotifyWnd_ChangeImage = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cbxNotifyWnd_SnapScreen = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TabPage06 = New System.Windows.Forms.TabPage()
        Me.lvwFont = New System.Windows.Forms.ListView()
        Me.btnFont_ChangeBackgroundColor = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.picFont_Preview = New System.Windows.Forms.PictureBox()
        Me.btnFont_ChangeFont = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TabPage07 = New System.Windows.Forms.TabPage()
        Me.btnIcon_ChangeFile = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lvwIcon = New System.Windows.Forms.ListView()
        Me.TabPage08 = New System.Windows.Forms.TabPage()
        Me.chkSound_AutoPlay = New System.Windows.Forms.CheckBox()
        Me.btnSound_Stop = New System.Windows.Forms.Button()
        Me.btnSound_Play = New System.Windows.Forms.Button()
        Me.btnSound_ChangeFile = New System.Windows.Forms.Button()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.lvwSound = New System.Windows.Forms.ListView()
        Me.TabPage09 = New System.Windows.Forms.TabPage()
        Me.chkNotifyBalloon_Use = New System.Windows.Forms.CheckBox()
        Me.TabPage10 = New System.Windows.Forms.TabPage()
        Me.chkNotifyLED_Use = New System.Windows.Forms.CheckBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.cmbNotifyLED_Pattern = New System.Windows.Forms.ComboBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.iglIcon = New System.Windows.Forms.ImageList(Me.components)
        Me.TabControl1.SuspendLayout()
        Me.TabPage01.SuspendLayout()
        Me.TabPage02.SuspendLayout()
        Me.TabPage03.SuspendLayout()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage04.SuspendLayout()
        Me.TabPage05.SuspendLayout()
        Me.TabPage06.SuspendLayout()
        Me.TabPage07.SuspendLayout()
        Me.TabPage08.SuspendLayout()
        Me.TabPage09.SuspendLayout()
        Me.TabPage10.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage01)
        Me.TabControl1.Controls.Add(Me.TabPage02)
        Me.TabControl1.Controls.Add(Me.TabPage03)
        Me.TabControl1.Controls.Add(Me.TabPage04)
        Me.TabControl1.Controls.Add(Me.TabPage05)
        Me.TabControl1.Controls.Add(Me.TabPage06)
        Me.TabControl1.Controls.Add(Me.TabPage07)
        Me.TabControl1.Controls.Add(Me.TabPage08)
        Me.TabControl1.Controls.Add(Me.TabPage09)
        Me.TabControl1.Controls.Add(Me.TabPage10)
        Me.TabControl1.Location = New System.Drawing.Point(8, 16)
        Me.TabControl1.Multiline = True
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(496, 328)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage01
        '
        Me.TabPage01.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage01.Controls.Add(Me.chkDeleteMailToMailCheck)
        Me.TabPage01.Controls.Add(Me.Label10)
        Me.TabPage01.Controls.Add(Me.cbxMailCheck_IntervalSeconds)
        Me.TabPage01.Controls.Add(Me.Label9)
        Me.TabPage01.Controls.Add(Me.cbxMailCheck_IntervalMinutes)
        Me.TabPage01.Controls.Add(Me.Label8)
        Me.TabPage01.Controls.Add(Me.cbxMailCheck_IntervalHour)
        Me.TabPage01.Controls.Add(Me.Label1)
        Me.TabPage01.Controls.Add(Me.chkMailCheck_Auto)
        Me.TabPage01.Location = New System.Drawing.Point(4, 38)
        Me.TabPage01.Name = "TabPage01"
        Me.TabPage01.Size = New System.Drawing.Size(488, 286)
        Me.TabPage01.TabIndex = 0
        Me.TabPage01.Text = "メールチェック"
        '
        'chkDeleteMailToMailCheck
        '
        Me.chkDeleteMailToMailCheck.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkDeleteMailToMailCheck.Location = New System.Drawing.Point(24, 120)
        Me.chkDeleteMailToMailCheck.Name = "chkDeleteMailToMailCheck"
        Me.chkDeleteMailToMailCheck.Size = New System.Drawing.Size(400, 16)
        Me.chkDeleteMailToMailCheck.TabIndex = 8
        Me.chkDeleteMailToMailCheck.Text = "メールを削除した後は状態を更新するためにメールチェックする"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(424, 64)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(32, 16)
        Me.Label10.TabIndex = 7
        Me.Label10.Text = "秒"
        '
        'cbxMailCheck_IntervalSeconds
        '
        Me.cbxMailCheck_IntervalSeconds.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxMailCheck_IntervalSeconds.Location = New System.Drawing.Point(376, 56)
        Me.cbxMailCheck_IntervalSeconds.Name = "cbxMailCheck_IntervalSeconds"
        Me.cbxMailCheck_IntervalSeconds.Size = New System.Drawing.Size(48, 20)
        Me.cbxMailCheck_IntervalSeconds.TabIndex = 6
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(336, 64)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(40, 16)
        Me.Label9.TabIndex = 5
        Me.Label9.Text = "分"
        '
        'cbxMailCheck_IntervalMinutes
        '
        Me.cbxMailCheck_IntervalMinutes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxMailCheck_IntervalMinutes.Location = New System.Drawing.Point(288, 56)
        Me.cbxMailCheck_IntervalMinutes.Name = "cbxMailCheck_IntervalMinutes"
        Me.cbxMailCheck_IntervalMinutes.Size = New System.Drawing.Size(48, 20)
        Me.cbxMailCheck_IntervalMinutes.TabIndex = 4
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(248, 64)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(40, 16)
        Me.Label8.TabIndex = 3
        Me.Label8.Text = "時間"
        '
        'cbxMailCheck_IntervalHour
        '
        Me.cbxMailCheck_IntervalHour.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxMailCheck_IntervalHour.Location = New System.Drawing.Point(200, 56)
        Me.cbxMailCheck_IntervalHour.Name = "cbxMailCheck_IntervalHour"
        Me.cbxMailCheck_IntervalHour.Size = New System.Drawing.Size(48, 20)
        Me.cbxMailCheck_IntervalHour.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(40, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(160, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "メールチェック自動開始間隔"
        '
        'chkMailCheck_Auto
        '
        Me.chkMailCheck_Auto.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkMailCheck_Auto.Location = New System.Drawing.Point(24, 24)
        Me.chkMailCheck_Auto.Name = "chkMailCheck_Auto"
        Me.chkMailCheck_Auto.Size = New System.Drawing.Size(192, 16)
        Me.chkMailCheck_Auto.TabIndex = 0
        Me.chkMailCheck_Auto.Text = "自動でメールチェックする"
        '
        'TabPage02
        '
        Me.TabPage02.Controls.Add(Me.chkStartup_Minimized)
        Me.TabPage02.Controls.Add(Me.chkStartup_MailCheck)
        Me.TabPage02.Location = New System.Drawing.Point(4, 38)
        Me.TabPage02.Name = "TabPage02"
        Me.TabPage02.Size = New System.Drawing.Size(488, 286)
        Me.TabPage02.TabIndex = 1
        Me.TabPage02.Text = "スタートアップ"
        '
        'chkStartup_Minimized
        '
        Me.chkStartup_Minimized.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkStartup_Minimized.Location = New System.Drawing.Point(24, 56)
        Me.chkStartup_Minimized.Name = "chkStartup_Minimized"
        Me.chkStartup_Minimized.Size = New System.Drawing.Size(248, 16)
        Me.chkStartup_Minimized.TabIndex = 1
        Me.chkStartup_Minimized.Text = "起動時にメインウィンドウを最小化する"
        '
        'chkStartup_MailCheck
        '
        Me.chkStartup_MailCheck.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkStartup_MailCheck.Location = New System.Drawing.Point(24, 24)
        Me.chkStartup_MailCheck.Name = "chkStartup_MailCheck"
        Me.chkStartup_MailCheck.Size = New System.Drawing.Size(248, 16)
        Me.chkStartup_MailCheck.TabIndex = 0
        Me.chkStartup_MailCheck.Text = "起動時にメールチェックする"
        '
        'TabPage03
        '
        Me.TabPage03.Controls.Add(Me.chkMainWnd_AutoShow)
        Me.TabPage03.Controls.Add(Me.chkMainWnd_SnapOnScreenEdge)
        Me.TabPage03.Controls.Add(Me.Label15)
        Me.TabPage03.Controls.Add(Me.picMainWnd_MailList_BackgroundImage)
        Me.TabPage03.Controls.Add(Me.Label14)
        Me.TabPage03.Controls.Add(Me.Label13)
        Me.TabPage03.Controls.Add(Me.btnMainWnd_MailList_BackgroundImage)
        Me.TabPage03.Controls.Add(Me.chkMainWnd_MailList_UseBackgroundImage)
        Me.TabPage03.Controls.Add(Me.TrackBar1)
        Me.TabPage03.Controls.Add(Me.chkMainWnd_SaveLog)
        Me.TabPage03.Controls.Add(Me.chkMainWnd_WindowSaveBounds)
        Me.TabPage03.Controls.Add(Me.Label12)
        Me.TabPage03.Location = New System.Drawing.Point(4, 38)
        Me.TabPage03.Name = "TabPage03"
        Me.TabPage03.Size = New System.Drawing.Size(488, 286)
        Me.TabPage03.TabIndex = 7
        Me.TabPage03.Text = "メインウィンドウ"
        '
        'chkMainWnd_AutoShow
        '
        Me.chkMainWnd_AutoShow.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkMainWnd_AutoShow.Location = New System.Drawing.Point(24, 120)
        Me.chkMainWnd_AutoShow.Name = "chkMainWnd_AutoShow"
        Me.chkMainWnd_AutoShow.Size = New System.Drawing.Size(344, 16)
        Me.chkMainWnd_AutoShow.TabIndex = 12
        Me.chkMainWnd_AutoShow.Text = "新着メールを確認したら自動的にメインウィンドウを表示する"
        '
        'chkMainWnd_SnapOnScreenEdge
        '
        Me.chkMainWnd_SnapOnScreenEdge.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkMainWnd_SnapOnScreenEdge.Location = New System.Drawing.Point(24, 56)
        Me.chkMainWnd_SnapOnScreenEdge.Name = "chkMainWnd_SnapOnScreenEdge"
        Me.chkMainWnd_SnapOnScreenEdge.Size = New System.Drawing.Size(224, 16)
        Me.chkMainWnd_SnapOnScreenEdge.TabIndex = 11
        Me.chkMainWnd_SnapOnScreenEdge.Text = "ウィンドウを画面端にスナップする"
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(360, 176)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(88, 16)
        Me.Label15.TabIndex = 10
        Me.Label15.Text = "プレビュー"
        '
        'picMainWnd_MailList_BackgroundImage
        '
        Me.picMainWnd_MailList_BackgroundImage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picMainWnd_MailList_BackgroundImage.Location = New System.Drawing.Point(360, 192)
        Me.picMainWnd_MailList_BackgroundImage.Name = "picMainWnd_MailList_BackgroundImage"
        Me.picMainWnd_MailList_BackgroundImage.Size = New System.Drawing.Size(80, 72)
        Me.picMainWnd_MailList_BackgroundImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picMainWnd_MailList_BackgroundImage.TabIndex = 6
        Me.picMainWnd_MailList_BackgroundImage.TabStop = False
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(296, 248)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(64, 16)
        Me.Label14.TabIndex = 9
        Me.Label14.Text = "背景色→"
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(160, 248)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(88, 16)
        Me.Label13.TabIndex = 8
        Me.Label13.Text = "←背景イメージ"
        '
        'btnMainWnd_MailList_BackgroundImage
        '
        Me.btnMainWnd_MailList_BackgroundImage.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnMainWnd_MailList_BackgroundImage.Location = New System.Drawing.Point(240, 176)
        Me.btnMainWnd_MailList_BackgroundImage.Name = "btnMainWnd_MailList_BackgroundImage"
        Me.btnMainWnd_MailList_BackgroundImage.Size = New System.Drawing.Size(104, 24)
        Me.btnMainWnd_MailList_BackgroundImage.TabIndex = 2
        Me.btnMainWnd_MailList_BackgroundImage.Text = "イメージの変更..."
        '
        'chkMainWnd_MailList_UseBackgroundImage
        '
        Me.chkMainWnd_MailList_UseBackgroundImage.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkMainWnd_MailList_UseBackgroundImage.Location = New System.Drawing.Point(24, 176)
        Me.chkMainWnd_MailList_UseBackgroundImage.Name = "chkMainWnd_MailList_UseBackgroundImage"
        Me.chkMainWnd_MailList_UseBackgroundImage.Size = New System.Drawing.Size(216, 16)
        Me.chkMainWnd_MailList_UseBackgroundImage.TabIndex = 7
        Me.chkMainWnd_MailList_UseBackgroundImage.Text = "メールリストに背景イメージを表示する"
        '
        'TrackBar1
        '
        Me.TrackBar1.LargeChange = 25
        Me.TrackBar1.Location = New System.Drawing.Point(176, 216)
        Me.TrackBar1.Maximum = 255
        Me.TrackBar1.Name = "TrackBar1"
        Me.TrackBar1.Size = New System.Drawing.Size(152, 45)
        Me.TrackBar1.TabIndex = 3
        Me.TrackBar1.TickFrequency = 25
        '
        'chkMainWnd_SaveLog
        '
        Me.chkMainWnd_SaveLog.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkMainWnd_SaveLog.Location = New System.Drawing.Point(24, 88)
        Me.chkMainWnd_SaveLog.Name = "chkMainWnd_SaveLog"
        Me.chkMainWnd_SaveLog.Size = New System.Drawing.Size(208, 16)
        Me.chkMainWnd_SaveLog.TabIndex = 1
        Me.chkMainWnd_SaveLog.Text = "通信ログを保存する"
        '
        'chkMainWnd_WindowSaveBounds
        '
        Me.chkMainWnd_WindowSaveBounds.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkMainWnd_WindowSaveBounds.Location = New System.Drawing.Point(24, 24)
        Me.chkMainWnd_WindowSaveBounds.Name = "chkMainWnd_WindowSaveBounds"
        Me.chkMainWnd_WindowSaveBounds.Size = New System.Drawing.Size(208, 16)
        Me.chkMainWnd_WindowSaveBounds.TabIndex = 0
        Me.chkMainWnd_WindowSaveBounds.Text = "ウィンドウの位置を保存する"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(24, 216)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(160, 16)
        Me.Label12.TabIndex = 4
        Me.Label12.Text = "背景色とイメージのブレンド値"
        '
        'TabPage04
        '
        Me.TabPage04.Controls.Add(Me.chkPreviewWnd_Virus)
        Me.TabPage04.Controls.Add(Me.chkPreviewWnd_AttachAutoShowImage)
        Me.TabPage04.Controls.Add(Me.chkPreviewWnd_WindowSaveBounds)
        Me.TabPage04.Location = New System.Drawing.Point(4, 38)
        Me.TabPage04.Name = "TabPage04"
        Me.TabPage04.Size = New System.Drawing.Size(488, 286)
        Me.TabPage04.TabIndex = 3
        Me.TabPage04.Text = "プレビューウィンドウ"
        '
        'chkPreviewWnd_Virus
        '
        Me.chkPreviewWnd_Virus.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkPreviewWnd_Virus.Location = New System.Drawing.Point(24, 88)
        Me.chkPreviewWnd_Virus.Name = "chkPreviewWnd_Virus"
        Me.chkPreviewWnd_Virus.Size = New System.Drawing.Size(400, 24)
        Me.chkPreviewWnd_Virus.TabIndex = 2
        Me.chkPreviewWnd_Virus.Text = "添付ファイルにウィルスが含まれている可能性があれば警告する"
        '
        'chkPreviewWnd_AttachAutoShowImage
        '
        Me.chkPreviewWnd_AttachAutoShowImage.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkPreviewWnd_AttachAutoShowImage.Location = New System.Drawing.Point(24, 56)
        Me.chkPreviewWnd_AttachAutoShowImage.Name = "chkPreviewWnd_AttachAutoShowImage"
        Me.chkPreviewWnd_AttachAutoShowImage.Size = New System.Drawing.Size(312, 16)
        Me.chkPreviewWnd_AttachAutoShowImage.TabIndex = 1
        Me.chkPreviewWnd_AttachAutoShowImage.Text = "添付ファイルがイメージファイルならテキスト内に表示する"
        '
        'chkPreviewWnd_WindowSaveBounds
        '
        Me.chkPreviewWnd_WindowSaveBounds.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkPreviewWnd_WindowSaveBounds.Location = New System.Drawing.Point(24, 24)
        Me.chkPreviewWnd_WindowSaveBounds.Name = "chkPreviewWnd_WindowSaveBounds"
        Me.chkPreviewWnd_WindowSaveBounds.Size = New System.Drawing.Size(312, 16)
        Me.chkPreviewWnd_WindowSaveBounds.TabIndex = 0
        Me.chkPreviewWnd_WindowSaveBounds.Text = "ウィンドウの位置を保存する"
        '
        'TabPage05
        '
        Me.TabPage05.Controls.Add(Me.chkNotifyWnd_BorderStyle)
        Me.TabPage05.Controls.Add(Me.Label20)
        Me.TabPage05.Controls.Add(Me.chkNotifyWnd_UseTransparency)
        Me.TabPage05.Controls.Add(Me.btnNotifyWnd_ChangeTransparencyColor)
        Me.TabPage05.Controls.Add(Me.Label19)
        Me.TabPage05.Controls.Add(Me.Label16)
        Me.TabPage05.Controls.Add(Me.chkNotifyWnd_UseFade)
        Me.TabPage05.Controls.Add(Me.Label17)
        Me.TabPage05.Controls.Add(Me.picNotifyWnd_BackgroundImage)
        Me.TabPage05.Controls.Add(Me.txtNotifyWnd_ShowWaitTime)
        Me.TabPage05.Controls.Add(Me.chkNotifyWnd_AutoShow)
        Me.TabPage05.Controls.Add(Me.chkNotifyWnd_AutoHideen)
        Me.TabPage05.Controls.Add(Me.Label11)
        Me.TabPage05.Controls.Add(Me.btnNotifyWnd_Show)
        Me.TabPage05.Controls.Add(Me.btnNotifyWnd_ChangeImage)
        Me.TabPage05.Controls.Add(Me.Label4)
        Me.TabPage05.Controls.Add(Me.Label3)
        Me.TabPage05.Controls.Add(Me.cbxNotifyWnd_SnapScreen)
        Me.TabPage05.Controls.Add(Me.Label2)
        Me.TabPage05.Location = New System.Drawing.Point(4, 38)
        Me.TabPage05.Name = "TabPage05"
        Me.TabPage05.Size = New System.Drawing.Size(488, 286)
        Me.TabPage05.TabIndex = 2
        Me.TabPage05.Text = "通知ウィンドウ"
        '
        'chkNotifyWnd_BorderStyle
        '
        Me.chkNotifyWnd_BorderStyle.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkNotifyWnd_BorderStyle.Location = New System.Drawing.Point(152, 200)
        Me.chkNotifyWnd_BorderStyle.Name = "chkNotifyWnd_BorderStyle"
        Me.chkNotifyWnd_BorderStyle.Size = New System.Drawing.Size(128, 16)
        Me.chkNotifyWnd_BorderStyle.TabIndex = 21
        Me.chkNotifyWnd_BorderStyle.Text = "境界線を表示する"
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(56, 200)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(88, 16)
        Me.Label20.TabIndex = 20
        Me.Label20.Text = "境界線"
        '
        'chkNotifyWnd_UseTransparency
        '
        Me.chkNotifyWnd_UseTransparency.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkNotifyWnd_UseTransparency.Location = New System.Drawing.Point(152, 168)
        Me.chkNotifyWnd_UseTransparency.Name = "chkNotifyWnd_UseTransparency"
        Me.chkNotifyWnd_UseTransparency.Size = New System.Drawing.Size(104, 16)
        Me.chkNotifyWnd_UseTransparency.TabIndex = 19
        Me.chkNotifyWnd_UseTransparency.Text = "透過表示にする"
        '
        'btnNotifyWnd_ChangeTransparencyColor
        '
        Me.btnNotifyWnd_ChangeTransparencyColor.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnNotifyWnd_ChangeTransparencyColor.Location = New System.Drawing.Point(288, 168)
        Me.btnNotifyWnd_ChangeTransparencyColor.Name = "btnNotifyWnd_ChangeTransparencyColor"
        Me.btnNotifyWnd_ChangeTransparencyColor.Size = New System.Drawing.Size(112, 24)
        Me.btnNotifyWnd_ChangeTransparencyColor.TabIndex = 18
        Me.btnNotifyWnd_ChangeTransparencyColor.Text = "透過色の設定..."
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(56, 168)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(80, 16)
        Me.Label19.TabIndex = 17
        Me.Label19.Text = "透過表示"
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(56, 136)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(64, 16)
        Me.Label16.TabIndex = 16
        Me.Label16.Text = "表示効果"
        '
        'chkNotifyWnd_UseFade
        '
        Me.chkNotifyWnd_UseFade.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkNotifyWnd_UseFade.Location = New System.Drawing.Point(152, 136)
        Me.chkNotifyWnd_UseFade.Name = "chkNotifyWnd_UseFade"
        Me.chkNotifyWnd_UseFade.Size = New System.Drawing.Size(96, 16)
        Me.chkNotifyWnd_UseFade.TabIndex = 15
        Me.chkNotifyWnd_UseFade.Text = "フェード"
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(272, 56)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(80, 16)
        Me.Label17.TabIndex = 14
        Me.Label17.Text = "プレビュー"
        '
        'picNotifyWnd_BackgroundImage
        '
        Me.picNotifyWnd_BackgroundImage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picNotifyWnd_BackgroundImage.Location = New System.Drawing.Point(272, 72)
        Me.picNotifyWnd_BackgroundImage.Name = "picNotifyWnd_BackgroundImage"
        Me.picNotifyWnd_BackgroundImage.Size = New System.Drawing.Size(80, 72)
        Me.picNotifyWnd_BackgroundImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picNotifyWnd_BackgroundImage.TabIndex = 13
        Me.picNotifyWnd_BackgroundImage.TabStop = False
        '
        'txtNotifyWnd_ShowWaitTime
        '
        Me.txtNotifyWnd_ShowWaitTime.Location = New System.Drawing.Point(296, 248)
        Me.txtNotifyWnd_ShowWaitTime.Name = "txtNotifyWnd_ShowWaitTime"
        Me.txtNotifyWnd_ShowWaitTime.Size = New System.Drawing.Size(56, 19)
        Me.txtNotifyWnd_ShowWaitTime.TabIndex = 5
        Me.txtNotifyWnd_ShowWaitTime.Text = "0"
        Me.txtNotifyWnd_ShowWaitTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chkNotifyWnd_AutoShow
        '
        Me.chkNotifyWnd_AutoShow.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkNotifyWnd_AutoShow.Location = New System.Drawing.Point(24, 24)
        Me.chkNotifyWnd_AutoShow.Name = "chkNotifyWnd_AutoShow"
        Me.chkNotifyWnd_AutoShow.Size = New System.Drawing.Size(328, 16)
        Me.chkNotifyWnd_AutoShow.TabIndex = 12
        Me.chkNotifyWnd_AutoShow.Text = "新着メールを確認したら自動的に通知ウィンドウを表示する"
        '
        'chkNotifyWnd_AutoHideen
        '
        Me.chkNotifyWnd_AutoHideen.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkNotifyWnd_AutoHideen.Location = New System.Drawing.Point(152, 248)
        Me.chkNotifyWnd_AutoHideen.Name = "chkNotifyWnd_AutoHideen"
        Me.chkNotifyWnd_AutoHideen.Size = New System.Drawing.Size(152, 16)
        Me.chkNotifyWnd_AutoHideen.TabIndex = 11
        Me.chkNotifyWnd_AutoHideen.Text = "自動的に非表示にする"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(352, 256)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(112, 16)
        Me.Label11.TabIndex = 10
        Me.Label11.Text = "秒後に非表示にする"
        '
        'btnNotifyWnd_Show
        '
        Me.btnNotifyWnd_Show.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnNotifyWnd_Show.Location = New System.Drawing.Point(368, 72)
        Me.btnNotifyWnd_Show.Name = "btnNotifyWnd_Show"
        Me.btnNotifyWnd_Show.Size = New System.Drawing.Size(88, 72)
        Me.btnNotifyWnd_Show.TabIndex = 9
        Me.btnNotifyWnd_Show.Text = "通知ウィンドウの表示テスト"
        '
        'btnNotifyWnd_ChangeImage
        '
        Me.btnNotifyWnd_ChangeImage.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnNotifyWnd_ChangeImage.Location = New System.Drawing.Point(144, 56)
        Me.btnNotifyWnd_ChangeImage.Name = "btnNotifyWnd_ChangeImage"
        Me.btnNotifyWnd_ChangeImage.Size = New System.Drawing.Size(104, 24)
        Me.btnNotifyWnd_ChangeImage.TabIndex = 8
        Me.btnNotifyWnd_ChangeImage.Text = "イメージの変更..."
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(56, 56)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(80, 16)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "表示イメージ"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(56, 248)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(104, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "表示待機時間"
        '
        'cbxNotifyWnd_SnapScreen
        '
        Me.cbxNotifyWnd_SnapScreen.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxNotifyWnd_SnapScreen.Location = New System.Drawing.Point(144, 96)
        Me.cbxNotifyWnd_SnapScreen.Name = "cbxNotifyWnd_SnapScreen"
        Me.cbxNotifyWnd_SnapScreen.Size = New System.Drawing.Size(112, 20)
        Me.cbxNotifyWnd_SnapScreen.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(56, 96)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(96, 16)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "表示位置"
        '
        'TabPage06
        '
        Me.TabPage06.Controls.Add(Me.lvwFont)
        Me.TabPage06.Controls.Add(Me.btnFont_ChangeBackgroundColor)
        Me.TabPage06.Controls.Add(Me.Label6)
        Me.TabPage06.Controls.Add(Me.picFont_Preview)
        Me.TabPage06.Controls.Add(Me.btnFont_ChangeFont)
        Me.TabPage06.Controls.Add(Me.Label5)
        Me.TabPage06.Location = New System.Drawing.Point(4, 38)
        Me.TabPage06.Name = "TabPage06"
        Me.TabPage06.Size = New System.Drawing.Size(488, 286)
        Me.TabPage06.TabIndex = 4
        Me.TabPage06.Text = "フォントと色"
        '
        'lvwFont
        '
        Me.lvwFont.Location = New System.Drawing.Point(16, 40)
        Me.lvwFont.Name = "lvwFont"
        Me.lvwFont.Size = New System.Drawing.Size(272, 168)
        Me.lvwFont.TabIndex = 6
        '
        'btnFont_ChangeBackgroundColor
        '
        Me.btnFont_ChangeBackgroundColor.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnFont_ChangeBackgroundColor.Location = New System.Drawing.Point(320, 80)
        Me.btnFont_ChangeBackgroundColor.Name = "btnFont_ChangeBackgroundColor"
        Me.btnFont_ChangeBackgroundColor.Size = New System.Drawing.Size(112, 24)
        Me.btnFont_ChangeBackgroundColor.TabIndex = 5
        Me.btnFont_ChangeBackgroundColor.Text = "背景色の変更..."
        '
        'Label6
        '
        Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label6.Location = New System.Drawing.Point(296, 128)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(168, 16)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "プレビュー"
        '
        'picFont_Preview
        '
        Me.picFont_Preview.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picFont_Preview.Location = New System.Drawing.Point(296, 144)
        Me.picFont_Preview.Name = "picFont_Preview"
        Me.picFont_Preview.Size = New System.Drawing.Size(168, 64)
        Me.picFont_Preview.TabIndex = 3
        Me.picFont_Preview.TabStop = False
        '
        'btnFont_ChangeFont
        '
        Me.btnFont_ChangeFont.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnFont_ChangeFont.Location = New System.Drawing.Point(320, 40)
        Me.btnFont_ChangeFont.Name = "btnFont_ChangeFont"
        Me.btnFont_ChangeFont.Size = New System.Drawing.Size(112, 24)
        Me.btnFont_ChangeFont.TabIndex = 2
        Me.btnFont_ChangeFont.Text = "フォントの変更..."
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(16, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(184, 16)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "フォントを変更する項目"
        '
        'TabPage07
        '
        Me.TabPage07.Controls.Add(Me.btnIcon_ChangeFile)
        Me.TabPage07.Controls.Add(Me.Label7)
        Me.TabPage07.Controls.Add(Me.lvwIcon)
        Me.TabPage07.Location = New System.Drawing.Point(4, 38)
        Me.TabPage07.Name = "TabPage07"
        Me.TabPage07.Size = New System.Drawing.Size(488, 286)
        Me.TabPage07.TabIndex = 5
        Me.TabPage07.Text = "アイコン"
        '
        'btnIcon_ChangeFile
        '
        Me.btnIcon_ChangeFile.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnIcon_ChangeFile.Location = New System.Drawing.Point(328, 216)
        Me.btnIcon_ChangeFile.Name = "btnIcon_ChangeFile"
        Me.btnIcon_ChangeFile.Size = New System.Drawing.Size(112, 24)
        Me.btnIcon_ChangeFile.TabIndex = 2
        Me.btnIcon_ChangeFile.Text = "アイコンの変更..."
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(16, 24)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(176, 16)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "アイコンを変更する項目"
        '
        'lvwIcon
        '
        Me.lvwIcon.Location = New System.Drawing.Point(16, 40)
        Me.lvwIcon.Name = "lvwIcon"
        Me.lvwIcon.Size = New System.Drawing.Size(448, 168)
        Me.lvwIcon.TabIndex = 0
        '
        'TabPage08
        '
        Me.TabPage08.Controls.Add(Me.chkSound_AutoPlay)
        Me.TabPage08.Controls.Add(Me.btnSound_Stop)
        Me.TabPage08.Controls.Add(Me.btnSound_Play)
        Me.TabPage08.Controls.Add(Me.btnSound_ChangeFile)
        Me.TabPage08.Controls.Add(Me.Label18)
        Me.TabPage08.Controls.Add(Me.lvwSound)
        Me.TabPage08.Location = New System.Drawing.Point(4, 38)
        Me.TabPage08.Name = "TabPage08"
        Me.TabPage08.Size = New System.Drawing.Size(488, 286)
        Me.TabPage08.TabIndex = 8
        Me.TabPage08.Text = "サウンド"
        '
        'chkSound_AutoPlay
        '
        Me.chkSound_AutoPlay.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSound_AutoPlay.Location = New System.Drawing.Point(16, 24)
        Me.chkSound_AutoPlay.Name = "chkSound_AutoPlay"
        Me.chkSound_AutoPlay.Size = New System.Drawing.Size(240, 16)
        Me.chkSound_AutoPlay.TabIndex = 8
        Me.chkSound_AutoPlay.Text = "サウンドを再生する"
        '
        'btnSound_Stop
        '
        Me.btnSound_Stop.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSound_Stop.Location = New System.Drawing.Point(104, 216)
        Me.btnSound_Stop.Name = "btnSound_Stop"
        Me.btnSound_Stop.Size = New System.Drawing.Size(56, 24)
        Me.btnSound_Stop.TabIndex = 7
        Me.btnSound_Stop.Text = "停止"
        '
        'btnSound_Play
        '
        Me.btnSound_Play.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSound_Play.Location = New System.Drawing.Point(32, 216)
        Me.btnSound_Play.Name = "btnSound_Play"
        Me.btnSound_Play.Size = New System.Drawing.Size(56, 24)
        Me.btnSound_Play.TabIndex = 6
        Me.btnSound_Play.Text = "再生"
        '
        'btnSound_ChangeFile
        '
        Me.btnSound_ChangeFile.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSound_ChangeFile.Location = New System.Drawing.Point(328, 216)
        Me.btnSound_ChangeFile.Name = "btnSound_ChangeFile"
        Me.btnSound_ChangeFile.Size = New System.Drawing.Size(112, 24)
        Me.btnSound_ChangeFile.TabIndex = 5
        Me.btnSound_ChangeFile.Text = "サウンドの変更..."
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(16, 56)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(176, 16)
        Me.Label18.TabIndex = 4
        Me.Label18.Text = "サウンドを変更する項目"
        '
        'lvwSound
        '
        Me.lvwSound.Location = New System.Drawing.Point(16, 72)
        Me.lvwSound.Name = "lvwSound"
        Me.lvwSound.Size = New System.Drawing.Size(448, 136)
        Me.lvwSound.TabIndex = 3
        '
        'TabPage09
        '
        Me.TabPage09.Controls.Add(Me.chkNotifyBalloon_Use)
        Me.TabPage09.Location = New System.Drawing.Point(4, 38)
        Me.TabPage09.Name = "TabPage09"
        Me.TabPage09.Size = New System.Drawing.Size(488, 286)
        Me.TabPage09.TabIndex = 9
        Me.TabPage09.Text = "バルーン"
        '
        'chkNotifyBalloon_Use
        '
        Me.chkNotifyBalloon_Use.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkNotifyBalloon_Use.Location = New System.Drawing.Point(24, 24)
        Me.chkNotifyBalloon_Use.Name = "chkNotifyBalloon_Use"
        Me.chkNotifyBalloon_Use.Size = New System.Drawing.Size(360, 16)
        Me.chkNotifyBalloon_Use.TabIndex = 1
        Me.chkNotifyBalloon_Use.Text = "バルーン通知を使用する"
        '
        'TabPage10
        '
        Me.TabPage10.Controls.Add(Me.chkNotifyLED_Use)
        Me.TabPage10.Controls.Add(Me.Label22)
        Me.TabPage10.Controls.Add(Me.cmbNotifyLED_Pattern)
        Me.TabPage10.Controls.Add(Me.Label21)
        Me.TabPage10.Location = New System.Drawing.Point(4, 38)
        Me.TabPage10.Name = "TabPage10"
        Me.TabPage10.Size = New System.Drawing.Size(488, 286)
        Me.TabPage10.TabIndex = 6
        Me.TabPage10.Text = "LED"
        '
        'chkNotifyLED_Use
        '
        Me.chkNotifyLED_Use.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkNotifyLED_Use.Location = New System.Drawing.Point(24, 24)
        Me.chkNotifyLED_Use.Name = "chkNotifyLED_Use"
        Me.chkNotifyLED_Use.Size = New System.Drawing.Size(360, 16)
        Me.chkNotifyLED_Use.TabIndex = 0
        Me.chkNotifyLED_Use.Text = "新着メールを確認したらキーボードのLEDで通知する"
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(48, 40)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(288, 16)
        Me.Label22.TabIndex = 3
        Me.Label22.Text = "※メインウィンドウが表示されているときは処理しません"
        '
        'cmbNotifyLED_Pattern
        '
        Me.cmbNotifyLED_Pattern.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNotifyLED_Pattern.Location = New System.Drawing.Point(184, 64)
        Me.cmbNotifyLED_Pattern.Name = "cmbNotifyLED_Pattern"
        Me.cmbNotifyLED_Pattern.Size = New System.Drawing.Size(240, 20)
        Me.cmbNotifyLED_Pattern.TabIndex = 2
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(72, 64)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(104, 16)
        Me.Label21.TabIndex = 1
        Me.Label21.Text = "表示パターン"
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(272, 352)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(96, 24)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(384, 352)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(96, 24)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "キャンセル"
        '
        'iglIcon
        '
        Me.iglIcon.ImageSize = New System.Drawing.Size(16, 16)
        Me.iglIcon.TransparentColor = System.Drawing.Color.Transparent
        '
        'frmDlgSetting
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(514, 384)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDlgSetting"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "オプション"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage01.ResumeLayout(False)
        Me.TabPage02.ResumeLayout(False)
        Me.TabPage03.ResumeLayout(False)
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage04.ResumeLayout(False)
        Me.TabPage05.ResumeLayout(False)
        Me.TabPage06.ResumeLayout(False)
        Me.TabPage07.ResumeLayout(False)
        Me.TabPage08.ResumeLayout(False)
        Me.TabPage09.ResumeLayout(False)
        Me.TabPage10.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
