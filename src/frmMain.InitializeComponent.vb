#Region "Imports"
Imports System.ComponentModel
Imports System.Runtime.InteropServices.Marshal
Imports System.Threading
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.Compatibility
#End Region

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナー で生成されたコード "

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディタを使って変更しないでください。

    'メモ: Windows フォーム デザイナーで変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.lvwMail = New System.Windows.Forms.ListView
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.lvwIgnore = New System.Windows.Forms.ListView
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.tbbMailCheck = New System.Windows.Forms.ToolBarButton
        Me.tbbSepa1 = New System.Windows.Forms.ToolBarButton
        Me.tbbOpen = New System.Windows.Forms.ToolBarButton
        Me.tbbSaveAs = New System.Windows.Forms.ToolBarButton
        Me.tbbDelete = New System.Windows.Forms.ToolBarButton
        Me.tbbSepa2 = New System.Windows.Forms.ToolBarButton
        Me.tbbIgnore = New System.Windows.Forms.ToolBarButton
        Me.tbbAccount = New System.Windows.Forms.ToolBarButton
        Me.tbbSetting = New System.Windows.Forms.ToolBarButton
        Me.tbbSepa3 = New System.Windows.Forms.ToolBarButton
        Me.tbbAbout = New System.Windows.Forms.ToolBarButton
        Me.tbbSepa4 = New System.Windows.Forms.ToolBarButton
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.ImageList3 = New System.Windows.Forms.ImageList(Me.components)
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 44)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(616, 122)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.lvwMail)
        Me.TabPage1.Location = New System.Drawing.Point(4, 21)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(608, 97)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "メールリスト"
        '
        'lvwMail
        '
        Me.lvwMail.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lvwMail.BackColor = System.Drawing.Color.White
        Me.lvwMail.Location = New System.Drawing.Point(0, 0)
        Me.lvwMail.Name = "lvwMail"
        Me.lvwMail.Size = New System.Drawing.Size(608, 98)
        Me.lvwMail.SmallImageList = Me.ImageList2
        Me.lvwMail.TabIndex = 0
        Me.lvwMail.View = System.Windows.Forms.View.Details
        '
        'ImageList2
        '
        Me.ImageList2.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.ImageList2.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.lvwIgnore)
        Me.TabPage2.Location = New System.Drawing.Point(4, 21)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(608, 97)
        Me.TabPage2.TabIndex = 2
        Me.TabPage2.Text = "無視メール"
        '
        'lvwIgnore
        '
        Me.lvwIgnore.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lvwIgnore.BackColor = System.Drawing.Color.White
        Me.lvwIgnore.Location = New System.Drawing.Point(0, 0)
        Me.lvwIgnore.Name = "lvwIgnore"
        Me.lvwIgnore.Size = New System.Drawing.Size(608, 122)
        Me.lvwIgnore.TabIndex = 1
        Me.lvwIgnore.View = System.Windows.Forms.View.Details
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.RichTextBox1)
        Me.TabPage3.Location = New System.Drawing.Point(4, 21)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(608, 97)
        Me.TabPage3.TabIndex = 1
        Me.TabPage3.Text = "通信ログ"
        '
        'RichTextBox1
        '
        Me.RichTextBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.RichTextBox1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RichTextBox1.Location = New System.Drawing.Point(0, 0)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.ReadOnly = True
        Me.RichTextBox1.RightMargin = 2147483647
        Me.RichTextBox1.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.ForcedBoth
        Me.RichTextBox1.Size = New System.Drawing.Size(608, 122)
        Me.RichTextBox1.TabIndex = 0
        Me.RichTextBox1.Text = ""
        Me.RichTextBox1.WordWrap = False
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 166)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Size = New System.Drawing.Size(616, 24)
        Me.StatusBar1.TabIndex = 1
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(476, 172)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(112, 15)
        Me.ProgressBar1.TabIndex = 2
        '
        'ToolBar1
        '
        Me.ToolBar1.AutoSize = False
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbbMailCheck, Me.tbbSepa1, Me.tbbOpen, Me.tbbSaveAs, Me.tbbDelete, Me.tbbSepa2, Me.tbbIgnore, Me.tbbAccount, Me.tbbSetting, Me.tbbSepa3, Me.tbbAbout, Me.tbbSepa4})
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.ImageList = Me.ImageList1
        Me.ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(616, 36)
        Me.ToolBar1.TabIndex = 3
        '
        'tbbMailCheck
        '
        Me.tbbMailCheck.ImageIndex = 1
        Me.tbbMailCheck.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.tbbMailCheck.ToolTipText = "メールチェック"
        '
        'tbbSepa1
        '
        Me.tbbSepa1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbOpen
        '
        Me.tbbOpen.ImageIndex = 2
        Me.tbbOpen.ToolTipText = "メールを開く"
        '
        'tbbSaveAs
        '
        Me.tbbSaveAs.ImageIndex = 3
        Me.tbbSaveAs.ToolTipText = "メールの保存"
        '
        'tbbDelete
        '
        Me.tbbDelete.ImageIndex = 4
        Me.tbbDelete.ToolTipText = "メールの削除"
        '
        'tbbSepa2
        '
        Me.tbbSepa2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbIgnore
        '
        Me.tbbIgnore.ImageIndex = 5
        Me.tbbIgnore.ToolTipText = "無視メール"
        '
        'tbbAccount
        '
        Me.tbbAccount.ImageIndex = 6
        Me.tbbAccount.ToolTipText = "アカウント"
        '
        'tbbSetting
        '
        Me.tbbSetting.ImageIndex = 7
        Me.tbbSetting.ToolTipText = "オプション"
        '
        'tbbSepa3
        '
        Me.tbbSepa3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbAbout
        '
        Me.tbbAbout.ImageIndex = 8
        Me.tbbAbout.ToolTipText = "バージョン情報"
        '
        'tbbSepa4
        '
        Me.tbbSepa4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(24, 24)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Magenta
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 36)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(616, 8)
        Me.Panel1.TabIndex = 4
        '
        'Timer2
        '
        '
        'ImageList3
        '
        Me.ImageList3.ImageSize = New System.Drawing.Size(24, 24)
        Me.ImageList3.ImageStream = CType(resources.GetObject("ImageList3.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList3.TransparentColor = System.Drawing.Color.Magenta
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(616, 190)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ToolBar1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

#Region "Declarations"
    ''' <summary>
    ''' InitializeComponent never creates this field, unlike the designer controls above, so it
    ''' stays Nothing until some other code assigns an instance. Until then, no CNotifyIcon events
    ''' reach this form's handlers.
    ''' </summary>
    Private WithEvents NotifyIcon1 As CNotifyIcon
    ''' <summary>
    ''' WithEvents wires Handles clauses to whatever object this field holds, and reassigning it
    ''' moves them to the new object.
    ''' </summary>
    Private WithEvents POP As CPOPSocket
#End Region

End Class
