' Implements the settings dialog, which copies the global g_AppSettings into its controls on Load
' and writes them back only when OK succeeds. The font, icon and sound list views hold their
' working values in item Tags and sub-item text, and btnOK_Click reads them back by fixed item
' index or by item label. Enable/disable helpers (the Set* routines) run from the check-box events
' and once at the end of Load to keep dependent controls in step. While the dialog is open,
' g_FormNotify is put into a temporary-settings mode so the preview button can show it with
' unsaved values, and Closing undoes that.
Option Explicit On
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports Always2.modGlobal
Imports Always2.modSaveSettings

Public Class frmDlgSetting
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' These labels are both the lvwFont item texts added in Load and the Select Case keys in
  ''' btnOK_Click, so an item is matched by label rather than position; both places must keep using
  ''' the same constant.
  ''' </summary>
  Private Const MAINWINDOW_MAILLIST As String = "メインウィンドウ - メールリスト"
  Private Const MAINWINDOW_LOG As String = "メインウィンドウ - 通信ログ"
  Private Const MAINWINDOW_TAB As String = "メインウィンドウ - タブ"
  Private Const MAINWINDOW_STATUSBAR As String = "メインウィンドウ - ステータスバー"
  Private Const PREVIEWWINDOW_FIXED As String = "プレビューウィンドウ - 等幅フォント"
  Private Const PREVIEWWINDOW_UNFIXED As String = "プレビューウィンドウ - 非等幅フォント"

#Region "ボタンアクション"

  ''' <summary>
  ''' Builds a new settings object from the controls and replaces g_AppSettings only when every step
  ''' succeeds.
  ''' </summary>
  Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
    Dim Setting As New CAppSettings()
    Dim i, hour, min, sec As Integer
    Dim ListItem As CAppSettings.FontAndColor
    Dim Information As String

    ' Works on a clone so that a conversion failure part-way through leaves g_AppSettings exactly
    ' as it was.
    Setting = CType(g_AppSettings.Clone(), CAppSettings)

    Try
      ' Information tracks the section being read so the error message can name it; it is not
      ' updated after the notify-window section, so failures in the sound, icon or LED reads are
      ' also reported as that section.
      Information = "メールチェック"

      ' The combo items were filled with 0..24 and 0..59 in order, so each SelectedIndex equals
      ' the number shown.
      hour = cbxMailCheck_IntervalHour.SelectedIndex
      min = cbxMailCheck_IntervalMinutes.SelectedIndex
      sec = cbxMailCheck_IntervalSeconds.SelectedIndex

      ' Total seconds; e.g. 1 h, 30 min, 0 s gives 3600 + 1800 + 0 = 5400.
      Setting.MailCheck_Interval = hour * 60 * 60 + min * 60 + sec
      ' Auto check is forced off when the interval is zero, even if the box is ticked.
      Setting.MailCheck_Auto = chkMailCheck_Auto.Checked And Setting.MailCheck_Interval > 0
      Setting.DeleteMailToMailCheck = chkDeleteMailToMailCheck.Checked

      Information = "スタートアップ"

      Setting.Startup_MailCheck = chkStartup_MailCheck.Checked
      Setting.Startup_Minimized = chkStartup_Minimized.Checked

      Information = "メインウィンドウ"

      Setting.MainWindow_SaveBounds = chkMainWnd_WindowSaveBounds.Checked
      Setting.Logger_POP_OutputFile = chkMainWnd_SaveLog.Checked
      Setting.MainWindow_MailList_Back_Alpha = TrackBar1.Value
      Setting.MainWindow_MailList_UseBackgroundImage = chkMainWnd_MailList_UseBackgroundImage.Checked
      Setting.MainWindow_MailList_BackgroundImage = btnMainWnd_MailList_BackgroundImage.Tag
      Setting.MainWindow_SnapOnScreenEdge = chkMainWnd_SnapOnScreenEdge.Checked
      Setting.MainWindow_AutoShow = chkMainWnd_AutoShow.Checked

      Information = "プレビューウィンドウ"

      Setting.PreviewWindow_SaveBounds = chkPreviewWnd_WindowSaveBounds.Checked
      Setting.PreviewWindow_Attachments_AutoShowImage = chkPreviewWnd_AttachAutoShowImage.Checked
      Setting.PreviewWindow_VirusFileShowMessage = chkPreviewWnd_Virus.Checked

      Information = "通知ウィンドウ"

      Setting.NotifyWindow_AutoShow = chkNotifyWnd_AutoShow.Checked
      Setting.NotifyWindow_SnapScreen = cbxNotifyWnd_SnapScreen.SelectedIndex
      Setting.NotifyWindow_UseAutoHideen = chkNotifyWnd_AutoHideen.Checked
      ' The text box holds seconds and the setting milliseconds, so "5" becomes 5000; non-numeric
      ' text makes CInt throw and lands in the Catch.
      Setting.NotifyWindow_WaitTime = CInt(txtNotifyWnd_ShowWaitTime.Text) * 1000
      Setting.NotifyWindow_BackgroundImage = btnNotifyWnd_ChangeImage.Tag
      If chkNotifyWnd_UseFade.Checked = False Then
        Setting.NotifyWindow_ShowEffect = CAppSettings.ENUM_NOTIFY_SHOW_EFFECT.POPUP
      Else
        Setting.NotifyWindow_ShowEffect = CAppSettings.ENUM_NOTIFY_SHOW_EFFECT.FADEPOPUP
      End If
      Setting.NotifyWindow_UseTransparencyColor = chkNotifyWnd_UseTransparency.Checked
      Setting.NotifyWindow_TransparencyColor = btnNotifyWnd_ChangeTransparencyColor.Tag
      ' Stored as the integer value of a FormBorderStyle; Load maps it back to the check box by
      ' testing against zero.
      Setting.NotifyWindow_BorderStyle = Me.CheckToBorderStyle(chkNotifyWnd_BorderStyle.Checked)

      Setting.Sound_Play = chkSound_AutoPlay.Checked
      ' Only the single sound row added in Load exists, so item 0 is the new-mail sound.
      Setting.Sound_UseNewMail = lvwSound.Items(0).Checked
      Setting.Sound_NewMail = lvwSound.Items(0).SubItems(1).Text

      ' Item indices 0 to 5 follow the order in which Setup_Icon adds the rows.
      Setting.Icon_Waiting = lvwIcon.Items(0).SubItems(1).Text
      Setting.Icon_Communication = lvwIcon.Items(1).SubItems(1).Text
      Setting.Icon_NewMail = lvwIcon.Items(2).SubItems(1).Text
      Setting.Icon_MailList_NewMail = lvwIcon.Items(3).SubItems(1).Text
      Setting.Icon_MailList_Attachment = lvwIcon.Items(4).SubItems(1).Text
      Setting.Icon_MailList_Priority = lvwIcon.Items(5).SubItems(1).Text

      Setting.NotifyBalloon_Use = chkNotifyBalloon_Use.Checked

      Setting.NotifyLED_Use = chkNotifyLED_Use.Checked
      Setting.NotifyLED_Pattern = cmbNotifyLED_Pattern.SelectedIndex

      Information = "フォントと背景色"
      ' Each row's Tag holds the FontAndColor edited by the font and colour buttons; colours are
      ' saved as ARGB integers.
      For i = 0 To lvwFont.Items.Count - 1
        ListItem = CType(lvwFont.Items(i).Tag, CAppSettings.FontAndColor)

        Select Case lvwFont.Items(i).Text
          Case MAINWINDOW_MAILLIST
            Setting.MainWindow_MailList_Font = ListItem.Font
            Setting.MainWindow_MailList_Text_Color = ListItem.TextColor.ToArgb()
            Setting.MainWindow_MailList_Back_Color = ListItem.BackColor.ToArgb()
          Case MAINWINDOW_LOG
            Setting.MainWindow_Log_Font = ListItem.Font
            Setting.MainWindow_Log_Text_Color = ListItem.TextColor.ToArgb()
            Setting.MainWindow_Log_Back_Color = ListItem.BackColor.ToArgb()
          Case MAINWINDOW_TAB
            Setting.MainWindow_Tab_Font = ListItem.Font
          ' Tab and status-bar rows carry no colours (NoColor), so only the font is taken.
          Case MAINWINDOW_STATUSBAR
            Setting.MainWindow_Statusbar_Font = ListItem.Font
          Case PREVIEWWINDOW_FIXED
            Setting.PreviewWindow_Font = ListItem.Font
            Setting.PreviewWindow_Text_Color = ListItem.TextColor.ToArgb()
            Setting.PreviewWindow_Back_Color = ListItem.BackColor.ToArgb()
          ' The unfixed-preview row keeps only a font name; its size, style and colours live in
          ' the fixed-preview row.
          Case PREVIEWWINDOW_UNFIXED
            Setting.PreviewWindow_UnFixed_FontName = ListItem.FontName
        End Select
      Next

      ' Reached only when nothing above threw, so the global is replaced in one assignment.
      g_AppSettings = Setting

      Me.DialogResult = DialogResult.OK
      Me.Close()

    Catch
      ' The dialog stays open so the user can correct the field.
      MsgBox(Information & " の入力項目が不正です", MsgBoxStyle.Critical, "Error")
    End Try
  End Sub

  Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
    Me.DialogResult = DialogResult.Cancel
    Me.Close()
  End Sub

#End Region

#Region "フォーム"

  ''' <summary>
  ''' Fills list views and combo boxes, loads every control from g_AppSettings, then syncs enabled
  ''' states.
  ''' </summary>
  Private Sub frmDlgSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Dim i As Integer
    Dim lvwi As ListViewItem
    Dim ListItem As CAppSettings.FontAndColor
    Dim times() As Integer
    Dim Str(1) As String
    Dim cas As CAppSettings

    ' 通知ウィンドウバー有効
    g_FormNotify.TempSetting_Used = True

    ' スナップ切り替えセット
    cbxNotifyWnd_SnapScreen.Items.Add("左端")
    ' Item order 0 to 3 is the index stored in NotifyWindow_SnapScreen, so it must not be
    ' reordered.
    cbxNotifyWnd_SnapScreen.Items.Add("上端")
    cbxNotifyWnd_SnapScreen.Items.Add("右端")
    cbxNotifyWnd_SnapScreen.Items.Add("下端")

#Region "フォントと背景色 初期化"

    With lvwFont
      .HideSelection = False
      .MultiSelect = False
      .View = View.Details
      .HeaderStyle = ColumnHeaderStyle.Nonclickable
      .FullRowSelect = True

      ' ヘッダーの設定
      .Columns.Add("項目名", 240, HorizontalAlignment.Left)
    End With

    ' 自動幅にする
    lvwFont.Columns(0).Width = -2

    ' ボタンを無効化
    btnFont_ChangeFont.Enabled = False
    ' Both font buttons start disabled until a row is selected in lvwFont.
    btnFont_ChangeBackgroundColor.Enabled = False

#End Region

#Region "アイコン 初期化"

    With lvwIcon
      .HideSelection = False
      .MultiSelect = False
      .View = View.Details
      .HeaderStyle = ColumnHeaderStyle.Nonclickable
      .FullRowSelect = True

      iglIcon.ColorDepth = ColorDepth.Depth24Bit
      iglIcon.ImageSize = New Size(16, 16)
      ' Icons are drawn as 16x16 images; Setup_Icon fills this list.
      .SmallImageList = iglIcon

      ' ヘッダーの設定
      .Columns.Add("項目名", 180, HorizontalAlignment.Left)
      .Columns.Add("ファイルパス", 220, HorizontalAlignment.Left)
    End With

    ' ボタンを無効化
    btnIcon_ChangeFile.Enabled = False

#End Region

#Region "サウンド 初期化"

    With lvwSound
      .HideSelection = False
      .MultiSelect = False
      .View = View.Details
      .HeaderStyle = ColumnHeaderStyle.Nonclickable
      .FullRowSelect = True
      .CheckBoxes = True

      ' ヘッダーの設定
      .Columns.Add("項目名", 180, HorizontalAlignment.Left)
      .Columns.Add("ファイルパス", 220, HorizontalAlignment.Left)
    End With

    ' ボタンを無効化
    btnSound_ChangeFile.Enabled = False
    btnSound_Play.Enabled = False
    btnSound_Stop.Enabled = False

    ' With no sound device, the auto-play box is disabled, which through SetSound_Play also
    ' disables the whole sound list and its buttons.
    If (CPlaySound.DeviceCount() <= 0) Then
      chkSound_AutoPlay.Enabled = False
    End If

    chkSound_AutoPlay.Checked = g_AppSettings.Sound_Play

#End Region

    ' 透過度のスライダの最大値
    TrackBar1.Maximum = 255

#Region "バルーン通知"

    chkNotifyBalloon_Use.Checked = g_AppSettings.NotifyBalloon_Use

#End Region

#Region "LED通知"

    ' The position of each entry is the value saved as NotifyLED_Pattern.
    With cmbNotifyLED_Pattern
      .Items.Add("NumLock を点滅する")
      .Items.Add("CapsLock を点滅する")
      .Items.Add("ScrollLock を点滅する")
      .Items.Add("NumLock と CapsLock を点滅する")
      .Items.Add("NumLock と ScrollLock を点滅する")
      .Items.Add("CapsLock と ScrollLock を点滅する")
      .Items.Add("すべてを点滅する")
    End With

#End Region

#Region "メールチェックインターバル用コンボボックスセット"

    cas = g_AppSettings

    ' Index equals value here, which btnOK_Click relies on when reading SelectedIndex.
    For i = 0 To 24
      cbxMailCheck_IntervalHour.Items.Add(i)
    Next
    For i = 0 To 59
      cbxMailCheck_IntervalMinutes.Items.Add(i)
    Next
    For i = 0 To 59
      cbxMailCheck_IntervalSeconds.Items.Add(i)
    Next
    chkMailCheck_Auto.Checked = cas.MailCheck_Auto

    ' The returned array is used as hour, minute and second indices; an hour above 24 would exceed
    ' the combo range.
    times = ConvSecondToTimeIntegers(cas.MailCheck_Interval)

    cbxMailCheck_IntervalHour.SelectedIndex = times(0)
    cbxMailCheck_IntervalMinutes.SelectedIndex = times(1)
    cbxMailCheck_IntervalSeconds.SelectedIndex = times(2)

#End Region

#Region "メールチェック"

    chkDeleteMailToMailCheck.Checked = cas.DeleteMailToMailCheck

#End Region

#Region "スタートアップ"

    chkStartup_MailCheck.Checked = cas.Startup_MailCheck
    chkStartup_Minimized.Checked = cas.Startup_Minimized

#End Region

#Region "メインウィンドウ"

    chkMainWnd_WindowSaveBounds.Checked = cas.MainWindow_SaveBounds
    chkMainWnd_SaveLog.Checked = cas.Logger_POP_OutputFile

    btnMainWnd_MailList_BackgroundImage.Tag = cas.MainWindow_MailList_BackgroundImage
    chkMainWnd_MailList_UseBackgroundImage.Checked = cas.MainWindow_MailList_UseBackgroundImage
    ' TrackBar1.Maximum was set to 255 above, so a stored alpha up to 255 fits.
    TrackBar1.Value = cas.MainWindow_MailList_Back_Alpha
    chkMainWnd_SnapOnScreenEdge.Checked = cas.MainWindow_SnapOnScreenEdge
    chkMainWnd_AutoShow.Checked = cas.MainWindow_AutoShow

#End Region

#Region "プレビューウィンドウ"

    chkPreviewWnd_WindowSaveBounds.Checked = cas.PreviewWindow_SaveBounds
    chkPreviewWnd_AttachAutoShowImage.Checked = cas.PreviewWindow_Attachments_AutoShowImage
    chkPreviewWnd_Virus.Checked = cas.PreviewWindow_VirusFileShowMessage

#End Region

#Region "通知ウィンドウ"

    chkNotifyWnd_AutoShow.Checked = cas.NotifyWindow_AutoShow
    cbxNotifyWnd_SnapScreen.SelectedIndex = cas.NotifyWindow_SnapScreen
    chkNotifyWnd_AutoHideen.Checked = cas.NotifyWindow_UseAutoHideen
    ' Milliseconds back to whole seconds for editing.
    txtNotifyWnd_ShowWaitTime.Text = CStr(CInt(g_AppSettings.NotifyWindow_WaitTime / 1000))
    btnNotifyWnd_ChangeImage.Tag = g_AppSettings.NotifyWindow_BackgroundImage
    chkNotifyWnd_UseFade.Checked = g_AppSettings.NotifyWindow_ShowEffect = CAppSettings.ENUM_NOTIFY_SHOW_EFFECT.FADEPOPUP
    chkNotifyWnd_UseTransparency.Checked = g_AppSettings.NotifyWindow_UseTransparencyColor
    btnNotifyWnd_ChangeTransparencyColor.Tag = g_AppSettings.NotifyWindow_TransparencyColor
    chkNotifyWnd_BorderStyle.Checked = g_AppSettings.NotifyWindow_BorderStyle <> 0

#End Region

#Region "フォントと背景色 セット"

    ' Six rows are added in a fixed order; font and colour handlers address rows 4 and 5 by index,
    ' so this order is part of their contract.
    ListItem = New CAppSettings.FontAndColor()

    ListItem.Font = cas.MainWindow_MailList_Font
    ListItem.TextColor = Color.FromArgb(cas.MainWindow_MailList_Text_Color)
    ListItem.BackColor = Color.FromArgb(cas.MainWindow_MailList_Back_Color)

    lvwFont.Items.Add(MAINWINDOW_MAILLIST).Tag = ListItem

    ListItem = New CAppSettings.FontAndColor()

    ListItem.Font = cas.MainWindow_Log_Font
    ListItem.TextColor = Color.FromArgb(cas.MainWindow_Log_Text_Color)
    ListItem.BackColor = Color.FromArgb(cas.MainWindow_Log_Back_Color)

    lvwFont.Items.Add(MAINWINDOW_LOG).Tag = ListItem

    ListItem = New CAppSettings.FontAndColor()

    ' NoColor marks rows whose colours are not edited: the background button is disabled and the
    ' preview uses system colours.
    ListItem.NoColor = True
    ListItem.Font = cas.MainWindow_Tab_Font

    lvwFont.Items.Add(MAINWINDOW_TAB).Tag = ListItem

    ListItem = New CAppSettings.FontAndColor()

    ListItem.NoColor = True
    ListItem.Font = cas.MainWindow_Statusbar_Font

    lvwFont.Items.Add(MAINWINDOW_STATUSBAR).Tag = ListItem

    ListItem = New CAppSettings.FontAndColor()

    ListItem.Font = cas.PreviewWindow_Font
    ListItem.TextColor = Color.FromArgb(cas.PreviewWindow_Text_Color)
    ListItem.BackColor = Color.FromArgb(cas.PreviewWindow_Back_Color)

    lvwFont.Items.Add(PREVIEWWINDOW_FIXED).Tag = ListItem

    ' Only FontName is set on this row; its non-empty FontName is what the font button uses to
    ' recognise it.
    ListItem = New CAppSettings.FontAndColor()

    ListItem.FontName = cas.PreviewWindow_UnFixed_FontName

    lvwFont.Items.Add(PREVIEWWINDOW_UNFIXED).Tag = ListItem

#End Region

    ' アイコンウィンドウのセットアップ
    Setup_Icon()

#Region "サウンドのセット"
    With g_AppSettings
      ' The Checked flag of this row is saved as Sound_UseNewMail.
      lvwSound.Items.Add(New ListViewItem(New String() {"新着メール", .Sound_NewMail})).Checked = .Sound_UseNewMail
    End With

    ' 幅の調整
    lvwSound.Columns(1).Width = -2
#End Region

    chkNotifyLED_Use.Checked = g_AppSettings.NotifyLED_Use
    cmbNotifyLED_Pattern.SelectedIndex = g_AppSettings.NotifyLED_Pattern

    cas = Nothing


    ' 状態を更新
    SetMailCheck_Auto()
    ' Run explicitly after all values are loaded so enabled states reflect the final values,
    ' whatever order the change events fired in while loading.
    SetMainWnd_MailList_UseBackgroundImage()
    SetNotifyWnd_AutoHideen()
    SetNotifyWnd_AutoShow()
    SetNotifyWnd_TransparencyColor()
    SetSound_Play()
    SetNotifyLED()

    Call VisualStyleTabControl(TabControl1)
  End Sub

  ''' <summary>
  ''' Runs for OK, Cancel and the window close box alike, so the notify window always leaves
  ''' temporary mode.
  ''' </summary>
  Private Sub frmDlgSetting_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
    ' 通知ウィンドウバー非表示
    g_FormNotify.Hide()
    g_FormNotify.TempSetting_Used = False
  End Sub

#End Region

#Region "サブルーチン"

#Region "UserInterface"

#Region "変更状態"

  ''' <summary>
  ''' メールチェックの変更時のイベント
  ''' </summary>
  Private Sub chkMailCheck_Auto_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMailCheck_Auto.CheckStateChanged
    SetMailCheck_Auto() ' メールチェック部分の状態更新
  End Sub

  ''' <summary>
  ''' 通知ウィンドウの変更時のイベント
  ''' </summary>
  Private Sub chkNotifyWnd_AutoShow_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkNotifyWnd_AutoShow.CheckStateChanged
    SetNotifyWnd_AutoShow() ' 通知ウィンドウ部分の状態更新
  End Sub

  ''' <summary>
  ''' 通知ウィンドウの自動閉じ
  ''' </summary>
  Private Sub chkNotifyWnd_AutoHideen_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkNotifyWnd_AutoHideen.CheckStateChanged
    SetNotifyWnd_AutoHideen() ' 通知ウィンドウ自動閉じ部分の状態更新
  End Sub

  ''' <summary>
  ''' メインウィンドウのメールリストの背景イメージを使用するの状態が変更された時のイベント
  ''' </summary>
  Private Sub chkMainWnd_MailList_UseBackgroundImage_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMainWnd_MailList_UseBackgroundImage.CheckStateChanged
    SetMainWnd_MailList_UseBackgroundImage()
  End Sub

  ''' <summary>
  ''' Ticking transparency only enables the colour button if auto-show is also ticked.
  ''' </summary>
  Private Sub chkNotifyWnd_UseTransparency_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkNotifyWnd_UseTransparency.CheckStateChanged
    SetNotifyWnd_TransparencyColor() ' 透過色の状態更新
  End Sub

  Private Sub lvwSound_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwSound.SelectedIndexChanged
    SetSound_SelChange() ' 選択項目が変わったら状態を更新
  End Sub

  ''' <summary>
  ''' Both the checked and the enabled state of the auto-play box feed SetSound_Play, hence the two
  ''' handlers.
  ''' </summary>
  Private Sub chkSound_AutoPlay_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSound_AutoPlay.CheckedChanged
    SetSound_Play() ' サウンドの状態更新
  End Sub

  Private Sub chkSound_AutoPlay_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSound_AutoPlay.EnabledChanged
    SetSound_Play() ' サウンドの状態更新
  End Sub

  Private Sub chkNotifyLED_Use_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkNotifyLED_Use.CheckedChanged
    SetNotifyLED()
  End Sub

#End Region

#Region "ダイヤログ"

  ''' <summary>
  ''' Opens a FontDialog for the selected row; the fixed-preview row (4) and unfixed row (5) share
  ''' size, style and colours through row 4.
  ''' </summary>
  Private Sub btnFont_ChangeFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFont_ChangeFont.Click

    Dim cd As New FontDialog()
    Dim fontVirtual As Font
    Dim fnt As Font
    Dim CheckFont As Font
    Dim fc As CAppSettings.FontAndColor

    fc = CType(lvwFont.SelectedItems(0).Tag, CAppSettings.FontAndColor)

    ' Only the unfixed row has a FontName, so the dialog is seeded with its name and row 4's size,
    ' style and text colour.
    If fc.FontName <> "" Then
      ' 座標プレビューの場合
      fnt = CType(lvwFont.Items(4).Tag(), CAppSettings.FontAndColor).Font.CreateFont()
      fontVirtual = New Font(fc.FontName, fnt.Size, fnt.Style)
      cd.Font = fontVirtual
      cd.Color = CType(lvwFont.Items(4).Tag(), CAppSettings.FontAndColor).TextColor
    Else
      cd.Font = fc.Font.CreateFont()
      cd.Color = fc.TextColor
    End If

    ' The fixed-preview row is limited to fixed-pitch fonts.
    If lvwFont.SelectedItems(0).Index = 4 Then
      cd.FixedPitchOnly = True
    End If

    If fc.NoColor = False Then
      cd.ShowColor = True
    End If

    If cd.ShowDialog() = DialogResult.OK Then
      ' For row 5 only the chosen name stays on row 5; the chosen size, style and colour go into a
      ' new object for row 4 that keeps row 4's font name and background colour.
      If fc.FontName <> "" Then
        ' 座標プレビューの場合
        fc.FontName = cd.Font.Name
        Dim newFC As New CAppSettings.FontAndColor()
        CheckFont = CType(cd.Font.Clone(), Font)
        newFC.Font.SetFont(fnt.Name, CheckFont.Size, CheckFont.Style)
        newFC.TextColor = cd.Color
        newFC.BackColor = CType(lvwFont.Items(4).Tag(), CAppSettings.FontAndColor).BackColor
        lvwFont.Items(4).Tag = newFC
      Else
        fc.Font.SetFont(cd.Font)
        fc.TextColor = cd.Color
        lvwFont.SelectedItems(0).Tag = fc
      End If

      ' Repaints the preview, which picFont_Preview_Paint draws from the updated Tags.
      picFont_Preview.Refresh()
    End If
  End Sub

  ''' <summary>
  ''' プレビューテキスト描画
  ''' </summary>
  Sub DrawPreview_FontAndBackgroundColor(ByRef g As Graphics, ByVal fc As CAppSettings.FontAndColor)
    Try
      If fc IsNot Nothing Then
        Dim Text As String = "123 ABC 日本語"
        Dim Size As SizeF = g.MeasureString(Text, fc.Font.CreateFont(), New SizeF(10000, 10000))
        Dim x As Integer = CType((picFont_Preview.Width - Size.Width) / 2, Integer)
        Dim y As Integer = CType((picFont_Preview.Height - Size.Height) / 2, Integer)

        If fc.NoColor = True Then
          g.Clear(SystemColors.Control)
          g.DrawString(Text, fc.Font.CreateFont(), New SolidBrush(SystemColors.ControlText), x, y)
        Else
          g.Clear(fc.BackColor)
          g.DrawString(Text, fc.Font.CreateFont(), New SolidBrush(fc.TextColor), x, y)
        End If

      End If
    Catch
    End Try
  End Sub

  ''' <summary>
  ''' Row 5 has no colours of its own, so editing its background edits row 4's object instead.
  ''' </summary>
  Private Sub btnFont_ChangeBackgroundColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFont_ChangeBackgroundColor.Click
    Dim cd As ColorDialog
    Dim fc As CAppSettings.FontAndColor

    fc = CType(lvwFont.SelectedItems(0).Tag, CAppSettings.FontAndColor)
    If lvwFont.SelectedItems(0).Index = 5 Then
      fc = CType(lvwFont.Items(4).Tag(), CAppSettings.FontAndColor)
    End If

    cd = New ColorDialog()
    cd.Color = fc.BackColor

    If cd.ShowDialog() = DialogResult.OK Then
      fc.BackColor = cd.Color

      If lvwFont.SelectedItems(0).Index = 5 Then
        lvwFont.Items(4).Tag = fc
      Else
        lvwFont.SelectedItems(0).Tag = fc
      End If

      picFont_Preview.Refresh()
    End If
  End Sub

  ''' <summary>
  ''' Lets the user pick an icon file for the selected row and shows it in the list.
  ''' </summary>
  Private Sub btnIcon_ChangeFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIcon_ChangeFile.Click
    Dim od As OpenFileDialog
    od = New OpenFileDialog()
    od.Filter = "アイコン (*.ico)|*.ico|すべてのファイル (*.*)|*.*"

    Try
      ' Seeds the dialog with the current path; any failure just leaves the file name empty.
      od.FileName = lvwIcon.SelectedItems(0).SubItems(1).Text
    Catch

    End Try

    If od.ShowDialog() = DialogResult.OK Then
      Try
        ' The path text is what btnOK_Click saves, and it is set before the bitmap load, so an
        ' unreadable file still changes the saved path but not the shown image.
        lvwIcon.SelectedItems(0).SubItems(1).Text = od.FileName
        lvwIcon.Columns(1).Width = -2
        ' Each pick appends a new image, and the row points at the last index; earlier images
        ' remain in the list.
        iglIcon.Images.Add(New Bitmap(od.FileName))
        lvwIcon.SelectedItems(0).ImageIndex = iglIcon.Images.Count - 1
      Catch

      End Try
    End If

    ' Called after every file dialog here, whether it was confirmed or not.
    CFile.DefaultDirectory()
  End Sub

  Private Sub btnSound_ChangeFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSound_ChangeFile.Click
    Dim od As OpenFileDialog
    od = New OpenFileDialog()
    od.Filter = "音声ファイル (*.wav)|*.wav|すべてのファイル (*.*)|*.*"

    Try
      od.FileName = lvwSound.SelectedItems(0).SubItems(1).Text
    Catch

    End Try

    If od.ShowDialog() = DialogResult.OK Then
      Try
        ' Only the path text changes; it is read back from SubItems(1) on OK.
        lvwSound.SelectedItems(0).SubItems(1).Text = od.FileName
        lvwSound.Columns(1).Width = -2
      Catch

      End Try
    End If

    CFile.DefaultDirectory()
  End Sub

  ''' <summary>
  ''' The button Tag holds the colour as an ARGB integer, both when loaded and when saved.
  ''' </summary>
  Private Sub btnNotifyWnd_ChangeTransparencyColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNotifyWnd_ChangeTransparencyColor.Click
    Dim cd = New ColorDialog()
    cd.Color = Color.FromArgb(CInt(btnNotifyWnd_ChangeTransparencyColor.Tag()))
    If cd.ShowDialog() = DialogResult.OK Then
      btnNotifyWnd_ChangeTransparencyColor.Tag = cd.Color.ToArgb()
    End If
  End Sub

#End Region

#Region "リストビュー選択変化"

  ''' <summary>
  ''' The font button needs only a selection; the background button also needs a row that has
  ''' colours.
  ''' </summary>
  Private Sub lvwFont_Items_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvwFont.SelectedIndexChanged
    Dim flg As Boolean

    flg = lvwFont.SelectedItems.Count > 0
    btnFont_ChangeFont.Enabled = flg
    If flg Then
      Dim fc As CAppSettings.FontAndColor = CType(lvwFont.SelectedItems(0).Tag, CAppSettings.FontAndColor)
      If fc.NoColor Then
        btnFont_ChangeBackgroundColor.Enabled = False
      Else
        btnFont_ChangeBackgroundColor.Enabled = flg
      End If
    Else
      btnFont_ChangeBackgroundColor.Enabled = flg
    End If

    picFont_Preview.Refresh()
  End Sub

  Private Sub lvwIcon_Items_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvwIcon.SelectedIndexChanged

    btnIcon_ChangeFile.Enabled = lvwIcon.SelectedItems.Count > 0

  End Sub

#End Region

#Region "ペイント"

  Private Sub picFont_Preview_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picFont_Preview.Paint
    Dim fc2 As CAppSettings.FontAndColor = Nothing

    If lvwFont.SelectedItems.Count <= 0 Then Exit Sub

    ' Row 5 is previewed with its own font name and row 4's size, style and colours.
    If lvwFont.SelectedItems(0).Index = 5 Then
      ' 座標プレビューの場合
      Dim fc As CAppSettings.FontAndColor = CType(lvwFont.SelectedItems(0).Tag, CAppSettings.FontAndColor)
      Dim fc1 As CAppSettings.FontAndColor = CType(lvwFont.Items(4).Tag, CAppSettings.FontAndColor)

      ' フォントの参照渡しを防ぐためコピーオブジェクト生成
      fc2 = New CAppSettings.FontAndColor
      fc2.Font.SetFont(fc.FontName, fc1.Font.Size, fc1.Font.Style)
      fc2.BackColor = fc1.BackColor
      fc2.TextColor = fc1.TextColor
    Else
      fc2 = CType(lvwFont.SelectedItems(0).Tag, CAppSettings.FontAndColor)
    End If

    ' プレビュー表示
    DrawPreview_FontAndBackgroundColor(e.Graphics, fc2)
  End Sub

  ''' <summary>
  ''' Previews the mail-list background: the image stretched to the box, then covered with the
  ''' mail-list background colour at the slider's alpha.
  ''' </summary>
  Private Sub picMainWnd_MailList_BackgroundImage_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picMainWnd_MailList_BackgroundImage.Paint
    If chkMainWnd_MailList_UseBackgroundImage.Checked = False Then Exit Sub

    Dim Img As String
    Dim rawImg As Bitmap
    Dim src As CAppSettings.FontAndColor
    Dim g As Graphics
    Dim a As Integer
    Dim rectDest As Rectangle
    Dim rectSrc As Rectangle

    Try
      Img = CStr(btnMainWnd_MailList_BackgroundImage.Tag)
      src = CType(lvwFont.Items(0).Tag, CAppSettings.FontAndColor)

      g = e.Graphics
      ' Clearing first leaves a plain background when the image path is missing or unreadable,
      ' since the exception skips the rest.
      g.Clear(src.BackColor)

      rawImg = New Bitmap(Img)
      ' rectDest is taken as the box size before rectSrc is replaced with the image size, so
      ' DrawImage scales the whole image into the box.
      rectSrc = New Rectangle(0, 0, picMainWnd_MailList_BackgroundImage.Width, picMainWnd_MailList_BackgroundImage.Height)
      rectDest = rectSrc

      rectSrc = New Rectangle(0, 0, rawImg.Width, rawImg.Height)
      g.DrawImage(rawImg, rectDest, rectSrc, GraphicsUnit.Pixel)
      rawImg.Dispose()
      ' Scales the slider to 0..255; with Maximum 255 this is the slider value itself, e.g. 128
      ' gives a roughly half-opaque overlay.
      a = CType((TrackBar1.Value / TrackBar1.Maximum) * 255, Integer)

      Using br As New SolidBrush(Color.FromArgb(a, src.BackColor))
        g.FillRectangle(br, rectDest)
      End Using
    Catch
    End Try
  End Sub

  Private Sub TrackBar1_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBar1.Scroll
    picMainWnd_MailList_BackgroundImage.Invalidate()
  End Sub

  ''' <summary>
  ''' Shows g_FormNotify using the dialog's current, unsaved values instead of g_AppSettings.
  ''' </summary>
  Private Sub btnNotifyWnd_Show_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNotifyWnd_Show.Click
    ' 既に出てるならクローズ
    If g_FormNotify.Visible = True Then
      ' Calls Clicked on an already visible instance before it is shown again.
      g_FormNotify.Clicked()
    End If

    Try
      g_FormNotify.TempSetting_BackgroundImage = btnNotifyWnd_ChangeImage.Tag()
      g_FormNotify.TempSetting_SnapScreen = cbxNotifyWnd_SnapScreen.SelectedIndex
      g_FormNotify.TempSetting_UseAutoHideen = chkNotifyWnd_AutoHideen.Checked
      ' A non-numeric wait time throws here and the preview is skipped without a message.
      g_FormNotify.TempSetting_WaitTime = CInt(txtNotifyWnd_ShowWaitTime.Text) * 1000
      If chkNotifyWnd_UseFade.Checked = False Then
        g_FormNotify.TempSetting_ShowEffect = CAppSettings.ENUM_NOTIFY_SHOW_EFFECT.POPUP
      Else
        g_FormNotify.TempSetting_ShowEffect = CAppSettings.ENUM_NOTIFY_SHOW_EFFECT.FADEPOPUP
      End If
      g_FormNotify.TempSetting_UseTranspanrecyColor = chkNotifyWnd_UseTransparency.Checked
      g_FormNotify.TempSetting_TranspanrecyColor = CInt(btnNotifyWnd_ChangeTransparencyColor.Tag)
      g_FormNotify.TempSetting_BorderStyle = Me.CheckToBorderStyle(chkNotifyWnd_BorderStyle.Checked)

      g_FormNotify.Show_NoActive(True)

    Catch
    End Try
  End Sub

  ''' <summary>
  ''' Maps the border check box to a FormBorderStyle value as an integer: ticked gives FixedDialog,
  ''' unticked gives None, whose value is 0 and which Load reads as unticked.
  ''' </summary>
  Function CheckToBorderStyle(ByVal b As Boolean) As Integer
    Return CType(IIf(b, Windows.Forms.FormBorderStyle.FixedDialog, Windows.Forms.FormBorderStyle.None), Integer)
  End Function

#End Region

#Region "ボタンクリック"

  Private Sub btnMainWnd_MailList_BackgroundImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMainWnd_MailList_BackgroundImage.Click
    Dim od As OpenFileDialog

    od = New OpenFileDialog() With {.Filter = "イメージ ファイル (*.bmp;*.jpg;*.jpeg;*.png;*.gif)|*.bmp;*.jpg;*.jpeg;*.png;*.gif|すべてのファイル (*.*)|*.*",
                                    .FileName = CStr(btnMainWnd_MailList_BackgroundImage.Tag)}

    If od.ShowDialog() = DialogResult.OK Then
      ' Stores the new path and calls SetMainWnd_MailList_UseBackgroundImage, which invalidates
      ' the preview so it repaints with the new image.
      btnMainWnd_MailList_BackgroundImage.Tag = od.FileName
      SetMainWnd_MailList_UseBackgroundImage()
    End If

    CFile.DefaultDirectory()
  End Sub

  Private Sub btnNotifyWnd_ChangeImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNotifyWnd_ChangeImage.Click
    Dim od As OpenFileDialog
    od = New OpenFileDialog()
    od.Filter = "イメージ ファイル(*.bmp;*.jpg;*.jpeg;*.png;*.gif)|*.bmp;*.jpg;*.jpeg;*.png;*.gif|すべてのファイル (*.*)|*.*"
    od.FileName = CStr(btnNotifyWnd_ChangeImage.Tag)

    If od.ShowDialog() = DialogResult.OK Then
      ' The path is kept even when the bitmap load below fails.
      btnNotifyWnd_ChangeImage.Tag = od.FileName

      Try
        picNotifyWnd_BackgroundImage.Image = New Bitmap(od.FileName)
      Catch

      End Try
    End If

    CFile.DefaultDirectory()
  End Sub

  Private Sub btnSound_Play_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSound_Play.Click
    If lvwSound.SelectedItems.Count > 0 Then
      Dim FilePath As String
      FilePath = lvwSound.SelectedItems(0).SubItems(1).Text
      ' An empty path is skipped rather than passed to the player.
      If FilePath <> "" Then
        CPlaySound.Play(FilePath)
      End If
    End If
  End Sub

  Private Sub btnSound_Stop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSound_Stop.Click
    CPlaySound.Stop()
  End Sub

#Region "lv&txt_Double_Click"

  Private Sub lvwFont_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwFont.DoubleClick
    ' PerformClick raises Click only when the button can be selected, so a double-click does
    ' nothing while the button is disabled.
    btnFont_ChangeFont.PerformClick()
  End Sub

  Private Sub lvwIcon_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwIcon.DoubleClick
    btnIcon_ChangeFile.PerformClick()
  End Sub

  Private Sub lvwSound_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwSound.DoubleClick
    btnSound_ChangeFile.PerformClick()
  End Sub

#End Region

#End Region

#Region "自動コンポーネント状態変更"

  ''' <summary>
  ''' 自動のコンポーネントの状態を更新
  ''' </summary>
  Sub SetSound_Play()
    Dim Enb As Boolean

    ' 有効状態を作成
    Enb = chkSound_AutoPlay.Checked And chkSound_AutoPlay.Enabled

    ' 状態更新
    lvwSound.Enabled = Enb

    btnSound_ChangeFile.Enabled = Enb
    btnSound_Play.Enabled = Enb
    btnSound_Stop.Enabled = Enb

    ' When usable, the buttons are then narrowed to whether a row is selected.
    If Enb = True Then
      ' 現在選択中の再生ボタンのオン/オフ
      SetSound_SelChange()
    End If
  End Sub

  ''' <summary>
  ''' The button and slider follow the check box, and the preview is invalidated so its Paint
  ''' handler re-checks the box.
  ''' </summary>
  Sub SetMainWnd_MailList_UseBackgroundImage()
    Dim Enb As Boolean

    Enb = chkMainWnd_MailList_UseBackgroundImage.Checked

    ' 状態更新
    btnMainWnd_MailList_BackgroundImage.Enabled = Enb
    TrackBar1.Enabled = Enb
    picMainWnd_MailList_BackgroundImage.Invalidate()
  End Sub

  Sub SetNotifyWnd_TransparencyColor()
    Dim Enb As Boolean

    ' Needs both transparency and auto-show; SetNotifyWnd_AutoShow applies the same rule.
    Enb = chkNotifyWnd_UseTransparency.Checked And chkNotifyWnd_AutoShow.Checked

    btnNotifyWnd_ChangeTransparencyColor.Enabled = Enb
  End Sub

  ''' <summary>
  ''' Play, Stop and Change File need a selected sound row.
  ''' </summary>
  Sub SetSound_SelChange()
    Dim flg As Boolean

    flg = lvwSound.SelectedItems.Count > 0
    btnSound_Play.Enabled = flg
    btnSound_Stop.Enabled = flg

    btnSound_ChangeFile.Enabled = flg
  End Sub

  Sub SetNotifyLED()
    cmbNotifyLED_Pattern.Enabled = chkNotifyLED_Use.Checked
  End Sub

#End Region

#Region "系"

  ''' <summary>
  ''' メールチェック
  ''' </summary>
  Sub SetMailCheck_Auto()
    Dim flg As Boolean

    flg = chkMailCheck_Auto.Checked

    Label1.Enabled = flg
    Label8.Enabled = flg
    Label9.Enabled = flg
    Label10.Enabled = flg
    cbxMailCheck_IntervalHour.Enabled = flg
    cbxMailCheck_IntervalMinutes.Enabled = flg
    cbxMailCheck_IntervalSeconds.Enabled = flg
  End Sub

  ''' <summary>
  ''' 通知ウィンドウの自動出現
  ''' </summary>
  Sub SetNotifyWnd_AutoShow()
    Dim flg As Boolean

    flg = chkNotifyWnd_AutoShow.Checked

    Label2.Enabled = flg
    Label3.Enabled = flg
    Label4.Enabled = flg
    cbxNotifyWnd_SnapScreen.Enabled = flg
    btnNotifyWnd_ChangeImage.Enabled = flg
    btnNotifyWnd_Show.Enabled = flg
    chkNotifyWnd_AutoHideen.Enabled = flg
    ' Passes the auto-show state so the wait-time box is enabled only when both auto-show and
    ' auto-hide are ticked.
    SetNotifyWnd_AutoHideen(flg)
    Label16.Enabled = flg
    Label19.Enabled = flg
    Label20.Enabled = flg
    chkNotifyWnd_UseFade.Enabled = flg
    chkNotifyWnd_UseTransparency.Enabled = flg
    chkNotifyWnd_BorderStyle.Enabled = flg
    btnNotifyWnd_ChangeTransparencyColor.Enabled = flg And chkNotifyWnd_UseTransparency.Checked

    ' Disposes the current preview image before loading it again from the path in the button Tag,
    ' so repeated toggling does not keep old bitmaps alive.
    If Not picNotifyWnd_BackgroundImage.Image Is Nothing Then picNotifyWnd_BackgroundImage.Image.Dispose() : picNotifyWnd_BackgroundImage.Image = Nothing
    If flg = True Then
      Try
        ' A missing or unreadable file leaves the preview empty.
        picNotifyWnd_BackgroundImage.Image = New Bitmap(CStr(btnNotifyWnd_ChangeImage.Tag))
      Catch

      End Try
    Else
      picNotifyWnd_BackgroundImage.Image = Nothing
    End If

  End Sub

  ''' <summary>
  ''' 通知ウィンドウ非表示
  ''' </summary>
  Sub SetNotifyWnd_AutoHideen(Optional ByVal bAutoShow As Boolean = True)
    Dim flg As Boolean

    flg = chkNotifyWnd_AutoHideen.Checked And bAutoShow

    txtNotifyWnd_ShowWaitTime.Enabled = flg
    Label11.Enabled = flg
  End Sub

#End Region

#End Region

  ''' <summary>
  ''' Loads an image from a manifest resource of the running assembly by name; any failure ends in
  ''' the Catch, so the function returns Nothing.
  ''' </summary>
  Public Function GetResImage(ByVal s As String) As Image
    Dim asm As System.Reflection.Assembly
    Dim io As IO.Stream

    Try
      asm = System.Reflection.Assembly.GetExecutingAssembly()

      io = asm.GetManifestResourceStream(s)

      Return System.Drawing.Image.FromStream(io)
    Catch
    End Try
  End Function

  ''' <summary>
  ''' Rebuilds the six icon rows from g_AppSettings, in the order btnOK_Click reads back by index.
  ''' </summary>
  Public Sub Setup_Icon()
    Dim bImageAdded As Boolean
    Dim img As Image
    ' Index counts only images actually added, so it starts at -1 and each successful load makes
    ' it the new image's position.
    Dim Index As Integer = -1
    Dim ars() As String
    Dim iml As ImageList.ImageCollection

    lvwIcon.Items.Clear()
    iml = iglIcon.Images
    iml.Clear()

#Region "タスクトレイ - 待機中"

    bImageAdded = False
    img = Nothing

    ' An unreadable path skips the image but the row is still added with its path, just without an
    ' icon.
    Try
      img = New Bitmap(g_AppSettings.Icon_Waiting)
      iml.Add(img)
      Index = Index + 1
      bImageAdded = True
    Catch

    End Try

    lvwIcon.Items.Add(New ListViewItem(New String() {"タスクトレイ - 待機中", g_AppSettings.Icon_Waiting}))
    Try
      If bImageAdded = True Then

        lvwIcon.Items(0).ImageIndex = Index
      End If
    Catch
    End Try

#End Region

#Region "タスクトレイ - 通信中"

    bImageAdded = False
    img = Nothing

    Try
      img = New Bitmap(g_AppSettings.Icon_Communication)
      iml.Add(img)
      ' Because Index moves only on success, a failed first icon makes this one image 0; image and
      ' row indices need not match.
      Index = Index + 1
      bImageAdded = True
    Catch

    End Try

    lvwIcon.Items.Add(New ListViewItem(New String() {"タスクトレイ - 通信中", g_AppSettings.Icon_Communication}))
    Try
      If bImageAdded = True Then

        lvwIcon.Items(1).ImageIndex = Index
      End If
    Catch
    End Try

#End Region


#Region "タスクトレイ - 新着メール"

    bImageAdded = False

    Try
      img = New Bitmap(g_AppSettings.Icon_NewMail)
      iml.Add(img)
      Index = Index + 1
      bImageAdded = True
    Catch

    End Try

    lvwIcon.Items.Add(New ListViewItem(New String() {"タスクトレイ - 新着メール", g_AppSettings.Icon_NewMail}))
    Try
      If bImageAdded = True Then

        lvwIcon.Items(2).ImageIndex = Index
      End If
    Catch
    End Try

#End Region

#Region "着信メールリスト - 新着メール"

    bImageAdded = False

    Try
      img = New Bitmap(g_AppSettings.Icon_MailList_NewMail)
      iml.Add(img)
      Index = Index + 1
      bImageAdded = True
    Catch

    End Try

    lvwIcon.Items.Add(New ListViewItem(New String() {"着信メールリスト - 新着メール", g_AppSettings.Icon_MailList_NewMail}))
    Try
      If bImageAdded = True Then

        lvwIcon.Items(3).ImageIndex = Index
      End If
    Catch
    End Try

#End Region

#Region "着信メールリスト - 添付"

    bImageAdded = False

    Try
      img = New Bitmap(g_AppSettings.Icon_MailList_Attachment)
      iml.Add(img)
      Index = Index + 1
      bImageAdded = True
    Catch

    End Try

    lvwIcon.Items.Add(New ListViewItem(New String() {"着信メールリスト - 添付", g_AppSettings.Icon_MailList_Attachment}))
    Try
      If bImageAdded = True Then

        lvwIcon.Items(4).ImageIndex = Index
      End If
    Catch
    End Try

#End Region

#Region "着信メールリスト - 重要度"

    bImageAdded = False

    Try
      img = New Bitmap(g_AppSettings.Icon_MailList_Priority)
      iml.Add(img)
      Index = Index + 1
      bImageAdded = True
    Catch

    End Try

    lvwIcon.Items.Add(New ListViewItem(New String() {"着信メールリスト - 重要度", g_AppSettings.Icon_MailList_Priority}))
    Try
      If bImageAdded = True Then

        lvwIcon.Items(5).ImageIndex = Index
      End If
    Catch
    End Try

#End Region

    iml = Nothing

    Try
      ' Auto-sizes the path column to fit; any failure is ignored.
      lvwIcon.Columns(1).Width = -2
    Catch

    End Try

  End Sub

  ''' <summary>
  ''' Moves focus to the newly selected tab page.
  ''' </summary>
  Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
    TabControl1.TabPages(TabControl1.SelectedIndex).Focus()
  End Sub

#End Region

End Class
