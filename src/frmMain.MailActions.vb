Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "メールを開く・保存・プロパティ・削除"
    Private Sub mnuCommandOpenMail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCommandOpenMail.Click
        ' The same OPEN command also serves save-as; OpenMail later copies or previews depending
        ' on whether m_MailSaveAs_FilePath is set.
        DoCommand(CPOPSocket.ENUM_ACCESS_COMMAND.OPEN)
    End Sub

    Private Sub mnuPopupOpenMail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPopupOpenMail.Click
        ' Popup, double-click and Enter all click the command menu item, so opening the mail has a
        ' single handler.
        mnuCommandOpenMail.PerformClick()
    End Sub

    'RETR したメールを閲覧ウィンドウで開く（名前を付けて保存の時はコピーする）
    Private Sub POP_ShowPreviewWindow(ByVal strFilePath As String, ByVal nContentLength As Integer) Handles POP.ShowPreviewWindow
        ' OpenMail copies the file when a save-as path is pending; otherwise it posts the preview
        ' to the form thread.
        OpenMail(strFilePath, nContentLength)
    End Sub

    Private Sub lvwCommon_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwMail.DoubleClick, lvwIgnore.DoubleClick
        mnuCommandOpenMail.PerformClick()
    End Sub

    Private Sub lvwCommon_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvwMail.KeyDown, lvwIgnore.KeyDown
        If e.KeyCode = Keys.Enter Then
            mnuCommandOpenMail.PerformClick()
        End If
    End Sub

    Private Sub mnuFileMailSaveAs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileMailSaveAs.Click
        Dim objWindow As SaveFileDialog = New SaveFileDialog
        objWindow.Filter = "メールファイル (*.eml)|*.eml|すべてのファイル (*.*)|*.*"

        If objWindow.ShowDialog = DialogResult.OK Then
            ' Stored before DoCommand so the next OPEN copies the mail here instead of previewing
            ' it. OpenMail clears it afterwards, even when the copy fails. A cancelled dialog
            ' leaves it unset.
            m_MailSaveAs_FilePath = objWindow.FileName
            CFile.DefaultDirectory()
            DoCommand(CPOPSocket.ENUM_ACCESS_COMMAND.OPEN)
        End If
    End Sub

    'キャッシュのヘッダーからプロパティを表示する
    Private Sub mnuCommandMailProperty_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCommandMailProperty.Click
        Dim lvw As ListView = SelectedList()
        If lvw.SelectedItems.Count = 0 Then Exit Sub

        ' Tag is "accountId_mailId". A split limit of 2 keeps any underscore inside the mail id,
        ' so s(1) is the whole mail id.
        Dim s() As String = Split(CStr(lvw.SelectedItems(0).Tag), "_", 2)
        Dim strHeader As String = ""
        ' The account is found by its system id, and then the cached header for the mail is read
        ' into strHeader.
        ReadCache_MailData(g_MailAccountManager.Item(g_MailAccountManager.FindIndexFromSystemID(s(0))), s(1), strHeader)

        Dim objFrm As New frmMailProperty
        objFrm.SetSourceFromData(strHeader)
        objFrm.ShowDialog()
        ' The modal form is disposed explicitly, since closing a form shown with ShowDialog only
        ' hides it.
        objFrm.Dispose()
    End Sub

    Private Sub mnuCommandDeleteMail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCommandDeleteMail.Click
        DoCommand(CPOPSocket.ENUM_ACCESS_COMMAND.DELETE)
    End Sub

    Private Sub mnuHelpSystemDeleteAllMailCheckCache_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHelpSystemDeleteAllMailCheckCache.Click
        DeleteAllCache()
    End Sub
#End Region
End Class
