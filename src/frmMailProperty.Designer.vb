Option Strict Off
Option Explicit On 
Partial Public Class frmMailProperty
    Inherits System.Windows.Forms.Form

	'Windows フォーム デザイナは、このプロシージャを必要とします。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'完成したフォームに新しいコントロールを追加する場合は、
	'Windows フォーム デザイナを使用してコードを変更してください。
	'コード エディタを使って変更しないでください。
	Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
	Friend WithEvents mnuPopup As System.Windows.Forms.MenuItem
	Friend WithEvents mnuPopupCopy As System.Windows.Forms.MenuItem
	Friend WithEvents mnuPopupSelectAll As System.Windows.Forms.MenuItem
	Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
	Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
	Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
	Friend WithEvents Label8 As System.Windows.Forms.Label
	Friend WithEvents txtSubject As System.Windows.Forms.TextBox
	Friend WithEvents txtFrom As System.Windows.Forms.TextBox
	Friend WithEvents txtReceivedDate As System.Windows.Forms.TextBox
    Friend WithEvents txtSize As System.Windows.Forms.TextBox
	Friend WithEvents txtPriority As System.Windows.Forms.TextBox
    Friend WithEvents txtSentDate As System.Windows.Forms.TextBox
	Friend WithEvents txtTo As System.Windows.Forms.TextBox
	Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtAttach As System.Windows.Forms.TextBox
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents mnuPopup1 As System.Windows.Forms.MenuItem
    Friend WithEvents btnShowMessageSource As System.Windows.Forms.Button
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu()
        Me.mnuPopup = New System.Windows.Forms.MenuItem()
        Me.mnuPopupCopy = New System.Windows.Forms.MenuItem()
        Me.mnuPopup1 = New System.Windows.Forms.MenuItem()
        Me.mnuPopupSelectAll = New System.Windows.Forms.MenuItem()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.txtAttach = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtPriority = New System.Windows.Forms.TextBox()
        Me.txtSize = New System.Windows.Forms.TextBox()
        Me.txtReceivedDate = New System.Windows.Forms.TextBox()
        Me.txtFrom = New System.Windows.Forms.TextBox()
        Me.txtSubject = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtSentDate = New System.Windows.Forms.TextBox()
        Me.txtTo = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.btnShowMessageSource = New System.Windows.Forms.Button()
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuPopup})
        '
        'mnuPopup
        '
        Me.mnuPopup.Index = 0
        Me.mnuPopup.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuPopupCopy, Me.mnuPopup1, Me.mnuPopupSelectAll})
        Me.mnuPopup.Text = "ポップアップ"
        Me.mnuPopup.Visible = False
        '
        'mnuPopupCopy
        '
        Me.mnuPopupCopy.Index = 0
        Me.mnuPopupCopy.Text = "コピー(&C)"
        '
        'mnuPopup1
        '
        Me.mnuPopup1.Index = 1
        Me.mnuPopup1.Text = "-"
        '
        'mnuPopupSelectAll
        '
        Me.mnuPopupSelectAll.Index = 2
        Me.mnuPopupSelectAll.Text = "すべて選択(&A)"
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(8, 8)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(392, 272)
        Me.TabControl1.TabIndex = 1
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.txtAttach)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.txtPriority)
        Me.TabPage1.Controls.Add(Me.txtSize)
        Me.TabPage1.Controls.Add(Me.txtReceivedDate)
        Me.TabPage1.Controls.Add(Me.txtFrom)
        Me.TabPage1.Controls.Add(Me.txtSubject)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.txtSentDate)
        Me.TabPage1.Controls.Add(Me.txtTo)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Location = New System.Drawing.Point(4, 21)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(384, 247)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "簡易"
        '
        'txtAttach
        '
        Me.txtAttach.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txtAttach.BackColor = System.Drawing.SystemColors.Control
        Me.txtAttach.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtAttach.Location = New System.Drawing.Point(96, 169)
        Me.txtAttach.Name = "txtAttach"
        Me.txtAttach.ReadOnly = True
        Me.txtAttach.Size = New System.Drawing.Size(272, 12)
        Me.txtAttach.TabIndex = 13
        Me.txtAttach.Text = ""
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label4.Location = New System.Drawing.Point(16, 169)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 16)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "添付 :"
        '
        'txtPriority
        '
        Me.txtPriority.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txtPriority.BackColor = System.Drawing.SystemColors.Control
        Me.txtPriority.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtPriority.Location = New System.Drawing.Point(96, 145)
        Me.txtPriority.Name = "txtPriority"
        Me.txtPriority.ReadOnly = True
        Me.txtPriority.Size = New System.Drawing.Size(272, 12)
        Me.txtPriority.TabIndex = 11
        Me.txtPriority.Text = ""
        '
        'txtSize
        '
        Me.txtSize.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txtSize.BackColor = System.Drawing.SystemColors.Control
        Me.txtSize.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtSize.Location = New System.Drawing.Point(96, 113)
        Me.txtSize.Name = "txtSize"
        Me.txtSize.ReadOnly = True
        Me.txtSize.Size = New System.Drawing.Size(272, 12)
        Me.txtSize.TabIndex = 10
        Me.txtSize.Text = ""
        '
        'txtReceivedDate
        '
        Me.txtReceivedDate.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txtReceivedDate.BackColor = System.Drawing.SystemColors.Control
        Me.txtReceivedDate.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtReceivedDate.Location = New System.Drawing.Point(96, 225)
        Me.txtReceivedDate.Name = "txtReceivedDate"
        Me.txtReceivedDate.ReadOnly = True
        Me.txtReceivedDate.Size = New System.Drawing.Size(272, 12)
        Me.txtReceivedDate.TabIndex = 8
        Me.txtReceivedDate.Text = ""
        '
        'txtFrom
        '
        Me.txtFrom.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txtFrom.BackColor = System.Drawing.SystemColors.Control
        Me.txtFrom.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtFrom.Location = New System.Drawing.Point(96, 49)
        Me.txtFrom.Name = "txtFrom"
        Me.txtFrom.ReadOnly = True
        Me.txtFrom.Size = New System.Drawing.Size(272, 12)
        Me.txtFrom.TabIndex = 7
        Me.txtFrom.Text = ""
        '
        'txtSubject
        '
        Me.txtSubject.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txtSubject.BackColor = System.Drawing.SystemColors.Control
        Me.txtSubject.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtSubject.Location = New System.Drawing.Point(96, 17)
        Me.txtSubject.Name = "txtSubject"
        Me.txtSubject.ReadOnly = True
        Me.txtSubject.Size = New System.Drawing.Size(272, 12)
        Me.txtSubject.TabIndex = 6
        Me.txtSubject.Text = ""
        '
        'Label6
        '
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label6.Location = New System.Drawing.Point(16, 145)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 16)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "重要度 :"
        '
        'Label5
        '
        Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label5.Location = New System.Drawing.Point(16, 113)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(72, 16)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "サイズ :"
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label3.Location = New System.Drawing.Point(16, 225)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "受信日付 :"
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label2.Location = New System.Drawing.Point(16, 49)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "送信者 :"
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label1.Location = New System.Drawing.Point(16, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "件名 :"
        '
        'txtSentDate
        '
        Me.txtSentDate.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txtSentDate.BackColor = System.Drawing.SystemColors.Control
        Me.txtSentDate.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtSentDate.Location = New System.Drawing.Point(96, 201)
        Me.txtSentDate.Name = "txtSentDate"
        Me.txtSentDate.ReadOnly = True
        Me.txtSentDate.Size = New System.Drawing.Size(272, 12)
        Me.txtSentDate.TabIndex = 8
        Me.txtSentDate.Text = ""
        '
        'txtTo
        '
        Me.txtTo.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txtTo.BackColor = System.Drawing.SystemColors.Control
        Me.txtTo.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtTo.Location = New System.Drawing.Point(96, 73)
        Me.txtTo.Name = "txtTo"
        Me.txtTo.ReadOnly = True
        Me.txtTo.Size = New System.Drawing.Size(272, 12)
        Me.txtTo.TabIndex = 9
        Me.txtTo.Text = ""
        '
        'Label7
        '
        Me.Label7.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label7.Location = New System.Drawing.Point(16, 201)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(72, 16)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "送信日付 :"
        '
        'Label8
        '
        Me.Label8.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label8.Location = New System.Drawing.Point(16, 73)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(72, 16)
        Me.Label8.TabIndex = 3
        Me.Label8.Text = "宛先 :"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.btnShowMessageSource)
        Me.TabPage2.Controls.Add(Me.RichTextBox1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 21)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(384, 247)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "詳細"
        '
        'btnShowMessageSource
        '
        Me.btnShowMessageSource.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnShowMessageSource.Location = New System.Drawing.Point(24, 216)
        Me.btnShowMessageSource.Name = "btnShowMessageSource"
        Me.btnShowMessageSource.Size = New System.Drawing.Size(120, 24)
        Me.btnShowMessageSource.TabIndex = 3
        Me.btnShowMessageSource.Text = "メッセージのソース"
        '
        'RichTextBox1
        '
        Me.RichTextBox1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.RichTextBox1.BackColor = System.Drawing.SystemColors.Control
        Me.RichTextBox1.DetectUrls = False
        Me.RichTextBox1.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RichTextBox1.Location = New System.Drawing.Point(8, 8)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.ReadOnly = True
        Me.RichTextBox1.RightMargin = 2147483647
        Me.RichTextBox1.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.ForcedBoth
        Me.RichTextBox1.ShowSelectionMargin = True
        Me.RichTextBox1.Size = New System.Drawing.Size(368, 200)
        Me.RichTextBox1.TabIndex = 2
        Me.RichTextBox1.Text = ""
        Me.RichTextBox1.WordWrap = False
        '
        'Button1
        '
        Me.Button1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Button1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button1.Location = New System.Drawing.Point(280, 288)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(96, 24)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "OK"
        '
        'frmMailProperty
        '
        Me.AcceptButton = Me.Button1
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.CancelButton = Me.Button1
        Me.ClientSize = New System.Drawing.Size(408, 315)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.MinimizeBox = False
        Me.Name = "frmMailProperty"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
