Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "メニューの説明"
    'メニュー項目を選んでいる間はステータスバーに説明を表示する
    Private Sub mnuMenus_Select(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
            mnuFileMailSaveAs.Select, mnuCommandResponceMail.Select, mnuCommandNewMail.Select, mnuFileExit.Select, _
            mnuViewToolbar.Select, mnuViewToolbarText.Select, mnuViewStatusbar.Select, mnuViewEditToolbar.Select, _
            mnuViewShellMailer.Select, mnuViewSelectMailer.Select, mnuViewSelectMailerStandard.Select, mnuViewSelectMailerCustom.Select, _
            mnuViewShellMailerAndClose.Select, mnuViewTopMost.Select, mnuViewColumnSort.Select, mnuViewColumnVisible.Select, _
            mnuViewIgnoreMailConditional.Select, mnuViewAccount.Select, mnuViewSetting.Select, _
            mnuCommandMailCheck.Select, mnuCommandMailCheckAt.Select, mnuCommandOpenMail.Select, mnuCommandDeleteMail.Select, mnuCommandMailProperty.Select, _
            mnuEasyOptionAutoMailCheckInterval.Select, _
            mnuHelpAbout.Select, mnuHelpSystem.Select, mnuHelpSystemDeleteAllMailCheckCache.Select, mnuHelpRestrictCancellation.Select, _
            mnuTasktrayShowAlways2.Select, mnuTasktrayMailCheckAt.Select, _
            mnuPopupOpenMail.Select, mnuPopupResponceMail.Select, mnuPopupNewMail.Select, mnuPopupDeleteMail.Select, mnuPopupMailProperty.Select, _
            mnuFile.Select, mnuFile1.Select, mnuFile2.Select, mnuView.Select, mnuView1.Select, mnuView2.Select, mnuView3.Select, mnuView4.Select, mnuView5.Select, _
            mnuCommand.Select, mnuCommand1.Select, mnuCommand2.Select, mnuCommand3.Select, mnuEasy.Select, mnuHelp.Select, mnuHelp1.Select, mnuHelp2.Select, _
            mnuPopup.Select, mnuPopup1.Select, mnuPopup2.Select, mnuPopup3.Select, mnuTasktray.Select
        '上のメニュー（CIconMenuItem でない）の説明は空
        StatusInfo(If(TryCast(sender, CIconMenuItem)?.Description, ""))
    End Sub

    'メニューを閉じたら説明を消す（Mono は項目を選ばずに閉じた時の MenuComplete を起こさず、Collapse だけ起こす）
    Private Sub frmMain_MenuComplete(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MenuComplete, MainMenu1.Collapse
        ' Runs on both events, so the status text is cleared however the menu closes.
        StatusInfo("")
    End Sub
#End Region

#Region "表示メニュー"
    Private Sub mnuViewToolbar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewToolbar.Click
        ' The requested state is the inverse of the current check mark, so each click toggles the
        ' toolbar.
        Setup_Toolbar(Not mnuViewToolbar.Checked)
    End Sub

    Private Sub mnuViewToolbarText_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewToolbarText.Click
        Setup_Toolbar_Text(Not mnuViewToolbarText.Checked)
    End Sub

    Private Sub mnuViewStatusbar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewStatusbar.Click
        Setup_Statusbar(Not mnuViewStatusbar.Checked)
    End Sub

    Private Sub mnuViewTopMost_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewTopMost.Click
        Setup_TopMost(Not mnuViewTopMost.Checked)
    End Sub

    Private Sub mnuViewEditToolbar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewEditToolbar.Click
        ShowDialog_EditToolbar()
    End Sub

    '「表示項目の設定」ダイアログ
    Private Sub mnuViewColumnVisible_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewColumnVisible.Click
        Dim dlg As New frmDlgColumnVisibles
        Dim result As DialogResult = dlg.ShowDialog()
        dlg.Dispose()
        ' The dialog is disposed before the result is tested. The result is kept in a local, so a
        ' cancel changes nothing.
        If result <> DialogResult.OK Then Exit Sub

        ' Both lists get the new columns and the same saved sort key and order. Then the sort-key
        ' menu is rebuilt for the new columns and its checks are set.
        Setup_ListViewColumn(Me.lvwMail)
        Setup_ListViewColumnSort(Me.lvwMail, g_AppSettings.MainWindow_Column_Sort_Key, g_AppSettings.MainWindow_Column_Sort_Order)
        Setup_ListViewColumn(Me.lvwIgnore)
        Setup_ListViewColumnSort(Me.lvwIgnore, g_AppSettings.MainWindow_Column_Sort_Key, g_AppSettings.MainWindow_Column_Sort_Order)
        Setup_ColumnSortKeyMenu()
        Setup_ColumnSortMenuChecked()

        '一覧の行は新しい列でメールチェックし直して作る
        If lvwMail.Items.Count + lvwIgnore.Items.Count > 0 Then
            lvwMail.Items.Clear()
            lvwIgnore.Items.Clear()
            DoCommand(CPOPSocket.ENUM_ACCESS_COMMAND.CHECK)
        End If
    End Sub

    '並べ替えのメニューのチェックを設定に合わせる
    Sub Setup_ColumnSortMenuChecked()
        For Each item As MenuItem In m_Menus_ColumnSortKeys
            ' Each key item is checked only when its caption converts to the saved sort key.
            item.Checked = (ConvColumn_NameToKey(item.Text) = g_AppSettings.MainWindow_Column_Sort_Key)
        Next
        ' Index 0 is ascending and index 1 is the other order, so exactly one of the two is
        ' checked.
        m_Menus_ColumnSortOrder(0).Checked = (g_AppSettings.MainWindow_Column_Sort_Order = SortOrder.Ascending)
        m_Menus_ColumnSortOrder(1).Checked = Not m_Menus_ColumnSortOrder(0).Checked
    End Sub
#End Region

#Region "メーラー"
    Private Sub mnuViewShellMailer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewShellMailer.Click
        ' An empty custom path lets GetMailerShellPath pick the standard mailer. The second
        ' argument receives the mailer name in RefreshToolbar and is not needed here.
        Dim strPath As String = GetMailerShellPath(g_AppSettings.Mailer_CustomPath, "")
        ' A mailto: result goes through ShellOpen, so the association (or xdg-open on Mono)
        ' handles it. Any other result is started as a program path.
        If strPath.StartsWith("mailto:") Then
            ShellOpen(strPath)
        Else
            Process.Start(strPath)
        End If
        ' The window is minimized, not closed, so it stays running.
        If g_AppSettings.Mailer_ShellAndClose Then
            Me.WindowState = FormWindowState.Minimized
        End If
    End Sub

    Private Sub mnuViewSelectMailerStandard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewSelectMailerStandard.Click
        ' An empty custom path means the standard mailer. Setup_Mailer derives both check marks
        ' and the toolbar button from it.
        g_AppSettings.Mailer_CustomPath = ""
        Setup_Mailer()
    End Sub

    Private Sub mnuViewSelectMailerCustom_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewSelectMailerCustom.Click
        ' The dialog starts at the current custom mailer path.
        Dim od As New OpenFileDialog With {.Filter = "プログラム (*.exe)|*.exe|すべてのファイル (*.*)|*.*",
                                           .FileName = g_AppSettings.Mailer_CustomPath}

        If od.ShowDialog() = DialogResult.OK Then
            g_AppSettings.Mailer_CustomPath = od.FileName
            Setup_Mailer()
        End If

        ' Runs whether or not a file was chosen.
        CFile.DefaultDirectory()
    End Sub

    '選んだメーラーのチェックとツールバーのメーラーボタン
    Sub Setup_Mailer()
        mnuViewSelectMailerStandard.Checked = (g_AppSettings.Mailer_CustomPath = "")
        ' The two choices are exclusive, so exactly one is checked.
        mnuViewSelectMailerCustom.Checked = Not mnuViewSelectMailerStandard.Checked
        RefreshToolbar()
        ' RefreshToolbar rebuilds every button, so the text visibility setting is applied again to
        ' the new buttons.
        Setup_Toolbar_Text(g_AppSettings.MainWindow_Toolbar_Text_Visible)
    End Sub

    Private Sub mnuViewShellMailerAndClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewShellMailerAndClose.Click
        g_AppSettings.Mailer_ShellAndClose = Not g_AppSettings.Mailer_ShellAndClose
        ' The menu check mirrors the setting after the toggle.
        mnuViewShellMailerAndClose.Checked = g_AppSettings.Mailer_ShellAndClose
    End Sub

    Private Sub mnuCommandNewMail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCommandNewMail.Click, mnuPopupNewMail.Click
        ' An empty mailto: link opens a blank message in the default mailer.
        ShellOpen("mailto:")
    End Sub

    '選択したメールの送信者に返信する
    Private Sub mnuCommandResponceMail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCommandResponceMail.Click, mnuPopupResponceMail.Click
        ' With nothing selected, or if the header can't be read, the FROM value is empty and this
        ' falls back to a blank mailto: link.
        ShellOpen("mailto:" & ListView_SelectedMailGetParam(SelectedList(), "FROM"))
    End Sub

    ''' <summary>
    ''' リンク（mailto: や URL）やファイルを関連付けで開く（mailto: は標準のメーラー）。Mono の Process.Start は
    ''' 関連付けで開けない（xdg-open を探すだけで起動しない）ので、Mono では xdg-open に渡す
    ''' </summary>
    Public Sub ShellOpen(ByVal strLink As String)
        ' Mono is detected by whether the Mono.Runtime type exists.
        If Type.GetType("Mono.Runtime") Is Nothing Then
            Process.Start(strLink)
        Else
            'ファイルのパスの \ は MONO_IOMAP が読み替えるだけなので、xdg-open には / で渡す
            If IO.File.Exists(strLink) Then strLink = strLink.Replace("\", "/")
            ' The link is wrapped in double quotes so that spaces keep it a single argument to
            ' xdg-open.
            Process.Start("xdg-open", """" & strLink & """")
        End If
    End Sub
#End Region

#Region "タスクトレイ"
    Private Sub NotifyIcon1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        ' Double-clicking the tray icon acts like the tray menu item it clicks.
        mnuTasktrayShowAlways2.PerformClick()
    End Sub
#End Region

#Region "オプション"
    '「オプション」ダイアログ。OK なら変更をすぐに反映して保存する
    Private Sub mnuViewSetting_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewSetting.Click
        Dim dlg As New frmDlgSetting
        Dim result As DialogResult = dlg.ShowDialog()
        dlg.Dispose()
        ' On cancel, nothing is reapplied or saved.
        If result <> DialogResult.OK Then Exit Sub

        ' Each part of the window is rebuilt from settings the dialog may have changed, including
        ' a forced refresh of the tray icon.
        Setup_ListView()
        Setup_ListViewBackgroundImage()
        Setup_Log()
        Setup_Tab()
        Setup_Statusbar()
        NotifyIcon_Update(True)

        For w As Integer = 0 To UBound(m_Intervals)
            ' Both interval menu arrays are checked for the entry equal to the saved interval, so
            ' a value not in m_Intervals leaves all of them unchecked. Both arrays need at least
            ' as many items as m_Intervals.
            m_Menus_Interval1(w).Checked = (g_AppSettings.MailCheck_Interval = m_Intervals(w))
            m_Menus_Interval2(w).Checked = m_Menus_Interval1(w).Checked
        Next

        ' Saved only after everything has been applied.
        SaveSetting()
    End Sub
#End Region
End Class
