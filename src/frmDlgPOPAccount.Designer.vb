Option Explicit On
Partial Class frmDlgPOPAccount
#Region "Windows フォーム デザイナで生成されたコード "
    ' Form は、コンポーネント一覧に後処理を実行するために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents TabControl2 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtHost As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chkSMTPEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents chkPOPEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents TabControl3 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents txtAccountName As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtSMTP_UserName As System.Windows.Forms.TextBox
    Friend WithEvents txtSMTP_Host As System.Windows.Forms.TextBox
    Friend WithEvents txtSMTP_Port As System.Windows.Forms.TextBox
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents TabControl4 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage7 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage8 As System.Windows.Forms.TabPage
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtSMTP_Res_MailHeader As System.Windows.Forms.TextBox
    Friend WithEvents txtSMTP_Res_MailBody As System.Windows.Forms.TextBox
    Friend WithEvents txtSMTP_Res_If As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtMailAddress As System.Windows.Forms.TextBox
    Friend WithEvents chkMailCheck As System.Windows.Forms.CheckBox
    Friend WithEvents cbxAPOPAlgorithm As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnDefaultPort As System.Windows.Forms.Button
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnDefaultSMTPPort As System.Windows.Forms.Button
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label

    ' メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    ' Windows フォーム デザイナを使用して変更できます。  
    ' コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.TabControl2 = New System.Windows.Forms.TabControl
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.chkPOPEnabled = New System.Windows.Forms.CheckBox
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.chkMailCheck = New System.Windows.Forms.CheckBox
        Me.cbxAPOPAlgorithm = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.btnDefaultPort = New System.Windows.Forms.Button
        Me.txtPort = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtUserName = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtHost = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.TabControl3 = New System.Windows.Forms.TabControl
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.btnDefaultSMTPPort = New System.Windows.Forms.Button
        Me.txtMailAddress = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.txtSMTP_Port = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtSMTP_UserName = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtSMTP_Host = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.TabPage6 = New System.Windows.Forms.TabPage
        Me.TabControl4 = New System.Windows.Forms.TabControl
        Me.TabPage7 = New System.Windows.Forms.TabPage
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtSMTP_Res_If = New System.Windows.Forms.TextBox
        Me.TabPage8 = New System.Windows.Forms.TabPage
        Me.txtSMTP_Res_MailBody = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtSMTP_Res_MailHeader = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.chkSMTPEnabled = New System.Windows.Forms.CheckBox
        Me.txtAccountName = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.TabControl2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabControl3.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.TabControl4.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.TabPage8.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(264, 384)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(88, 24)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(368, 384)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 24)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "キャンセル"
        '
        'TabControl2
        '
        Me.TabControl2.Controls.Add(Me.TabPage3)
        Me.TabControl2.Controls.Add(Me.TabPage4)
        Me.TabControl2.Location = New System.Drawing.Point(8, 48)
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.SelectedIndex = 0
        Me.TabControl2.Size = New System.Drawing.Size(464, 328)
        Me.TabControl2.TabIndex = 2
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.chkPOPEnabled)
        Me.TabPage3.Controls.Add(Me.TabControl1)
        Me.TabPage3.Location = New System.Drawing.Point(4, 21)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(456, 303)
        Me.TabPage3.TabIndex = 0
        Me.TabPage3.Text = "受信 (POP)"
        '
        'chkPOPEnabled
        '
        Me.chkPOPEnabled.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkPOPEnabled.Location = New System.Drawing.Point(16, 16)
        Me.chkPOPEnabled.Name = "chkPOPEnabled"
        Me.chkPOPEnabled.Size = New System.Drawing.Size(280, 16)
        Me.chkPOPEnabled.TabIndex = 1
        Me.chkPOPEnabled.Text = "このアカウントを自動メールチェックで使用する"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Location = New System.Drawing.Point(8, 48)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(440, 248)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Label15)
        Me.TabPage1.Controls.Add(Me.Label14)
        Me.TabPage1.Controls.Add(Me.chkMailCheck)
        Me.TabPage1.Controls.Add(Me.cbxAPOPAlgorithm)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.btnDefaultPort)
        Me.TabPage1.Controls.Add(Me.txtPort)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.txtPassword)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.txtUserName)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.txtHost)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 21)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(432, 223)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "基本"
        '
        'Label15
        '
        Me.Label15.Font = New System.Drawing.Font("ＭＳ ゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label15.Location = New System.Drawing.Point(280, 64)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(136, 24)
        Me.Label15.TabIndex = 13
        Me.Label15.Text = "例) taro"
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("ＭＳ ゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label14.Location = New System.Drawing.Point(280, 24)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(136, 24)
        Me.Label14.TabIndex = 12
        Me.Label14.Text = "例) pop.isp.net"
        '
        'chkMailCheck
        '
        Me.chkMailCheck.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkMailCheck.Location = New System.Drawing.Point(16, 192)
        Me.chkMailCheck.Name = "chkMailCheck"
        Me.chkMailCheck.Size = New System.Drawing.Size(192, 16)
        Me.chkMailCheck.TabIndex = 11
        Me.chkMailCheck.Text = "高速にメールチェックする"
        '
        'cbxAPOPAlgorithm
        '
        Me.cbxAPOPAlgorithm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxAPOPAlgorithm.Location = New System.Drawing.Point(128, 160)
        Me.cbxAPOPAlgorithm.Name = "cbxAPOPAlgorithm"
        Me.cbxAPOPAlgorithm.Size = New System.Drawing.Size(96, 20)
        Me.cbxAPOPAlgorithm.TabIndex = 10
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(16, 160)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(104, 16)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "&APOP アルゴリズム"
        '
        'btnDefaultPort
        '
        Me.btnDefaultPort.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDefaultPort.Location = New System.Drawing.Point(200, 128)
        Me.btnDefaultPort.Name = "btnDefaultPort"
        Me.btnDefaultPort.Size = New System.Drawing.Size(104, 24)
        Me.btnDefaultPort.TabIndex = 8
        Me.btnDefaultPort.Text = "標準に戻す(&D)"
        '
        'txtPort
        '
        Me.txtPort.Location = New System.Drawing.Point(128, 128)
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(64, 19)
        Me.txtPort.TabIndex = 7
        Me.txtPort.Text = ""
        Me.txtPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(16, 128)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(96, 16)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "POPポート(&P)"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(128, 96)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(144, 19)
        Me.txtPassword.TabIndex = 5
        Me.txtPassword.Text = ""
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 96)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 16)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "パスワード(&P)"
        '
        'txtUserName
        '
        Me.txtUserName.Font = New System.Drawing.Font("ＭＳ ゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtUserName.Location = New System.Drawing.Point(128, 64)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(144, 19)
        Me.txtUserName.TabIndex = 3
        Me.txtUserName.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "ユーザー名(&U)"
        '
        'txtHost
        '
        Me.txtHost.Font = New System.Drawing.Font("ＭＳ ゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtHost.Location = New System.Drawing.Point(128, 24)
        Me.txtHost.Name = "txtHost"
        Me.txtHost.Size = New System.Drawing.Size(144, 19)
        Me.txtHost.TabIndex = 1
        Me.txtHost.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "POPホスト(&H)"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.TabControl3)
        Me.TabPage4.Controls.Add(Me.chkSMTPEnabled)
        Me.TabPage4.Location = New System.Drawing.Point(4, 21)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(456, 303)
        Me.TabPage4.TabIndex = 1
        Me.TabPage4.Text = "送信 (SMTP)"
        '
        'TabControl3
        '
        Me.TabControl3.Controls.Add(Me.TabPage5)
        Me.TabControl3.Controls.Add(Me.TabPage6)
        Me.TabControl3.Location = New System.Drawing.Point(8, 48)
        Me.TabControl3.Name = "TabControl3"
        Me.TabControl3.SelectedIndex = 0
        Me.TabControl3.Size = New System.Drawing.Size(440, 248)
        Me.TabControl3.TabIndex = 0
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.Label18)
        Me.TabPage5.Controls.Add(Me.Label17)
        Me.TabPage5.Controls.Add(Me.Label16)
        Me.TabPage5.Controls.Add(Me.btnDefaultSMTPPort)
        Me.TabPage5.Controls.Add(Me.txtMailAddress)
        Me.TabPage5.Controls.Add(Me.Label13)
        Me.TabPage5.Controls.Add(Me.txtSMTP_Port)
        Me.TabPage5.Controls.Add(Me.Label9)
        Me.TabPage5.Controls.Add(Me.txtSMTP_UserName)
        Me.TabPage5.Controls.Add(Me.Label8)
        Me.TabPage5.Controls.Add(Me.txtSMTP_Host)
        Me.TabPage5.Controls.Add(Me.Label7)
        Me.TabPage5.Location = New System.Drawing.Point(4, 21)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(432, 223)
        Me.TabPage5.TabIndex = 0
        Me.TabPage5.Text = "基本"
        '
        'Label18
        '
        Me.Label18.Font = New System.Drawing.Font("ＭＳ ゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label18.Location = New System.Drawing.Point(280, 88)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(136, 24)
        Me.Label18.TabIndex = 11
        Me.Label18.Text = "yamada"
        '
        'Label17
        '
        Me.Label17.Font = New System.Drawing.Font("ＭＳ ゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label17.Location = New System.Drawing.Point(280, 56)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(136, 24)
        Me.Label17.TabIndex = 10
        Me.Label17.Text = "smtp.mailhost.example"
        '
        'Label16
        '
        Me.Label16.Font = New System.Drawing.Font("ＭＳ ゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label16.Location = New System.Drawing.Point(280, 24)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(136, 24)
        Me.Label16.TabIndex = 9
        Me.Label16.Text = "yamada@mailhost.example"
        '
        'btnDefaultSMTPPort
        '
        Me.btnDefaultSMTPPort.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDefaultSMTPPort.Location = New System.Drawing.Point(200, 128)
        Me.btnDefaultSMTPPort.Name = "btnDefaultSMTPPort"
        Me.btnDefaultSMTPPort.Size = New System.Drawing.Size(104, 24)
        Me.btnDefaultSMTPPort.TabIndex = 8
        Me.btnDefaultSMTPPort.Text = "標準に戻す(&D)"
        '
        'txtMailAddress
        '
        Me.txtMailAddress.Font = New System.Drawing.Font("ＭＳ ゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMailAddress.Location = New System.Drawing.Point(128, 24)
        Me.txtMailAddress.Name = "txtMailAddress"
        Me.txtMailAddress.Size = New System.Drawing.Size(144, 19)
        Me.txtMailAddress.TabIndex = 1
        Me.txtMailAddress.Text = ""
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(16, 24)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(88, 16)
        Me.Label13.TabIndex = 0
        Me.Label13.Text = "メールアドレス(&M)"
        '
        'txtSMTP_Port
        '
        Me.txtSMTP_Port.Location = New System.Drawing.Point(128, 128)
        Me.txtSMTP_Port.Name = "txtSMTP_Port"
        Me.txtSMTP_Port.Size = New System.Drawing.Size(64, 19)
        Me.txtSMTP_Port.TabIndex = 7
        Me.txtSMTP_Port.Text = ""
        Me.txtSMTP_Port.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(16, 128)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(80, 16)
        Me.Label9.TabIndex = 6
        Me.Label9.Text = "SMTPポート(&P)"
        '
        'txtSMTP_UserName
        '
        Me.txtSMTP_UserName.Font = New System.Drawing.Font("ＭＳ ゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSMTP_UserName.Location = New System.Drawing.Point(128, 88)
        Me.txtSMTP_UserName.Name = "txtSMTP_UserName"
        Me.txtSMTP_UserName.Size = New System.Drawing.Size(144, 19)
        Me.txtSMTP_UserName.TabIndex = 5
        Me.txtSMTP_UserName.Text = ""
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(16, 88)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(80, 16)
        Me.Label8.TabIndex = 4
        Me.Label8.Text = "ユーザー名(&U)"
        '
        'txtSMTP_Host
        '
        Me.txtSMTP_Host.Font = New System.Drawing.Font("ＭＳ ゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSMTP_Host.Location = New System.Drawing.Point(128, 56)
        Me.txtSMTP_Host.Name = "txtSMTP_Host"
        Me.txtSMTP_Host.Size = New System.Drawing.Size(144, 19)
        Me.txtSMTP_Host.TabIndex = 3
        Me.txtSMTP_Host.Text = ""
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(16, 56)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(104, 16)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "SMTPホスト名(&H)"
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.TabControl4)
        Me.TabPage6.Location = New System.Drawing.Point(4, 21)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Size = New System.Drawing.Size(432, 223)
        Me.TabPage6.TabIndex = 1
        Me.TabPage6.Text = "自動返信"
        '
        'TabControl4
        '
        Me.TabControl4.Controls.Add(Me.TabPage7)
        Me.TabControl4.Controls.Add(Me.TabPage8)
        Me.TabControl4.Location = New System.Drawing.Point(8, 8)
        Me.TabControl4.Name = "TabControl4"
        Me.TabControl4.SelectedIndex = 0
        Me.TabControl4.Size = New System.Drawing.Size(416, 208)
        Me.TabControl4.TabIndex = 0
        '
        'TabPage7
        '
        Me.TabPage7.Controls.Add(Me.Label12)
        Me.TabPage7.Controls.Add(Me.txtSMTP_Res_If)
        Me.TabPage7.Location = New System.Drawing.Point(4, 21)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Size = New System.Drawing.Size(408, 183)
        Me.TabPage7.TabIndex = 0
        Me.TabPage7.Text = "返信条件"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(8, 16)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(264, 16)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "次のメールアドレスのとき返信します"
        '
        'txtSMTP_Res_If
        '
        Me.txtSMTP_Res_If.Font = New System.Drawing.Font("ＭＳ ゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSMTP_Res_If.Location = New System.Drawing.Point(8, 32)
        Me.txtSMTP_Res_If.Multiline = True
        Me.txtSMTP_Res_If.Name = "txtSMTP_Res_If"
        Me.txtSMTP_Res_If.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtSMTP_Res_If.Size = New System.Drawing.Size(392, 144)
        Me.txtSMTP_Res_If.TabIndex = 1
        Me.txtSMTP_Res_If.Text = ""
        Me.txtSMTP_Res_If.WordWrap = False
        '
        'TabPage8
        '
        Me.TabPage8.Controls.Add(Me.txtSMTP_Res_MailBody)
        Me.TabPage8.Controls.Add(Me.Label11)
        Me.TabPage8.Controls.Add(Me.txtSMTP_Res_MailHeader)
        Me.TabPage8.Controls.Add(Me.Label10)
        Me.TabPage8.Location = New System.Drawing.Point(4, 21)
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.Size = New System.Drawing.Size(408, 183)
        Me.TabPage8.TabIndex = 1
        Me.TabPage8.Text = "返信メール"
        '
        'txtSMTP_Res_MailBody
        '
        Me.txtSMTP_Res_MailBody.Font = New System.Drawing.Font("ＭＳ ゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSMTP_Res_MailBody.Location = New System.Drawing.Point(208, 32)
        Me.txtSMTP_Res_MailBody.Multiline = True
        Me.txtSMTP_Res_MailBody.Name = "txtSMTP_Res_MailBody"
        Me.txtSMTP_Res_MailBody.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtSMTP_Res_MailBody.Size = New System.Drawing.Size(192, 144)
        Me.txtSMTP_Res_MailBody.TabIndex = 3
        Me.txtSMTP_Res_MailBody.Text = ""
        Me.txtSMTP_Res_MailBody.WordWrap = False
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(208, 16)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(184, 16)
        Me.Label11.TabIndex = 2
        Me.Label11.Text = "本文"
        '
        'txtSMTP_Res_MailHeader
        '
        Me.txtSMTP_Res_MailHeader.Font = New System.Drawing.Font("ＭＳ ゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSMTP_Res_MailHeader.Location = New System.Drawing.Point(8, 32)
        Me.txtSMTP_Res_MailHeader.Multiline = True
        Me.txtSMTP_Res_MailHeader.Name = "txtSMTP_Res_MailHeader"
        Me.txtSMTP_Res_MailHeader.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtSMTP_Res_MailHeader.Size = New System.Drawing.Size(192, 144)
        Me.txtSMTP_Res_MailHeader.TabIndex = 1
        Me.txtSMTP_Res_MailHeader.Text = ""
        Me.txtSMTP_Res_MailHeader.WordWrap = False
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(8, 16)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(184, 16)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "ヘッダー"
        '
        'chkSMTPEnabled
        '
        Me.chkSMTPEnabled.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSMTPEnabled.Location = New System.Drawing.Point(16, 16)
        Me.chkSMTPEnabled.Name = "chkSMTPEnabled"
        Me.chkSMTPEnabled.Size = New System.Drawing.Size(304, 16)
        Me.chkSMTPEnabled.TabIndex = 0
        Me.chkSMTPEnabled.Text = "このアカウントを自動返信で使用する"
        '
        'txtAccountName
        '
        Me.txtAccountName.Font = New System.Drawing.Font("ＭＳ ゴシック", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtAccountName.Location = New System.Drawing.Point(120, 16)
        Me.txtAccountName.Name = "txtAccountName"
        Me.txtAccountName.Size = New System.Drawing.Size(176, 19)
        Me.txtAccountName.TabIndex = 1
        Me.txtAccountName.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(24, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "アカウント名(&N)"
        '
        'frmDlgPOPAccount
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(482, 416)
        Me.Controls.Add(Me.txtAccountName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TabControl2)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDlgPOPAccount"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.TabControl2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.TabControl3.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage6.ResumeLayout(False)
        Me.TabControl4.ResumeLayout(False)
        Me.TabPage7.ResumeLayout(False)
        Me.TabPage8.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
