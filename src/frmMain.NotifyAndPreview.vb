' Notifies the user of new mail through the tray balloon, the main and notify windows, a sound and
' the keyboard LEDs, and later clears that notice. The flag m_bPreserveLED links the two:
' OnNewMail sets it and saves the LED states, OnDisableNewMail restores them and clears it, and
' NotifyIcon_Update reads it to choose the new-mail tray icon. OpenMail either copies a mail file
' to a pending save-as path or posts thNewPreviewWindow to the form's thread, which fills a
' preview window and shows it modally. The rest of the file rebuilds the toolbar, handles the
' license dialog and reads one header from the selected mail.
Option Explicit

Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the sender and subject of one mail.
    ''' </summary>
    Private Structure TAG_NEWMAIL
        Dim From As String
        Dim Subject As String
    End Structure

    '新着メールを通知
    '   PARAM:
    '   RETURN:
    Public Sub OnNewMail()
        Dim strTitle As String
        Dim strInfo As String

        ' With no mail list there is nothing to report, so m_NewMails must be filled before this
        ' is called.
        If m_NewMails Is Nothing Then Exit Sub

        Dim strFrom As String
        Dim strSubject As String
        Dim i, u As Integer
        Dim bCheckLimit As Boolean
        Dim g As Graphics
        Dim hdc As IntPtr
        Dim backupString As String

        ' The title counts every new mail, including those left out of the balloon text. For
        ' example, 7 mails (UBound 6) gives "7件の新着メールがあります".
        strTitle = CStr(UBound(m_NewMails) + 1) & "件の" & "新着メールがあります"

        strInfo = ""
        u = UBound(m_NewMails)
        ' At most five entries are listed (indexes 0 to 4). With 6 or more mails the rest are
        ' dropped and the omission note is set; exactly 5 mails are all listed with no note.
        If u >= 5 Then      'サイズ制限
            u = 4
            bCheckLimit = True
        End If

        ' A device context is borrowed from the form for text measuring; the loop can leave early,
        ' but the release and dispose after it still run.
        g = Me.CreateGraphics
        hdc = g.GetHdc

        strInfo = ""
        backupString = ""
        For i = 0 To u
            strFrom = m_NewMails(i).From
            ' Each field is shortened to a width of 280 with an end ellipsis, and any trailing
            ' null characters are cut off before it is joined.
            strFrom = GetEndEllipsisText(hdc, strFrom, 280)
            strFrom = strFrom.TrimEnd(CType(vbNullChar, Char))

            strSubject = m_NewMails(i).Subject
            strSubject = GetEndEllipsisText(hdc, strSubject, 280)
            strSubject = strSubject.TrimEnd(CType(vbNullChar, Char))

            ' Snapshot taken before this entry is added, so an entry that overflows the limit can
            ' be dropped whole.
            backupString = strInfo

            strInfo = strInfo & "送信者: " & strFrom & vbCrLf
            strInfo = strInfo & "件名: " & strSubject
            ' With more than one entry, each entry ends with a line break and a second one is
            ' added between entries. Two entries give: entry 1, a blank line, then entry 2 with a
            ' final break.
            If u > 0 Then strInfo = strInfo & vbCrLf


            ' The limit is 496 bytes of UTF-16, which is 248 characters. An entry that passes it
            ' is removed, the omission note is set and no later entries are tried.
            If System.Text.Encoding.Unicode.GetByteCount(strInfo) > 496 Then
                strInfo = backupString
                bCheckLimit = True
                Exit For
            End If

            If i < u Then
                strInfo = strInfo & vbCrLf              '末尾に改行を付けない
            End If
        Next
        g.ReleaseHdc(hdc)
        g.Dispose()

        ' The note is added when more mails exist than were listed, whether through the five-entry
        ' cap or the size limit.
        If bCheckLimit Then
            strInfo = strInfo & "    省略 ..."
        End If


        With NotifyIcon1
            .BalloonIcon = CNotifyIcon.ENUM_NOTIFYICON_ICONS.NIIF_INFO
            .BalloonTitle = strTitle
            .BalloonSubText = strInfo
            ' The title is never empty here, so the balloon is shown unless the option turns it off.
            If (strTitle <> "" Or strInfo <> "") And g_AppSettings.NotifyBalloon_Use Then
                .ShowBalloon()
            End If
        End With

        ' The main window is shown by clicking the tray menu item, so its own handler does the
        ' work.
        If g_AppSettings.MainWindow_AutoShow Then
            mnuTasktrayShowAlways2.PerformClick()
        End If

        If g_AppSettings.NotifyWindow_AutoShow Then
            g_FormNotify.Show_NoActive(False)
        End If

        'Sound
        If g_AppSettings.Sound_Play AndAlso g_AppSettings.Sound_UseNewMail Then
            CPlaySound.Play(g_AppSettings.Sound_NewMail)
        End If


        'LEDをカチカチ
        If m_bPreserveLED = False Then
            m_bPreserveLED = True
            m_PreserveLEDs(0) = CKeyboardEmulator.NumLock
            m_PreserveLEDs(1) = CKeyboardEmulator.CapsLock
            m_PreserveLEDs(2) = CKeyboardEmulator.ScrollLock

            ' LEDs are only used while the main window is hidden and the option is on; all three
            ' are switched off, then Timer2 is started with a 500 ms interval.
            If Me.Visible = False AndAlso g_AppSettings.NotifyLED_Use Then
                If CKeyboardEmulator.NumLock Then CKeyboardEmulator.NumLock = False
                If CKeyboardEmulator.CapsLock Then CKeyboardEmulator.CapsLock = False
                If CKeyboardEmulator.ScrollLock Then CKeyboardEmulator.ScrollLock = False

                Timer2.Interval = 500
                Timer2.Start()
            End If
        End If

    End Sub

    '新着メールを通知削除
    '   PARAM:
    '   RETURN:
    Public Sub OnDisableNewMail()

        ' Acts only while a notice is active, and clearing the flag first makes repeat calls do
        ' nothing.
        If m_bPreserveLED = False Then Exit Sub
        m_bPreserveLED = False


        'フォーム通知の破棄
        If Not (g_FormNotify Is Nothing) Then
            g_FormNotify.Clicked()
        End If

        ' Sets each LED back to the state saved by OnNewMail, after Timer2 is stopped.
        If g_AppSettings.NotifyLED_Use Then
            Timer2.Stop()
            CKeyboardEmulator.NumLock = m_PreserveLEDs(0)
            CKeyboardEmulator.CapsLock = m_PreserveLEDs(1)
            CKeyboardEmulator.ScrollLock = m_PreserveLEDs(2)
        End If
    End Sub

    '【目標】閲覧用ウィンドウにメールを開かせる
    '   PARAM:  strFilePath     メールのファイルパス
    Public Sub OpenMail(ByVal strFilePath As String, ByVal nContentLength As Integer)

        '閲覧ウィンドウを作成し、メールを開く
        '   ただし添付ファイル保存時はメッセージボックスを表示させたいため（その方法が不明なため）
        '   UIを停止できず、スレッドを生成できない。

        ' When a save-as path is pending, the mail file is copied instead of previewed. The path
        ' is cleared whether the copy succeeds or not, and a failed copy is logged.
        If m_MailSaveAs_FilePath <> "" Then      '添付ファイル保存時
            Try
                FileCopy(strFilePath, m_MailSaveAs_FilePath)
                m_MailSaveAs_FilePath = ""
            Catch ex As Exception
                m_MailSaveAs_FilePath = ""
                InfoErr("メールを保存できませんでした: " & ex.Message)
            End Try
        Else        '通常時
            ' Mono のフォームは別スレッドで ShowDialog すると X との通信が止まるので、フォームのスレッドで開く
            ' The path and length go with the call, so a mail opened meanwhile cannot change them.
            Me.BeginInvoke(New Action(Of String, Integer)(AddressOf thNewPreviewWindow), strFilePath, nContentLength)
        End If

    End Sub

    ''' <summary>
    ''' Runs on the form's thread through BeginInvoke from OpenMail.
    ''' ReadMailFile_WriteAttachmentFiles fills the whole mail text, the encoded body and the
    ''' attachment file list used below.
    ''' </summary>
    Public Sub thNewPreviewWindow(ByVal strFilePath As String, ByVal nContentLength As Integer)
        Dim strSubject As String
        Dim strFrom As String
        Dim strTo As String
        Dim dateSent As Object
        Dim strImportance As String
        Dim strTransfarEncoding As String
        Dim strBodyJIS As String
        Dim arrAttachmentFiles() As String

        'Collect mail information
        Dim strEncodedBody As String
        Dim strMailAll As String

        ReadMailFile_WriteAttachmentFiles(strFilePath, strMailAll, strEncodedBody, arrAttachmentFiles)

        'View window
        Dim frmNewPreview As New Always2.frmPreview

        ' The counter only goes up, so each window gets its own key ("ID:1", "ID:2" …). The key
        ' removes it from the collection after its dialog closes.
        m_PreviewWindowIndex += 1
        Dim strKey As String = "ID:" & m_PreviewWindowIndex.ToString
        m_clePreviewWindows.Add(frmNewPreview, strKey, Nothing, Nothing)

        ' The location is set to the far corner before and after Show so the window stays off
        ' screen while its contents are filled.
        frmNewPreview.Location = New Point(Integer.MinValue, Integer.MinValue)
        frmNewPreview.Show()
        frmNewPreview.Location = New Point(Integer.MinValue, Integer.MinValue)
        frmNewPreview.ListView1.Items.Clear()


        MailHeaderAnalyzer(strMailAll, "PRIORITY", strImportance)
        MailHeaderAnalyzer(strMailAll, "FROM", strFrom)
        ' For RECEIVED the result is taken as a date through the fifth argument, not as text.
        MailHeaderAnalyzer(strMailAll, "RECEIVED", , , dateSent)
        MailHeaderAnalyzer(strMailAll, "TO", strTo)
        MailHeaderAnalyzer(strMailAll, "SUBJECT", strSubject)

        frmNewPreview.ContentLength = nContentLength

        frmNewPreview.Text = strSubject

        MailHeaderAnalyzer(strMailAll, "Content-Transfer-Encoding", strTransfarEncoding)
        ' The body is decoded only when there are no attachments (no list, or only empty names).
        ' The encoding name is compared in upper case: quoted-printable and Base64 are decoded and
        ' then turned into JIS, and any other body is converted to JIS directly. The result
        ' replaces strEncodedBody, which is why SetBody is told the text is JIS.
        If arrAttachmentFiles Is Nothing OrElse Join(arrAttachmentFiles, "") = "" Then
            Select Case UCase(strTransfarEncoding)
                Case "QUOTED-PRINTABLE"
                    strBodyJIS = CQuotedPrintable.fromJIS(CQuotedPrintable.Decode(strEncodedBody))
                Case "BASE64"
                    strBodyJIS = CQuotedPrintable.fromJIS(fromBase64_Binary(strEncodedBody))
                Case Else
                    ToJIS(strEncodedBody, strBodyJIS)
            End Select

            strEncodedBody = strBodyJIS
        End If

        frmNewPreview.SetFilePath(strFilePath)
        frmNewPreview.SetHeaders(strFrom, modString.MyFormatDateTime(dateSent, True, True, True), strTo, strSubject, strImportance)
        frmNewPreview.SetBody(strEncodedBody, True)        '常にJISコード
        frmNewPreview.SetImageFileNames(arrAttachmentFiles)

        ' A width of -2 makes the ListView size the column to fit its contents and header.
        frmNewPreview.ListView1.Columns(0).Width = -2
        frmNewPreview.ListView1.Refresh()
        ' ShowDialog cannot be called on a form that is already visible, so the window is hidden
        ' first.
        frmNewPreview.Hide()
        With frmNewPreview
            ' Normal state is set before the saved bounds are applied so they size the restored
            ' window. The saved style is applied after that: 0 normal, 1 minimized, 2 maximized,
            ' and any other value stays normal.
            .WindowState = FormWindowState.Normal
            With g_AppSettings
                frmNewPreview.Left = .PreviewWindow_Bounds.Left
                frmNewPreview.Top = .PreviewWindow_Bounds.Top
                frmNewPreview.Width = .PreviewWindow_Bounds.Width
                frmNewPreview.Height = .PreviewWindow_Bounds.Height
            End With

            Select Case g_AppSettings.PreviewWindow_Style
                Case 0  '通常
                    .WindowState = FormWindowState.Normal
                Case 1  '最小化して表示
                    .WindowState = FormWindowState.Minimized
                Case 2  '最大化して表示
                    .WindowState = FormWindowState.Maximized
            End Select
        End With

        Call frmNewPreview.StartSaveWndRect()
        ' Blocks until the preview closes; the collection entry is then removed, and a failed
        ' removal is ignored.
        frmNewPreview.ShowDialog()

        Try
            m_clePreviewWindows.Remove(strKey)
        Catch
        End Try

    End Sub


    'Tasktray RE
    Public Sub NotifyIcon_Update(Optional ByVal bRefresh As Boolean = False, Optional ByVal bNewMail As Boolean = False)

        ' Keeps the last icon kind across calls: 1 checking, 2 new mail, 3 waiting, 0 fallback.
        ' Starting at -1 makes the first call always apply an icon.
        Static nIcon As Integer = -1                    '最後に設定したIcon
        Dim nNewIcon As Integer
        Dim icoIcon As Icon

        Try
            ' Checking takes priority over new mail, and new mail is shown while a notice is
            ' active or when the caller passes bNewMail.
            If m_bMailChecking Then     '受信中
                icoIcon = New Icon(g_AppSettings.Icon_Communication)
                nNewIcon = 1
            ElseIf m_bPreserveLED Or bNewMail Then       '新着メールあり
                icoIcon = New Icon(g_AppSettings.Icon_NewMail)
                nNewIcon = 2
            Else    '新着メールなし、待機中
                icoIcon = New Icon(g_AppSettings.Icon_Waiting)
                nNewIcon = 3
            End If

        Catch
            ' When a configured icon cannot be loaded, the transparent icon under the startup
            ' folder is used and marked as kind 0.
            icoIcon = New Icon(Application.StartupPath & "\Resource\transparent.ico")     '透過1pxアイコンを使用、またはもしもアイコンが消えても・・・
            nNewIcon = 0
        End Try

        ' Same kind as last time means no tray update unless bRefresh is passed. This means a
        ' changed icon file of the same kind is only picked up with bRefresh.
        If nNewIcon <> nIcon Or bRefresh Then          '新旧アイコンが同じならスキップ
            nIcon = nNewIcon

            NotifyIcon1.Icon = icoIcon.Handle

            ' The tray icon is added on first use and modified after that.
            If NotifyIcon1.IsAdd = False Then
                NotifyIcon1.Add()
            Else
                NotifyIcon1.Modify()
            End If
        Else
            ' The tray keeps the icon it has, so the one just made is not needed.
            icoIcon.Dispose()
        End If

    End Sub
    Public Sub NotifyIcon_Tooltip(Optional ByVal s As String = "")
        Dim strTooltip As String
        ' The tooltip always starts with the product version; a non-empty s becomes a second line.
        strTooltip = "Always2 version " & Application.ProductVersion
        If s <> "" Then
            strTooltip = strTooltip & vbCrLf & s
        End If

        NotifyIcon1.Tooltip = strTooltip
        NotifyIcon1.Modify()

    End Sub

    Public Sub VisibleEx(ByVal b As Boolean)
        Me.Visible = b
    End Sub

    ' pop.logに書き込み
    Public Sub FileWrite_Logger()
        ' When file logging is on, the log box lines are appended to Log\pop.log, a path relative
        ' to the current folder. The box is cleared either way.
        If g_AppSettings.Logger_POP_OutputFile Then
            Dim strFilePath As String = "Log\pop.log"

            modFile.FileAppend(strFilePath, Join(RichTextBox1.Lines, vbCrLf))
        End If
        RichTextBox1.Text = ""
    End Sub

    ''' <summary>
    ''' Values run from 1 to 9. RefreshToolbar uses 0 for a separator and uses each value as the
    ''' button's image index.
    ''' </summary>
    Public Enum TOOLBAR_BUTTONS
        MAILCHECK = 1
        OPENMAIL
        SAVEAS
        DELETEMAIL
        IGNOREMAIL
        MAILACCOUNT
        SETTING
        ABOUT
        SHELLMAILER
    End Enum

    'Tasktray items

    'Lisence
    Public Sub SetupLisence()

        ' Hides both license menu items.
        mnuHelp2.Visible = False
        mnuHelpRestrictCancellation.Visible = False

    End Sub

    'Restrict Cancellation
    '  RETURN: If we return False, Terminate app
    Public Function DoRestrictCancellation() As Boolean
        ' Counts invalid keys for as long as the program runs. The fifth invalid key returns
        ' False, and the caller then closes the form. A cancelled dialog returns True without
        ' counting.
        Static nFailCount As Integer
        Dim item As New frmDlgLisence
        If item.ShowDialog() = DialogResult.OK Then
            If modLisence.HasLisence Then
                modLisence.LisenceRegWrite()                    '登録
                SetupLisence()

                Dim strMsg As String
                strMsg = "正しいライセンス キーが入力されました。" & vbCrLf
                strMsg = strMsg & "制限は解除されました。" & vbCrLf
                strMsg = strMsg & "お買い上げありがとうございます"
                MsgBox(strMsg, MsgBoxStyle.Information)
            Else
                nFailCount += 1
                MsgBox("不正なライセンス キーが入力されました。", MsgBoxStyle.Exclamation)
                If nFailCount >= 5 Then
                    MsgBox("5回連続失敗したので、アプリケーションを終了します。", MsgBoxStyle.Critical)
                    Return False
                End If
            End If
        End If
        Return True
    End Function

    Private Sub mnuHelpRestrictCancellation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If DoRestrictCancellation() = False Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Wired to the menu click; a False result closes the main form.
    ''' </summary>
    Private Sub mnuHelpRestrictCancellation_Click1(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHelpRestrictCancellation.Click
        If DoRestrictCancellation() = False Then
            Me.Close()
        End If
    End Sub

    Private Sub mnuPopupDeleteMail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPopupDeleteMail.Click
        ' Popup items forward to the matching command menu items, so both menus share one handler.
        mnuCommandDeleteMail.PerformClick()
    End Sub

    Private Sub mnuPopupMailProperty_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPopupMailProperty.Click
        mnuCommandMailProperty.PerformClick()
    End Sub

    'メインツールバー
    Public Sub RefreshToolbar()
        Dim i As Integer
        Dim nThisIndex As Integer
        Dim strToolTip As String
        Dim strMailerShellPath As String
        Dim strMailerName As String
        Dim btn As System.Windows.Forms.ToolBarButton

        ' The toolbar is rebuilt from the saved list of button ids. Each id sets the button's
        ' name, tooltip and image index; errors from the name lookup are ignored.
        ToolBar1.Buttons.Clear()

        For i = 0 To UBound(g_AppSettings.MainWindow_Toolbar_Buttons)
            Try
                strToolTip = g_ToolbarButtonNames(g_AppSettings.MainWindow_Toolbar_Buttons(i))
            Catch
            End Try

            nThisIndex = ToolBar1.Buttons.Add(strToolTip)
            ToolBar1.Buttons(nThisIndex).ImageIndex = g_AppSettings.MainWindow_Toolbar_Buttons(i)
            ToolBar1.Buttons(nThisIndex).ToolTipText = strToolTip
            btn = ToolBar1.Buttons(nThisIndex)

            Select Case g_AppSettings.MainWindow_Toolbar_Buttons(i)
                Case 0                                      'セパレート
                    btn.Style = ToolBarButtonStyle.Separator
                Case TOOLBAR_BUTTONS.MAILCHECK              'ドロップダウン
                    btn.Style = ToolBarButtonStyle.DropDownButton

                Case TOOLBAR_BUTTONS.SHELLMAILER
                    ' When the list already holds 10 images, the last is removed before the mailer
                    ' icon is added, so index 9 then points to the mailer icon.
                    If ImageList1.Images.Count() = 10 Then
                        ImageList1.Images.RemoveAt(ImageList1.Images.Count - 1)
                    End If
                    ImageList1.Images.Add(GetMailerIcon(False, g_AppSettings.Mailer_CustomPath))
                    mnuViewShellMailer.Image = ImageList1.Images.Item(9)
                    mnuTaskTray2(7).Image = ImageList1.Images.Item(9)
                    btn.ImageIndex = ImageList1.Images.Count() - 1

                    ' With no custom path, GetMailerShellPath supplies both the path and the
                    ' mailer name. Otherwise the name is the custom file name without extension.
                    ' The path is stored in the button's Tag.
                    If g_AppSettings.Mailer_CustomPath = "" Then
                        strMailerShellPath = GetMailerShellPath("", strMailerName)
                    Else
                        strMailerName = System.IO.Path.GetFileNameWithoutExtension(g_AppSettings.Mailer_CustomPath)
                        strMailerShellPath = g_AppSettings.Mailer_CustomPath
                    End If


                    If g_AppSettings.MainWindow_Toolbar_Text_Visible Then
                        btn.Text = "メーラー"
                    End If

                    btn.ToolTipText = strMailerName
                    btn.Tag = strMailerShellPath
            End Select

        Next


        '色々設定
        Setup_ToolbarDropDownMenu()

    End Sub

    Private Sub ToolBar1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolBar1.DoubleClick

        ShowDialog_EditToolbar()
    End Sub

    '「イメージボタンの編集」ダイアログ表示
    Public Sub ShowDialog_EditToolbar()

        Dim item As New frmDlgEditToolbarButton

        If item.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' The toolbar is rebuilt only when the edit dialog returns OK.
            RefreshToolbar()
            '作り直したボタンにも「ボタン名」の表示/非表示を合わせる
            Setup_Toolbar_Text(g_AppSettings.MainWindow_Toolbar_Text_Visible)
        End If
    End Sub

    ''' <summary>
    ''' Clicking the balloon shows the main window.
    ''' </summary>
    Private Sub NotifyIcon1_BalloonHideUserClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NotifyIcon1.BalloonHideUserClick
        mnuTasktrayShowAlways2.PerformClick()
    End Sub

    'ListView上で選択されているメール一覧のオブジェクトを返す
    '   ただし、ListViewには「ID_MESSAGEID」を想定する
    '   PARAM:  lvw 
    Public Function ListView_SelectedMailGetParam(ByVal lvw As ListView, ByVal strParamName As String) As String
        ' Returns "" on any failure, such as no selection or a tag without "_". The tag splits at
        ' the first "_" only: "A1_abc_def" gives account "A1" and mail id "abc_def".
        ' MailHeaderAnalyzer writes the header value straight into the return value.
        ListView_SelectedMailGetParam = ""

        Try
            Dim MailAccountId As String
            Dim MailAccountIndex As Integer
            Dim strMails() As String
            Dim strMailId As String
            Dim strMailData As String

            strMails = Split(CStr(lvw.SelectedItems(0).Tag), "_", 2)
            MailAccountId = strMails(0)
            MailAccountIndex = g_MailAccountManager.FindIndexFromSystemID(MailAccountId)
            strMailId = strMails(1)

            ReadCache_MailData(g_MailAccountManager.Item(MailAccountIndex), strMailId, strMailData)

            MailHeaderAnalyzer(strMailData, strParamName, ListView_SelectedMailGetParam)
        Catch
        End Try
    End Function

End Class
