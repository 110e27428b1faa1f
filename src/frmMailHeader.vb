Imports System.IO

''' <summary>
''' メールファイルのソースをそのまま読み取り専用で表示する。Esc で閉じる。
''' </summary>
Public Class frmMailHeader
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtSource As System.Windows.Forms.TextBox

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.txtSource = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'txtSource
        '
        Me.txtSource.BackColor = System.Drawing.SystemColors.Window
        Me.txtSource.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtSource.Font = New System.Drawing.Font(System.Drawing.FontFamily.GenericMonospace, 9.0!)
        Me.txtSource.MaxLength = 0
        Me.txtSource.Multiline = True
        Me.txtSource.Name = "txtSource"
        Me.txtSource.ReadOnly = True
        Me.txtSource.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtSource.TabIndex = 0
        Me.txtSource.WordWrap = False
        '
        'frmMailHeader
        '
        Me.ClientSize = New System.Drawing.Size(560, 400)
        Me.Controls.Add(Me.txtSource)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "frmMailHeader"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "メッセージのソース"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    ''' <summary>
    ''' メールファイルを読んで表示する。メールファイルは他と同じく Shift_JIS として読む。
    ''' </summary>
    Public Sub SetFilePath(ByVal strFilePath As String)
        Try
            Dim bytes() As Byte = File.ReadAllBytes(strFilePath)
            txtSource.Text = System.Text.Encoding.GetEncoding(CFile.ENUM_ENCODING_NAME.SHIFT_JIS).GetString(bytes)
        Catch ex As Exception
            txtSource.Text = ""
            MsgBox("メールファイルを読み込めませんでした。" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
        End Try
        txtSource.Select(0, 0)
    End Sub

    Private Sub frmMailHeader_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

End Class
