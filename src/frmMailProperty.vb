' Shows the properties of one mail message. SetSourceFromFile reads the message file, keeps its
' path and passes the header text to SetSourceFromData. SetSourceFromData shows the raw header in
' the rich text box and fills the subject, sender, recipient, size, priority, attachment and date
' boxes from it. On load the form sets up the header box's Copy and Select All menu, and the
' button opens the stored file in frmMailHeader.
Option Strict Off
Option Explicit On 
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Partial Public Class frmMailProperty

	Public Sub New()
		MyBase.New()

		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()

		'InitializeComponent() 呼び出しの後で初期化を追加します。

	End Sub

    Private m_FilePath As String
	Private Sub frmMailProperty_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim widget As System.Windows.Forms.Control
        Dim i As Integer

        Dim menu_items() As MenuItem
        ' Upper bound 2 gives three slots, one for each popup item.
        ReDim menu_items(2)
        menu_items(0) = mnuPopupCopy
        menu_items(1) = mnuPopup1
        menu_items(2) = mnuPopupSelectAll

        Me.RichTextBox1.ContextMenu = New ContextMenu(menu_items)

        VisualStyleTabControl(TabControl1)

        '  ビジュアル・スタイルが有効(WindowsXP)なら、
        If IsVisualStyle() Then
            ' Only direct children of the tab page are checked, and TypeName must equal "TextBox"
            ' exactly, so nested or derived text boxes keep their colour.
            For i = 0 To TabPage1.Controls.Count - 1
                widget = TabPage1.Controls.Item(i)

                If TypeName(widget) = "TextBox" Then
                    widget.BackColor = System.Drawing.SystemColors.ControlLightLight
                End If
            Next i

            For i = 0 To TabPage2.Controls.Count - 1
                widget = TabPage2.Controls.Item(i)

                If TypeName(widget) = "TextBox" Then
                    widget.BackColor = System.Drawing.SystemColors.ControlLightLight
                End If
            Next i
        End If


        ' m_FilePath is set only by SetSourceFromFile, so that must run before the form loads or
        ' the button stays disabled. After SetSourceFromData alone the path is Nothing and the
        ' button stays disabled too.
        ' Mono は \ を含む相対パスを File.Exists で見つけないので、絶対パスにして調べる
        btnShowMessageSource.Enabled = m_FilePath <> "" AndAlso System.IO.File.Exists(System.IO.Path.GetFullPath(m_FilePath))
    End Sub

    Sub SetSourceFromData(ByVal strHeader As String)
        Dim strSize As String
        Dim strAttachments As String
        Dim strReceivedDate As Object
        Dim strSentDate As Object

        Me.RichTextBox1.Text = strHeader

        MailHeaderAnalyzer(strHeader, "SUBJECT", txtSubject.Text, "", Nothing, 0)
        ' The window title follows the subject.
        Me.Text = txtSubject.Text

        MailHeaderAnalyzer(strHeader, "FROM", txtFrom.Text, "", Nothing, 0)

        MailHeaderAnalyzer(strHeader, "TO", txtTo.Text, "", Nothing, 0)

        ' Any exception while reading or converting the size is swallowed, so txtSize keeps its
        ' previous text.
        Try
            MailHeaderAnalyzer(strHeader, "X-CONTENT-LENGTH", strSize, "", Nothing, 0)
            txtSize.Text = CStr(toKB(CInt(strSize))) & "KB"
        Catch
        End Try

        MailHeaderAnalyzer(strHeader, "PRIORITY", txtPriority.Text, "", Nothing, 0)

        MailHeaderAnalyzer(strHeader, "ATTACHMENT", strAttachments, "", Nothing, 0)
        ' Nothing also compares equal to "" here, so a missing attachment field shows "なし" (none)
        ' and any other value shows "あり" (present).
        If strAttachments = "" Then
            txtAttach.Text = "なし"
        Else
            txtAttach.Text = "あり"
        End If

        ' The date comes back through the Object argument, and a date box is filled only when that
        ' value is not Nothing.
        MailHeaderAnalyzer(strHeader, "RECEIVED", "", "", strReceivedDate, 0)
        If Not strReceivedDate Is Nothing Then _
            txtReceivedDate.Text = MyFormatDateTime(CDate(strReceivedDate), True, True, True)

        MailHeaderAnalyzer(strHeader, "DATE", "", "", strSentDate, 0)
        If Not strSentDate Is Nothing Then _
            txtSentDate.Text = MyFormatDateTime(CDate(strSentDate), True, True, True)

	End Sub

	Sub SetSourceFromFile(ByVal strFilePath As String)
		Dim objFile As New CFile
		m_FilePath = strFilePath

        Dim strAttachments() As String

        Dim strBody, strHeader As String

        ' Only the header is used; the body and attachment list are dropped.
        ReadMailFile_WriteAttachmentFiles(strFilePath, strHeader, strBody, strAttachments)

        strBody = ""

        SetSourceFromData(strHeader)
	End Sub

    Private Sub mnuPopupCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopupCopy.Click
        System.Windows.Forms.Clipboard.SetDataObject(RichTextBox1.SelectedText)
    End Sub

    Private Sub mnuPopupSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopupSelectAll.Click
        RichTextBox1.SelectionStart = 0
        RichTextBox1.SelectionLength = RichTextBox1.Text.Length
	End Sub

	Private Sub btnShowMessageSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowMessageSource.Click
		Dim frmMailHeaderToShow As frmMailHeader
		' Each click creates a new dialog. It is disposed explicitly because closing a modal form
		' does not dispose it.
		frmMailHeaderToShow = New Always2.frmMailHeader

		frmMailHeaderToShow.SetFilePath(m_FilePath)
		frmMailHeaderToShow.ShowDialog()
		frmMailHeaderToShow.Dispose()
    End Sub

    Private Sub RichTextBox1_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RichTextBox1.SelectionChanged
        ' Copy is enabled only when the selection has at least one character, so copying never
        ' runs on an empty selection.
        mnuPopupCopy.Enabled = (RichTextBox1.SelectionLength > 0)
	End Sub
End Class
