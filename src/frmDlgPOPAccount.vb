' Dialog for creating or editing one mail account's POP receive settings, SMTP send settings and
' auto-reply conditions. The caller picks a mode with NewAccount or EditAccount, and both fill the
' controls through Init. Load gives ResultAccount a fresh account object, so OK writes into that
' new object and only reads the account passed to EditAccount. On OK the controls are checked and
' copied into ResultAccount, and the dialog closes with DialogResult OK. The reply-condition text
' and the FROM condition array are converted both ways by ConvCondiToText and ConvTextToCondi.
Option Strict On
Option Explicit On

Public Class frmDlgPOPAccount
    Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナで生成されたコード "
    Public Sub New()
        MyBase.New()

        ' この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()
        'ポート番号欄は数字だけ（POP・SMTP）、POP のポート番号欄は入ったときに全選択
        AddHandler txtPort.KeyPress, AddressOf txtPort_KeyPress
        AddHandler txtPort.KeyDown, AddressOf txtPort_KeyDown
        AddHandler txtSMTP_Port.KeyPress, AddressOf txtPort_KeyPress
        AddHandler txtSMTP_Port.KeyDown, AddressOf txtPort_KeyDown
        AddHandler txtPort.Enter, AddressOf txtPort_Enter
        ' Only TabControl1 moves focus onto its newly selected page; the other tab controls get no
        ' such handler.
        AddHandler TabControl1.SelectedIndexChanged, AddressOf TabControl1_SelectedIndexChanged
    End Sub
#End Region

#Region "アクセサ"
    ''' <summary>
    ''' Holds an empty account from Load until a successful OK fills it; the caller should read it
    ''' only after the dialog returns DialogResult.OK.
    ''' </summary>
    Public ResultAccount As CMailAccountManager.CMailAccount
#End Region

#Region "定数"
    ''' <summary>
    ''' In edit mode this text fills the password box in place of the real password, and OK compares
    ''' against it to tell whether the password was changed.
    ''' </summary>
    Const MURIMURI As String = "その手は無理です(笑)"
#End Region

#Region "変数"
    ''' <summary>
    ''' Holds the edited account's stored password, which is never put in the text box and is
    ''' written back on OK while the placeholder is untouched.
    ''' </summary>
    Private m_Password As String
    Private m_bEdit As Boolean          '編集モードはTrue, 新規作成モードはFalse
    Private m_EditName As String        '編集するアカウントの元の名前
#End Region

#Region "デフォルト設定"
    Const POP_PORT As Integer = 110
    Const SMTP_PORT As Integer = 25
#End Region

#Region "フォームロード"
    Private Sub frmDlgPOPAccount_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' In either mode OK fills this new object rather than the account given to EditAccount.
        ResultAccount = New CMailAccountManager.CMailAccount
        Me.TabControl1.TabPages(0).Focus()
    End Sub
#End Region

#Region "初期化処理"
    Private Sub Init()
        Me.txtAccountName.Text = "アカウント名"                                     '最初の文字として入力させる
        Me.txtPassword.PasswordChar = "*"c                                          '入力制限
        Me.txtPort.ImeMode = Windows.Forms.ImeMode.Disable                          '日本語入力制限
        Me.txtPort.Text = CStr(POP_PORT)
        Me.cbxAPOPAlgorithm.Items.Clear()
        Me.cbxAPOPAlgorithm.Items.Add("なし")
        Me.cbxAPOPAlgorithm.Items.Add("MD5")
        Me.cbxAPOPAlgorithm.Items.Add("SHA-1")
        ' OK casts indexes 0 to 2 straight to ENUM_APOP_ALGORITHM, so this item order must follow
        ' the enum's numeric values.
        Me.cbxAPOPAlgorithm.SelectedIndex = 0
        VisualStyleTabControl(Me.TabControl1)
        VisualStyleTabControl(Me.TabControl2)
        VisualStyleTabControl(Me.TabControl3)
        VisualStyleTabControl(Me.TabControl4)
        ' New accounts start enabled, and OK forces Enabled to True outside edit mode whatever
        ' this box says.
        Me.chkPOPEnabled.Checked = True
        Me.txtMailAddress.Text = ""
        Me.txtSMTP_Host.Text = ""
        Me.txtSMTP_UserName.Text = ""
        Me.txtSMTP_Port.Text = CStr(SMTP_PORT)
        Me.chkSMTPEnabled.Checked = False
        Me.txtSMTP_Res_If.Text = ""
        Me.txtSMTP_Res_MailHeader.Text = ""
        Me.txtSMTP_Res_MailBody.Text = ""

        ' Focus plus SelectAll lets the first keystroke replace the placeholder name.
        Me.txtAccountName.Focus()
        Me.txtAccountName.SelectAll()
    End Sub
#End Region

#Region "新規作成宣言"
    Public Sub NewAccount()
        m_bEdit = False
        Me.Text = "新規作成"
        Init()
    End Sub
#End Region

#Region "編集宣言"
    Public Sub EditAccount(ByVal Account As CMailAccountManager.CMailAccount)
        m_bEdit = True
        Me.Text = "編集"
        Init()              'クリアしておく

        'アカウントからデータを取得
        With Account
            Me.txtAccountName.Text = .Name
            ' Kept so that OK can skip the duplicate-name check when the name is unchanged.
            m_EditName = .Name
            Me.txtHost.Text = .Host
            Me.txtUserName.Text = .UserName
            m_Password = .Password
            Me.txtPassword.Text = MURIMURI
            Me.chkPOPEnabled.Checked = .Enabled
            ' If the port cannot be shown, the box keeps the default 110 that Init set.
            Try
                Me.txtPort.Text = CStr(.Port)
            Catch : End Try
            ' An algorithm value beyond the three list entries makes SelectedIndex throw; the
            ' error is ignored and the box stays on index 0.
            Try
                Me.cbxAPOPAlgorithm.SelectedIndex = CInt(.Algorithm)
            Catch : End Try
            ' Only UIDL ticks the box, and OK turns an unticked box into LIST, so any other mode
            ' is saved as LIST.
            Me.chkMailCheck.Checked = (.MailCheckMode = CMailAccountManager.CMailAccount.ENUM_MAILCHECK_MODE.UIDL)

            With .SMTP
                Me.chkSMTPEnabled.Checked = .bEnabled
                Me.txtMailAddress.Text = .MailAddress
                Me.txtSMTP_Host.Text = .Host
                Me.txtSMTP_UserName.Text = .UserName
                Me.txtSMTP_Port.Text = CStr(.Port)
                With .Responce
                    Me.txtSMTP_Res_If.Text = ConvCondiToText(.ConditionalItems)
                    Me.txtSMTP_Res_MailHeader.Text = .Mail.Header
                    Me.txtSMTP_Res_MailBody.Text = .Mail.Body
                End With
            End With

        End With
    End Sub
#End Region

#Region "条件配列のカラム配列にする"
    ''' <summary>
    ''' Adds the value of each condition whose name is FROM in any letter case, with a CrLf after
    ''' each, and skips Nothing items and names. For example FROM a@x, TO c@z, from b@y gives a@x
    ''' CrLf b@y CrLf, and a Nothing array gives an empty string.
    ''' </summary>
    Function ConvCondiToText(ByVal condi() As CMailAccountManager.CMailAccount.AutoResponceAccount.Conditional) As String
        If condi Is Nothing Then Return ""
        Dim i As Integer
        Dim strReturnValue As String = ""
        For i = 0 To condi.Length - 1
            If condi(i) Is Nothing Then Continue For
            If condi(i).Name Is Nothing Then Continue For
            If UCase(condi(i).Name) = "FROM" Then
                strReturnValue = strReturnValue & condi(i).Value & vbCrLf
            End If
        Next
        Return strReturnValue
    End Function
#End Region

    ''' <summary>
    ''' Folds CrLf to Lf first so it is not doubled, then expands every Lf to CrLf. For example a
    ''' CrLf b Lf c becomes a CrLf b CrLf c.
    ''' </summary>
    Private Shared Function ToCrLf(ByVal s As String) As String
        Return Replace(Replace(s, vbCrLf, vbLf), vbLf, vbCrLf)
    End Function

#Region "条件カラム配列を条件配列にする"
    Function ConvTextToCondi(ByVal strText As String) As CMailAccountManager.CMailAccount.AutoResponceAccount.Conditional()
        Dim condi() As CMailAccountManager.CMailAccount.AutoResponceAccount.Conditional = Nothing
        Dim i, num As Integer
        Dim each_mailaddress() As String
        ' Empty lines are skipped, so "a@x" CrLf CrLf "b@y" gives two FROM items. With no address
        ' at all the result is Nothing, not an empty array.
        ' Mono の複数行テキストボックスでは改行が LF だけなので、どちらでも分ける
        each_mailaddress = Split(Replace(strText, vbCrLf, vbLf), vbLf)
        For i = 0 To each_mailaddress.Length - 1
            If each_mailaddress(i) = "" Then Continue For
            If condi Is Nothing Then num = 0 Else num = condi.Length 'not 0
            ' ReDim Preserve grows the array by one slot for each address and keeps the earlier
            ' items.
            ReDim Preserve condi(num)
            condi(num) = New CMailAccountManager.CMailAccount.AutoResponceAccount.Conditional
            condi(num).Name = "FROM"
            condi(num).Value = each_mailaddress(i)
        Next
        Return condi
    End Function
#End Region

#Region "ポート番号欄に数字だけ入力を許可する"
    Private Sub txtPort_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Lets through only the digits 0 to 9 and backspace; any other typed character, such as a
        ' minus sign or a space, is dropped.
        If (e.KeyChar < "0"c Or e.KeyChar > "9"c) And e.KeyChar <> vbBack Then
            'バックスペース以外の特殊文字を許可しない
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Only Delete, Left, Right, Escape, Alt and F4 pass; every other key is marked handled.
    ''' </summary>
    Private Sub txtPort_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        'カーソル移動キーとペースト・コピー以外無効にする
        Select Case e.KeyValue
            Case System.Windows.Forms.Keys.Delete, System.Windows.Forms.Keys.Left, System.Windows.Forms.Keys.Right, System.Windows.Forms.Keys.Escape, System.Windows.Forms.Keys.Alt, System.Windows.Forms.Keys.F4
            Case Else
                e.Handled = True 'イベントをキャンセル
        End Select
    End Sub
#End Region

#Region "標準の POPポートに戻す"
    Private Sub btnDefaultPort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefaultPort.Click
        Me.txtPort.Text = CStr(POP_PORT)
    End Sub
#End Region

#Region "OK"
    ''' <summary>
    ''' Every failure path below leaves the dialog open and reports with a message box.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            'アカウント=空の時にエラー
            If Me.txtAccountName.Text = "" Then
                MsgBox("アカウント名が空です", MsgBoxStyle.OKOnly Or MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            ' The duplicate-name check runs when creating, and when editing changes the name.
            If Not m_bEdit OrElse Me.txtAccountName.Text <> m_EditName Then
                'アカウント=既存のアカウントのとき重複エラー
                Dim i As Integer
                ' Walks every account in the global manager by index, looking for a name equal to
                ' the typed one.
                For i = 0 To g_MailAccountManager.Count - 1
                    If g_MailAccountManager(i).Name = Me.txtAccountName.Text Then
                        MsgBox("既に同じ名前のアカウントが存在します。" & vbCrLf & "別の名前を指定してください。", MsgBoxStyle.OKOnly Or MsgBoxStyle.Exclamation)
                        Exit Sub
                    End If
                Next
            End If

            With Me.ResultAccount
                .Name = Me.txtAccountName.Text
                .Host = Me.txtHost.Text
                ' CInt throws on empty, non-numeric or overflowing text, and the Catch below
                ' reports it; fields assigned before that point are already changed in
                ' ResultAccount.
                .Port = CInt(Me.txtPort.Text)
                .UserName = Me.txtUserName.Text
                If m_bEdit AndAlso Me.txtPassword.Text = MURIMURI Then
                    .Password = m_Password                      '編集モードで、しかもパスワードに手を加えていなかったら、元の暗号化されたパスワードを採用
                Else
                    .Password = Me.txtPassword.Text
                End If
                .Algorithm = CType(Me.cbxAPOPAlgorithm.SelectedIndex, CMailAccountManager.CMailAccount.ENUM_APOP_ALGORITHM)
                ' IIf returns Object, so the chosen mode has to be cast back to the enum.
                .MailCheckMode = CType(IIf(Me.chkMailCheck.Checked, CMailAccountManager.CMailAccount.ENUM_MAILCHECK_MODE.UIDL, CMailAccountManager.CMailAccount.ENUM_MAILCHECK_MODE.LIST), CMailAccountManager.CMailAccount.ENUM_MAILCHECK_MODE)
                If Not m_bEdit Then
                    .Enabled = True                             '新規ならば、自動ではアカウントを使用する
                Else
                    .Enabled = Me.chkPOPEnabled.Checked
                End If

                With .SMTP
                    .bEnabled = Me.chkSMTPEnabled.Checked
                    .MailAddress = Me.txtMailAddress.Text
                    .Host = Me.txtSMTP_Host.Text
                    .UserName = Me.txtSMTP_UserName.Text
                    ' The SMTP port takes the same CInt failure path as the POP port.
                    .Port = CInt(Me.txtSMTP_Port.Text)
                    .Responce.ConditionalItems = ConvTextToCondi(Me.txtSMTP_Res_If.Text)
                    ' Only the header goes through TrimCrLf; the body is stored as typed, with CRLF line ends
                    ' (Mono の複数行テキストボックスの改行は LF だけ).
                    .Responce.Mail.Header = TrimCrLf(ToCrLf(Me.txtSMTP_Res_MailHeader.Text))
                    .Responce.Mail.Body = ToCrLf(Me.txtSMTP_Res_MailBody.Text)
                End With

            End With

            ' The caller reads ResultAccount on this result, and Close then ends the dialog.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Catch
            ' Any exception in the block lands here, most often a port conversion, and the dialog
            ' stays open for another try.
            MsgBox("不正な入力があります", MsgBoxStyle.OKOnly Or MsgBoxStyle.Exclamation)
        End Try
    End Sub
#End Region

#Region "キャンセル"
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' On Cancel the caller should ignore ResultAccount.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
#End Region

#Region "タブ選択時に選択されたタブにフォーカスを移す"
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.TabControl1.TabPages.Item(Me.TabControl1.SelectedIndex).Focus()
    End Sub
#End Region

    Private Sub txtPort_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Selecting the whole port on entry lets a newly typed number replace the old one.
        Me.txtPort.SelectAll()
    End Sub

    Private Sub btnDefaultSMTPPort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefaultSMTPPort.Click
        ' Puts back 25, the same SMTP port that Init sets for new accounts.
        Me.txtSMTP_Port.Text = CStr(SMTP_PORT)
    End Sub
End Class
