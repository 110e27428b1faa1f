' Declares the main window's designer-generated controls (tabs, list views, toolbar, status bar,
' timers, image lists and menu items) together with the private state used for mail checking,
' interval and account menus, list sorting, LED preservation and preview windows. The constructor
' builds the controls through InitializeComponent, and Dispose releases the shared components
' container before handing off to the base form.
#Region "Imports"
Imports System
Imports System.Threading
Imports System.Net.Sockets
#End Region

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents tbbMailCheck As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbSaveAs As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbOpen As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbDelete As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbAccount As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbSetting As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbAbout As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbSepa1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbSepa2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbSepa3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
#Region "メンバー変数"
    'メンバー変数
    Private components As System.ComponentModel.IContainer
    Private mnuNotifyIcon As System.Windows.Forms.ContextMenu
    Public NotifyClicked As Boolean

    Private m_Thread_POP As Threading.Thread
    Private m_bMinimized As Boolean                         '最小化されているか?
    Private m_bBeforeMailCheck As Boolean                   '最小化前にメールチェックを行っていたらTrue、そうでなければFalse
    ''' <summary>
    ''' The field below holds a second interval menu array that, per its comment, offers the same
    ''' choices as this one.
    ''' </summary>
    Private m_Menus_Interval1 As System.Windows.Forms.MenuItem() '定期的にメールチェックを行う間隔を選択するコンテキストメニュー１
    Private m_Menus_Interval2 As System.Windows.Forms.MenuItem() '同上（_１と同じメニュー）
    ''' <summary>
    ''' Eighteen values in ascending order, with zero as the first entry.
    ''' </summary>
    Private m_Intervals As Integer() = New Integer() {0, 30, 60, 120, 180, 300, 420, 600, 900, 1200, 1800, 2400, 2700, 3000, 3600, 5400, 7200, 10800} '実際のインターバル値
    Private m_Menus_Account1 As System.Windows.Forms.MenuItem()       'アカウント選択するコンテキストメニュー１
    Private m_Menus_Account2 As System.Windows.Forms.MenuItem()       'アカウント選択するコンテキストメニュー２
    Private m_Menus_Account3 As System.Windows.Forms.MenuItem()       'アカウント選択するコンテキストメニュー３
    ''' <summary>
    ''' Holds a count in seconds so that a mail check can start at a chosen clock time.
    ''' </summary>
    Private m_MailCheck_OffsetTime As Integer               'メールチェックを指定した時刻に開始するように（秒数単位）する　例えば、8:05ピッタリの場合は、現在時刻    （:00の場合）
    Private m_MailCheck_AtID As String                     '何番目のメールチェック予約設定か？任意の設定値が格納されるようになっている。「何個目」という風にしていない
    Private m_bMailChecking As Boolean                      'メールチェック中はTRUE
    Private m_BeforeWindowState As FormWindowState 'メール送信パネル表示の時はテキストボックスがアクティブになった際に展開しないといけない
    Private m_ColumnSorter As CListViewColumnSorter
    Private m_Menus_ColumnSortKeys As MenuItem() 'ソートしたい列を指定するコンテキストメニューの項目
    Private m_Menus_ColumnSortOrder As MenuItem() 'ソート昇順降順の指定
    Private m_MailSaveAs_FilePath As String
    ''' <summary>
    ''' VB declares the upper bound here, so (2) gives three elements, indexes 0 to 2.
    ''' </summary>
    Private m_PreserveLEDs(2) As Boolean '各アカウントのLEDを保持する
    Private m_FormLoaded As Boolean 'フォームのロード終了後．．．
    Private m_bNewMailShowed As Boolean
    Private m_bNoSaveSetting As Boolean
    Private m_bPreserveLED As Boolean
    Private m_NewMails As TAG_NEWMAIL()
    Private m_bUnMove As Boolean
    ''' <summary>
    ''' Public and holding ten names, so code outside this class can read the toolbar label text.
    ''' </summary>
    Public g_ToolbarButtonNames() As String = New String() {"", "メールチェック", "開く", "保存", "削除", "無視メール", "アカウント", "オプション", "バージョン", "メーラー"}
    Private mnuTaskTray2() As CIconMenuItem
    Private m_bMailCheckFromCallTimer As Boolean
    ''' <summary>
    ''' The next six constants are standard Win32 values: WM_SYSCOMMAND, WM_SIZE, WM_MOVE and
    ''' WM_MOVING are window message codes, and SC_CLOSE and SC_MOVE are system command codes
    ''' carried in a WM_SYSCOMMAND message's wParam.
    ''' </summary>
    Private Const WM_SYSCOMMAND As Integer = &H112
    Private Const SC_CLOSE As Integer = &HF060
    Private Const WM_SIZE As Integer = &H5
    Private Const WM_MOVE As Integer = &H3
    Private Const WM_MOVING As Integer = &H216
    Private Const SC_MOVE As Integer = &HF010

    ''' <summary>
    ''' Per its comment, filled only while the task tray menu is listing new mail, so its contents
    ''' are only meaningful in that state.
    ''' </summary>
    Private m_Preserve_NewMail_MailID As String() 'タスクトレイメニューに、新着一覧を表示している時のみ、メールIDを保持している。
    ''' <summary>
    ''' A VB Collection, so items are read with 1-based indexes rather than the 0-based indexes the
    ''' arrays above use.
    ''' </summary>
    Private m_clePreviewWindows As New Collection
    Private m_PreviewWindowIndex As Integer


#End Region

#Region " Windows フォーム デザイナで生成されたコード "

    ''' <summary>
    ''' MyBase.New must run first so the Form base is set up before InitializeComponent creates the
    ''' controls; until InitializeComponent returns, every WithEvents control field is still
    ''' Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化処理を追加
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only when disposing is True; on a finalizer call (False)
        ' they are left alone because they may already have been collected.
        If disposing Then
            ' Components can be Nothing if the designer never created the container, and calling
            ' Dispose on it would then throw.
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' Always called, on both the True and False paths, so the base Form still releases its own
        ' window resources.
        MyBase.Dispose(disposing)
    End Sub

#End Region

    Friend WithEvents mnuView As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileExit As CIconMenuItem
    Friend WithEvents mnuViewToolbarText As CIconMenuItem
    Friend WithEvents mnuViewShellMailer As CIconMenuItem
    Friend WithEvents mnuViewToolbar As CIconMenuItem
    Friend WithEvents mnuView1 As CIconMenuItem
    Friend WithEvents mnuViewStatusbar As CIconMenuItem
    Friend WithEvents mnuFile2 As CIconMenuItem
    Friend WithEvents mnuCommandNewMail As CIconMenuItem
    Friend WithEvents mnuCommandResponceMail As CIconMenuItem
    Friend WithEvents mnuFile1 As CIconMenuItem
    Friend WithEvents mnuFileMailSaveAs As CIconMenuItem
    Friend WithEvents mnuViewEditToolbar As CIconMenuItem
    Friend WithEvents mnuView2 As CIconMenuItem
    Friend WithEvents ImageList3 As System.Windows.Forms.ImageList
    Friend WithEvents tbbSepa4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbIgnore As System.Windows.Forms.ToolBarButton
    Friend WithEvents lvwIgnore As System.Windows.Forms.ListView
    Friend WithEvents lvwMail As System.Windows.Forms.ListView
End Class
