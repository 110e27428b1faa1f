''' <summary>
''' アプリケーション全体で共有する値
''' </summary>
Public Module modGlobal
    ''' <summary>
    ''' This is the only field created at load. The managers below stay Nothing until assigned, and
    ''' tests replace them with New ones to simulate a restart.
    ''' </summary>
    Public g_AppSettings As New CAppSettings                        '設定（LoadSetting の前に必要）
    Public g_MailAccountManager As CMailAccountManager              'メールアカウント
    Public g_IgnoreMailConditionalManager As CIgnoreMailConditionalManager '無視メール条件
    Public g_Columns() As CAppSettings.COLUMN_KEYNAME               '列のキーと表示名
    Public g_MainForm As frmMain
    Public g_FormNotify As frmNotify
    Public g_StartupError_NoAccount As Boolean                      '起動時にアカウントが無い
    Public g_MailCheck_StatTime As Integer                          'メールチェック開始時の TickCount
End Module
