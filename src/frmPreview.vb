Imports System.ComponentModel
Imports System.Resources
Imports ShellLink

''' <summary>
''' Read-only preview window for one mail. It shows the headers in text boxes, the body in
''' RichTextBox1 and the attachments in ListView1, and can paint image attachments below the text
''' through the subclassed window procedure. SetBody must be called with bFirst True before any
''' encoding switch, because mnuEncoding_Click always re-decodes the text stored by that first call.
''' The font-size, encoding and window-bounds choices are read from and written back to
''' g_AppSettings.
''' </summary>
Public Class frmPreview

    ' この呼び出しは、Windows フォーム デザイナーで必要とされています。
    Public Sub New()
        MyBase.New()

        ' この呼び出しは、Windows フォーム デザイナーで必要です。
        InitializeComponent()

    End Sub

#Region "Win API"
    ''' <summary>
    ''' Used only to ask the rich text box for its line count (EM_GETLINECOUNT), which fixes where
    ''' the first image is drawn.
    ''' </summary>
    Private Declare Unicode Function SendMessage Lib "user32" Alias "SendMessageW" _
(ByVal hWnd As IntPtr, _
ByVal msg As Integer, _
ByVal wParam As Integer, _
ByVal lParam As IntPtr) As Integer
    Private Declare Unicode Function PostMessage Lib "user32" Alias "PostMessageW" _
    (ByVal hWnd As IntPtr, _
     ByVal wMsg As Integer, _
     ByVal wParam As Integer, _
     ByVal lParam As IntPtr) As Integer

    Private Declare Unicode Function BeginPaint Lib "user32" Alias "BeginPaint" _
    (ByVal hWnd As IntPtr, _
     ByRef lpPaint As PAINTSTRUCT) As Long
    Private Declare Unicode Function EndPaint Lib "user32" Alias "EndPaint" _
    (ByVal hWnd As IntPtr, _
     ByRef lpPaint As PAINTSTRUCT) As Long
    Private Declare Unicode Function GetScrollInfo Lib "user32" Alias "GetScrollInfo" _
    (ByVal hWnd As IntPtr, _
     ByVal n As Long, _
     ByRef lpScrollInfo As SCROLLINFO) As Long
    Private Declare Unicode Function GetScrollPos Lib "user32" Alias "GetScrollPos" _
    (ByVal hWnd As IntPtr, _
     ByVal nBar As Integer) As Integer
    Private Declare Unicode Function SetScrollPos Lib "user32.dll" Alias "SetScrollPos" _
    (ByVal hWnd As IntPtr, _
     ByVal nBar As Integer, _
     ByVal nPos As Integer, _
     ByVal bRedraw As Boolean) As Integer
    Private Declare Unicode Function GetSystemMetrics Lib "user32.dll" Alias "GetSystemMetrics" _
    (ByVal lIndex As Integer) As Integer

    Private Declare Unicode Function FillRect Lib "user32" Alias "FillRect" _
    (ByVal hDC As Integer, ByRef r As RECT, ByVal hBrush As Long) As Integer
    Private Declare Unicode Function GetStockObject Lib "gdi32" Alias "GetStockObject" _
    (ByVal nIndex As Integer) As Integer
    Private Declare Unicode Function GetClientRect Lib "user32" Alias "GetClientRect" _
    (ByVal hWnd As Integer, ByRef lpRect As RECT) As Integer
    ''' <summary>
    ''' Called for every message that reaches the rich text box, so the caret stays hidden in this
    ''' read-only view.
    ''' </summary>
    Private Declare Unicode Function HideCaret Lib "user32" Alias "HideCaret" _
    (ByVal hWnd As IntPtr) As Integer
    ''' <summary>
    ''' Used with DT_CALCRECT to measure the pixel width of a run of spaces without drawing
    ''' anything.
    ''' </summary>
    Private Declare Unicode Function DrawText Lib "user32" Alias "DrawTextW" _
    (ByVal hDC As Integer, ByVal lpStr As String, ByVal nCount As Integer, _
    ByRef lpRect As RECT, ByVal wFormat As Integer) As Integer
    ''' <summary>
    ''' The device context taken here is used only for the DrawText measuring loop and is given back
    ''' with ReleaseDC straight after it.
    ''' </summary>
    Private Declare Unicode Function GetDC Lib "user32" Alias "GetDC" _
    (ByVal hWnd As IntPtr) As Integer
    Private Declare Unicode Function ReleaseDC Lib "user32" Alias "ReleaseDC" _
    (ByVal hWnd As IntPtr, ByVal hDC As Integer) As Integer

    ''' <summary>
    ''' Window messages that subclass1_WindowProcedure compares against m.Msg.
    ''' </summary>
    Const WM_CREATE As Integer = &H1
    Const WM_SIZE As Integer = &H5
    Const WM_PAINT As Integer = &HF
    Const WM_ERASEBKGND As Integer = &H14
    Const WM_HSCROLL As Integer = &H114
    Const WM_VSCROLL As Integer = &H115
    Const WM_MOUSEWHEEL As Integer = &H20A
    Const WM_PASTE As Integer = &H302
    Const WM_NCPAINT As Integer = &H85

    Const SM_CXVSCROLL As Integer = 2
    Const EM_GETLINECOUNT As Integer = &HBA
    Const SBS_HORZ As Integer = &H0
    Const SBS_VERT As Integer = &H1

    Const SB_LINELEFT As Integer = 0
    Const SB_LINERIGHT As Integer = 1
    Const SB_PAGELEFT As Integer = 2
    Const SB_PAGERIGHT As Integer = 3
    Const SB_THUMBPOSITION As Integer = 4
    Const SB_THUMBTRACK As Integer = 5
    Const SB_TOP As Integer = 6
    Const SB_BOTTOM As Integer = 7
    Const SB_ENDSCROLL As Integer = 8

    Const EM_GETTHUMB As Integer = &HBE

    Const SIF_RANGE As Integer = &H1
    Const SIF_PAGE As Integer = &H2
    Const SIF_POS As Integer = &H4
    Const SIF_DISABLENOSCROLL As Integer = &H8
    Const SIF_TRACKPOS As Integer = &H10
    Const SIF_ALL As Integer = SIF_RANGE + SIF_PAGE + SIF_POS

    ''' <summary>
    ''' Makes DrawText only compute the rectangle the text needs, widening RECT.Right, instead of
    ''' painting it.
    ''' </summary>
    Private Const DT_CALCRECT As Integer = &H400

#End Region

    ''' <summary>
    ''' Attachment file names relative to the Temp folder. When this is Nothing, or its first entry
    ''' is Nothing or empty, the form has no attachments, and both SetImageFileNames and DrawImages
    ''' test only that first entry.
    ''' </summary>
    Dim m_ImageFileNames() As String
    ''' <summary>
    ''' Images loaded once on the first DrawImages pass, in the same order as m_ImageFileNames, and
    ''' reused on every later paint.
    ''' </summary>
    Dim m_Images() As Image
    ''' <summary>
    ''' Scroll offset of the text, stored as the negated client position of character 0. For
    ''' example, if character 0 sits at y = -120 after scrolling down, Y becomes 120, and drawn
    ''' images move up by 120 pixels with the text.
    ''' </summary>
    Dim m_posScroll As Point
    ''' <summary>
    ''' Number of text lines before the blank padding is appended. Multiplied by the font height, it
    ''' gives the y where the first image starts.
    ''' </summary>
    Dim m_LineCount As Integer
    ''' <summary>
    ''' Width of the widest image in pixels. Each padding line is made at least this wide, so
    ''' horizontal scrolling can reach the right edge of every image.
    ''' </summary>
    Dim m_WidthMax As Integer

    ''' <summary>
    ''' Current size choice. Its numeric value indexes both m_FontSizes and the size menu array in
    ''' RefreshFont.
    ''' </summary>
    Dim m_FontSizeID As ENUM_EASY_FONTSIZE
    ''' <summary>
    ''' Point sizes in the same order as ENUM_EASY_FONTSIZE, so index 2 (MIDDLE) is 11pt. Load
    ''' matches the saved size exactly against this table.
    ''' </summary>
    Dim m_FontSizes() As Single = {21.0F, 14.0F, 11.0F, 9.0F, 6.0F}

    ''' <summary>
    ''' Path of the mail file on disk. Save As copies it, and the property dialog reads it.
    ''' </summary>
    Private m_FilePath As String
    ''' <summary>
    ''' Shown in KB in the property dialog. 0 counts as unset, because an Integer compared with
    ''' Nothing compares with 0.
    ''' </summary>
    Public ContentLength As Integer

    ''' <summary>
    ''' Each value must equal its index in m_FontSizes and in the mnuSizes array of RefreshFont.
    ''' </summary>
    Private Enum ENUM_EASY_FONTSIZE
        LARGE_MAX = 0
        LARGE = 1
        MIDDLE = 2
        SMALL = 3
        SMALL_MAX = 4
    End Enum

    ''' <summary>
    ''' Body text exactly as given on the first SetBody call. Encoding switches always start from
    ''' this, so switching several times in a row never decodes text that was already decoded.
    ''' </summary>
    Dim m_Body As String
    ''' <summary>
    ''' True means the next DrawImages must load the images and append the padding lines. DrawImages
    ''' clears it after doing so, and mnuEncoding_Click sets it again so the padding is rebuilt for
    ''' the newly decoded text.
    ''' </summary>
    Dim m_bImageFirstProcess As Boolean = True

    ''' <summary>
    ''' Set by StartSaveWndRect. Until then, Move and Resize save nothing; once it is set, Load does
    ''' nothing.
    ''' </summary>
    Dim m_bFormLoaded As Boolean

#Region "WindowSubClass"
    ''' <summary>
    ''' Delivers the rich text box's window messages to subclass1_WindowProcedure. It is created in
    ''' Load, after RichTextBox1 has a handle.
    ''' </summary>
    Private WithEvents subclass1 As CSubclass

    Const WM_KEYDOWN As Integer = &H100
#End Region

#Region "メニュー"
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileResponceMail As CIconMenuItem
    Friend WithEvents mnuFileNewMail As CIconMenuItem
    Friend WithEvents mnuFile1 As CIconMenuItem
    Friend WithEvents mnuFileSaveAs As CIconMenuItem
    Friend WithEvents mnuFile2 As CIconMenuItem
    Friend WithEvents mnuFileProperty As CIconMenuItem
    Friend WithEvents mnuFile3 As CIconMenuItem
    Friend WithEvents mnuFileClose As CIconMenuItem
    Friend WithEvents mnuView As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewFontSize As CIconMenuItem
    Friend WithEvents mnuViewFontSizeFixed As CIconMenuItem
    Friend WithEvents mnuViewFontSize1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewFontSizeLargeMax As CIconMenuItem
    Friend WithEvents mnuViewFontSizeLarge As CIconMenuItem
    Friend WithEvents mnuViewFontSizeMiddle As CIconMenuItem
    Friend WithEvents mnuViewFontSizeSmall As CIconMenuItem
    Friend WithEvents mnuViewFontSizeSmallMax As CIconMenuItem
    Friend WithEvents mnuView1 As CIconMenuItem
    Friend WithEvents mnuViewHighLight As CIconMenuItem
    Friend WithEvents mnuView2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewOverlapText As CIconMenuItem
    Friend WithEvents mnuView3 As CIconMenuItem
    Friend WithEvents mnuViewEncodings As CIconMenuItem
    Friend WithEvents mnuPopupAttachOpen As CIconMenuItem
    Friend WithEvents mnuPopupAttach1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPopupAttachSaveAs As CIconMenuItem
    Friend WithEvents mnuPopupAttachSaveAll As CIconMenuItem
    Friend WithEvents mnuPopupTextCopy As CIconMenuItem
    Friend WithEvents mnuPopupText1 As CIconMenuItem
    Friend WithEvents mnuPopupTextSelectAll As CIconMenuItem

    ''' <summary>
    ''' Builds every menu object in code. Load calls it first, because RefreshFont and the context
    ''' menus use these fields and would find them Nothing otherwise. The popup items are only
    ''' created here; Load wraps them in context menus.
    ''' </summary>
    Public Sub InitMenus()
        mnuFile = New MenuItem("ファイル(&F)")
        mnuFileResponceMail = New CIconMenuItem("メーラーで返信(&R)...", "メーラーで返信します")
        mnuFileNewMail = New CIconMenuItem("メーラーで新規作成(&N)...", "メーラーで新規作成します")
        mnuFile1 = New CIconMenuItem("--")
        mnuFileSaveAs = New CIconMenuItem("名前を付けて保存(&A)...", "メールに名前を付けて保存します")
        mnuFile2 = New CIconMenuItem("--")
        mnuFileProperty = New CIconMenuItem("プロパティ(&R)...", "メールのプロパティを表示します")
        mnuFile3 = New CIconMenuItem("--")
        mnuFileClose = New CIconMenuItem("閉じる(&C)", "プレビューウィンドウを閉じます")
        With mnuFile.MenuItems
            .Add(mnuFileResponceMail)
            .Add(mnuFileNewMail)
            .Add(mnuFile1)
            .Add(mnuFileSaveAs)
            .Add(mnuFile2)
            .Add(mnuFileProperty)
            .Add(mnuFile3)
            .Add(mnuFileClose)
        End With
        mnuFileSaveAs.Shortcut = Shortcut.CtrlS
        mnuFileResponceMail.Shortcut = Shortcut.CtrlR
        mnuFileNewMail.Shortcut = Shortcut.CtrlN
        ' The File menu is attached to MainMenu1 only after all its children are added and its
        ' shortcuts are set.
        MainMenu1.MenuItems.Add(mnuFile)

        mnuView = New MenuItem("表示(&V)")
        mnuViewFontSize = New CIconMenuItem("文字のサイズ(&F)")
        mnuViewFontSizeLargeMax = New CIconMenuItem("最大(&G)", "フォントサイズを 最大 にします")
        mnuViewFontSizeLarge = New CIconMenuItem("大(&L)", "フォントサイズを 大 にします")
        mnuViewFontSizeMiddle = New CIconMenuItem("中(&M)", "フォントサイズを 中 にします")
        mnuViewFontSizeSmall = New CIconMenuItem("小(&S)", "フォントサイズを 小 にします")
        mnuViewFontSizeSmallMax = New CIconMenuItem("最小(&A)", "フォントサイズを 最小 にします")
        mnuViewFontSize1 = New CIconMenuItem("--")
        mnuViewFontSizeFixed = New CIconMenuItem("等幅(&F)", "フォントサイズを 等幅 にします")
        mnuView1 = New CIconMenuItem("--")
        mnuViewHighLight = New CIconMenuItem("URLの強調表示(&H)", "URLやメールアドレスを強調表示にします")
        mnuView2 = New CIconMenuItem("--")
        mnuViewOverlapText = New CIconMenuItem("テキストの折り返し(&W)", "テキストを右端で折り返します")
        mnuView3 = New CIconMenuItem("--")
        mnuViewEncodings = New CIconMenuItem("エンコード(&E)")
        With mnuView.MenuItems
            ' The size items must stay in this order for the Select handlers' layout only;
            ' RefreshFont uses its own array, indexed by the enum, to check them.
            With mnuViewFontSize.MenuItems
                .Add(mnuViewFontSizeLargeMax)
                .Add(mnuViewFontSizeLarge)
                .Add(mnuViewFontSizeMiddle)
                .Add(mnuViewFontSizeSmall)
                .Add(mnuViewFontSizeSmallMax)
                .Add(mnuViewFontSize1)
                .Add(mnuViewFontSizeFixed)
            End With
            .Add(mnuViewFontSize)
            .Add(mnuView1)
            .Add(mnuViewHighLight)
            .Add(mnuView2)
            .Add(mnuViewOverlapText)
            .Add(mnuView3)
            .Add(mnuViewEncodings)
        End With
        MainMenu1.MenuItems.Add(mnuView)

        ' These items are not added to the main menu. Load gives the attachment items to ListView1
        ' and the text items to RichTextBox1 as context menus.
        mnuPopupAttachOpen = New CIconMenuItem("開く(&O)", "添付ファイルを開きます")
        mnuPopupAttach1 = New CIconMenuItem("--")
        mnuPopupAttachSaveAs = New CIconMenuItem("名前を付けて保存(&S)", "添付ファイルに名前を付けて保存します")
        mnuPopupAttachSaveAll = New CIconMenuItem("すべてに名前を付けて保存(&A)", "すべての添付ファイルに名前を付けて保存します")
        mnuPopupTextCopy = New CIconMenuItem("コピー(&C)", "選択したテキストをクリップボードにコピーします")
        mnuPopupText1 = New CIconMenuItem("--")
        mnuPopupTextSelectAll = New CIconMenuItem("すべて選択(&A)", "テキストをすべて選択します")
        mnuPopupTextCopy.Shortcut = Shortcut.CtrlC
        mnuPopupTextSelectAll.Shortcut = Shortcut.CtrlA
    End Sub
#End Region

    Private Sub frmPreview_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Once StartSaveWndRect has set the flag, this handler skips all setup.
        If m_bFormLoaded Then Exit Sub

        InitMenus()
        '保存された文字のサイズと等幅は、既定（中）で上書きする前に読む
        Dim fSavedSize As Single = g_AppSettings.PreviewWindow_Font.Size
        mnuViewFontSizeFixed.Checked = g_AppSettings.PreviewWindow_UseFixedFont
        ' Applies MIDDLE as the default first. The loop below replaces it only when the saved size
        ' matches a table entry exactly.
        RefreshFont(ENUM_EASY_FONTSIZE.MIDDLE, mnuViewFontSizeFixed.Checked)

        Dim mnuAttachItems() As MenuItem = {mnuPopupAttachOpen, mnuPopupAttach1, mnuPopupAttachSaveAs, mnuPopupAttachSaveAll}
        ListView1.ContextMenu = New ContextMenu(mnuAttachItems)
        mnuPopupAttachOpen.DefaultItem = True

        Dim mnuTextItems() As MenuItem = {mnuPopupTextCopy, mnuPopupText1, mnuPopupTextSelectAll}
        RichTextBox1.ContextMenu = New ContextMenu(mnuTextItems)

        ListView1.SmallImageList = ImageList1

        txtFrom.ReadOnly = True
        txtDate.ReadOnly = True
        txtTo.ReadOnly = True
        txtSubject.ReadOnly = True

        SetHighlight(g_AppSettings.PreviewWindow_Font_HeightLight)

        Dim i As Integer
        Dim nFontSizeID As ENUM_EASY_FONTSIZE
        ' Example: a saved size of 9.0 matches i = 3, which gives SMALL, and RefreshFont runs
        ' again at 9pt. A saved size such as 10.0 matches nothing, so the MIDDLE applied above
        ' stays.
        For i = 0 To m_FontSizes.Length - 1
            If fSavedSize = m_FontSizes(i) Then
                Select Case i
                    Case 0
                        nFontSizeID = ENUM_EASY_FONTSIZE.LARGE_MAX
                    Case 1
                        nFontSizeID = ENUM_EASY_FONTSIZE.LARGE
                    Case 2
                        nFontSizeID = ENUM_EASY_FONTSIZE.MIDDLE
                    Case 3
                        nFontSizeID = ENUM_EASY_FONTSIZE.SMALL
                    Case 4
                        nFontSizeID = ENUM_EASY_FONTSIZE.SMALL_MAX
                End Select
                If 0 <= i And i <= 4 Then
                    RefreshFont(nFontSizeID, g_AppSettings.PreviewWindow_UseFixedFont)
                End If
            End If
        Next

        With RichTextBox1
            ' Applies wrap mode from the settings flag, and the check mark is then synchronised
            ' with the same flag.
            Update_OverwrapText()
            mnuViewOverlapText.Checked = g_AppSettings.PreviewWindow_OverlapText
            ' Both scroll bars are forced on, so the padded area under the text, where the images
            ' are drawn, can always be scrolled to.
            .ScrollBars = RichTextBoxScrollBars.ForcedBoth
            .ReadOnly = True
            ' The settings hold only RGB. ORing in &HFF000000 makes the colour fully opaque; for
            ' example &H336699 becomes &HFF336699.
            .ForeColor = Color.FromArgb(&HFF000000 Or g_AppSettings.PreviewWindow_Text_Color)
            .BackColor = Color.FromArgb(&HFF000000 Or g_AppSettings.PreviewWindow_Back_Color)
        End With

        ' Places the form at the most negative coordinates, which lie off every screen.
        Me.Location = New Point(Integer.MinValue, Integer.MinValue)

        ' From here on, every WM_PAINT of RichTextBox1 also repaints the attachment images.
        subclass1 = New CSubclass(RichTextBox1.Handle)

        ' A missing file throws out of Load, because LoadEncodings catches errors only while
        ' parsing each line, not while opening the file.
        LoadEncodings(Application.StartupPath & "\Resource\encodings.dat", mnuViewEncodings)
    End Sub

    ''' <summary>
    ''' Turning DetectUrls on makes the box underline links and raise LinkClicked; turning it off
    ''' stops both.
    ''' </summary>
    Public Sub SetHighlight(ByVal b As Boolean)
        RichTextBox1.DetectUrls = b
    End Sub

    ''' <summary>
    ''' Applies a size and a fixed/proportional choice to RichTextBox1. It checks only the matching
    ''' size menu item and saves the choice to settings. The fixed font uses the saved face name;
    ''' the proportional font uses PreviewWindow_UnFixed_FontName.
    ''' </summary>
    Private Sub RefreshFont(ByVal nFontSizeID As ENUM_EASY_FONTSIZE, ByVal bFontFixedSize As Boolean)
        Dim strFontNames() As String = {g_AppSettings.PreviewWindow_Font.FaceName, g_AppSettings.PreviewWindow_UnFixed_FontName}
        Dim mnuSizes() As MenuItem = {mnuViewFontSizeLargeMax, mnuViewFontSizeLarge, mnuViewFontSizeMiddle, mnuViewFontSizeSmall, mnuViewFontSizeSmallMax}

        m_FontSizeID = nFontSizeID

        Dim i As Integer
        For i = 0 To mnuSizes.Length - 1
            mnuSizes(i).Checked = False
        Next
        ' Relies on the enum value equalling the array index, for example SMALL (3) checks
        ' mnuViewFontSizeSmall.
        mnuSizes(nFontSizeID).Checked = True

        Dim style As FontStyle = FontStyle.Regular
        ' Bit 1 of the saved style means bold and bit 2 means italic. For example, style 3 gives
        ' Bold Or Italic.
        If (g_AppSettings.PreviewWindow_Font.Style And 1) <> 0 Then
            style = style Or FontStyle.Bold
        End If
        If (g_AppSettings.PreviewWindow_Font.Style And 2) <> 0 Then
            style = style Or FontStyle.Italic
        End If

        If bFontFixedSize Then
            RichTextBox1.Font = New Font(strFontNames(0), m_FontSizes(nFontSizeID), style)
        Else
            RichTextBox1.Font = New Font(strFontNames(1), m_FontSizes(nFontSizeID), style)
        End If

        ' Setting False first makes the following assignment a real change even when highlighting
        ' was already on, so the new font is applied to the link detection too.
        RichTextBox1.DetectUrls = False
        RichTextBox1.DetectUrls = mnuViewHighLight.Checked

        g_AppSettings.PreviewWindow_UseFixedFont = mnuViewFontSizeFixed.Checked
        ' Keeps the face name and style, and replaces only the size, so the next Load can find
        ' this size in m_FontSizes.
        g_AppSettings.PreviewWindow_Font.SetFont(g_AppSettings.PreviewWindow_Font.FaceName, m_FontSizes(nFontSizeID), g_AppSettings.PreviewWindow_Font.Style)
    End Sub

    ''' <summary>
    ''' Opens every selected attachment with its associated program. Each item's Tag holds the
    ''' attachment's full path.
    ''' </summary>
    Public Sub OpenAttachFile()
        Dim bVirusFile As Boolean = True

        If ListView1.SelectedItems Is Nothing Then Exit Sub
        If ListView1.SelectedItems.Count = 0 Then Exit Sub

        Dim i As Integer
        For i = 0 To ListView1.SelectedItems.Count - 1
            Dim strFileName As String = CStr(ListView1.SelectedItems(i).Tag)
            Dim bOpen As Boolean

            ' When the warning setting is on, a risky extension or IsVirusFile returning 1 shows a
            ' Yes/No prompt that defaults to No; any other file opens without a prompt.
            If g_AppSettings.PreviewWindow_VirusFileShowMessage Then
                bOpen = False
                Dim bVirus As Boolean = IsVirusFileExtension(strFileName)
                If IsVirusFile(strFileName) = 1 Then
                    bVirus = bVirus Or bVirusFile
                End If
                If bVirus Then
                    bOpen = (MsgBox("添付ファイルにウィルスが含まれている可能性あります。" & vbCrLf & "それでも開きますか？", MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, "警告") = MsgBoxResult.Yes)
                Else
                    bOpen = True
                End If
            Else
                bOpen = True
            End If

            If bOpen Then
                ' If the shell cannot open the file, the user is offered Notepad. The path is
                ' quoted so that spaces in it survive, and a failure to start Notepad is ignored.
                Try
                    g_MainForm.ShellOpen(strFileName)
                Catch
                    Try
                        If MsgBox("関連付けられたファイルではないためメモ帳で開きますか？", MsgBoxStyle.YesNo Or MsgBoxStyle.Information Or MsgBoxStyle.DefaultButton2) = MsgBoxResult.Yes Then
                            Process.Start("notepad.exe", """" & strFileName & """")
                        End If
                    Catch
                    End Try
                End Try
            End If
        Next
    End Sub

    Public Sub SetFilePath(ByVal strFilePath As String)
        m_FilePath = strFilePath
    End Sub

    ''' <summary>
    ''' Fills the four read-only header boxes; the priority argument is not shown anywhere.
    ''' </summary>
    Public Sub SetHeaders(ByVal strFrom As String, ByVal strDate As String, ByVal strTo As String, ByVal strSubject As String, ByVal strPriority As String)
        txtFrom.Text = strFrom
        txtDate.Text = strDate
        txtTo.Text = strTo
        txtSubject.Text = strSubject
    End Sub

    ''' <summary>
    ''' Shows body text. Only a call with bFirst True stores the text in m_Body and turns URL
    ''' highlighting on. Encoding switches pass False, so the stored original and the user's
    ''' highlight choice are kept.
    ''' </summary>
    Public Sub SetBody(ByVal strBody As String, ByVal bFirst As Boolean)
        If bFirst Then
            m_Body = strBody
        End If
        RichTextBox1.Text = strBody
        RichTextBox1.DetectUrls = False

        ' Checks the Middle item only when Middle is the current size, which keeps it consistent
        ' with what RefreshFont checked.
        mnuViewFontSizeMiddle.Checked = (m_FontSizeID = ENUM_EASY_FONTSIZE.MIDDLE)
        If bFirst Then mnuViewHighLight.Checked = True

        SetHighlight(mnuViewHighLight.Checked)
    End Sub

    ''' <summary>
    ''' Stores the attachment names, hides the list when there are none, and adds one icon entry per
    ''' non-empty name from the Temp folder under the application path.
    ''' </summary>
    Public Sub SetImageFileNames(ByVal fn() As String)
        m_ImageFileNames = fn

        Dim bVisible As Boolean = True
        If m_ImageFileNames Is Nothing Then
            bVisible = False
        ElseIf m_ImageFileNames(0) Is Nothing Then
            bVisible = False
        ElseIf m_ImageFileNames(0) = "" Then
            bVisible = False
        End If

        ListView1.Visible = bVisible
        If Not bVisible Then
            ' The text box grows upward into the list's space while its bottom edge stays put. For
            ' example, with top 120, list top 80 and height 300, the new height is 340 at top 80,
            ' and the bottom remains at 420.
            RichTextBox1.Height = RichTextBox1.Height + RichTextBox1.Top - ListView1.Top
            RichTextBox1.Top = ListView1.Top
        End If

        If Not fn Is Nothing Then
            Dim i As Integer
            For i = 0 To fn.Length - 1
                If fn(i) <> "" Then
                    CFileInfo.AddIcon(ListView1, ImageList1, Application.StartupPath & "\Temp\" & fn(i))
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Paints image attachments under the body text. The first pass appends blank lines of spaces,
    ''' tall and wide enough for all images, so the scroll range covers them. Every call then draws
    ''' the images over that blank area at the current scroll offset. Any error ends the pass
    ''' silently.
    ''' </summary>
    Public Sub DrawImages()
        If m_ImageFileNames Is Nothing Then Exit Sub
        If m_ImageFileNames(0) Is Nothing Then Exit Sub
        If m_ImageFileNames(0) = "" Then Exit Sub
        ' Showing images is also switched off entirely by the AutoShowImage setting.
        If Not g_AppSettings.PreviewWindow_Attachments_AutoShowImage Then Exit Sub

        Dim nTop As Integer
        Dim g As Graphics
        Dim i As Integer
        Dim nHeightTotal As Integer
        Dim sz As SizeF
        Dim strLines As String
        Dim strSpace As String
        Dim y As Integer
        Dim hDC As Integer
        Dim r As RECT

        Try
            If m_bImageFirstProcess Then
                m_bImageFirstProcess = False
                m_WidthMax = 0
                ' Counted before the padding is appended, so it is the number of lines of the mail
                ' text alone.
                m_LineCount = SendMessage(RichTextBox1.Handle, EM_GETLINECOUNT, 0, IntPtr.Zero)

                ReDim m_Images(m_ImageFileNames.Length - 1)
                For i = 0 To m_ImageFileNames.Length - 1
                    ' This path is relative to the process's current directory, unlike
                    ' SetImageFileNames, which builds its paths from Application.StartupPath.
                    m_Images(i) = Image.FromFile("Temp\" & m_ImageFileNames(i))
                    If m_Images(i).Width > m_WidthMax Then
                        m_WidthMax = m_Images(i).Width
                    End If
                    nHeightTotal = nHeightTotal + m_Images(i).Height
                Next

                g = RichTextBox1.CreateGraphics()

                strSpace = ""
                hDC = GetDC(RichTextBox1.Handle)
                ' Adds spaces one at a time until DrawText reports a width of at least m_WidthMax,
                ' then adds one space more. DrawText receives the same RECT on every pass, and
                ' with DT_CALCRECT it sets Right to the width the text needs.
                Do
                    strSpace = strSpace & " "
                    sz = g.MeasureString(strSpace, RichTextBox1.Font)
                    DrawText(hDC, strSpace, -1, r, DT_CALCRECT)
                    If r.Right >= m_WidthMax Then
                        strSpace = strSpace & " "
                        Exit Do
                    End If
                Loop
                ReleaseDC(RichTextBox1.Handle, hDC)

                ' Adds padding lines until the measured height passes the total image height, then
                ' adds one line more. For example, with images of height 200 and 150 and a line
                ' height of 15, this stops at the first height above 350.
                Do
                    strLines = strLines & strSpace & vbCrLf
                    sz = g.MeasureString(strLines, RichTextBox1.Font)
                    If sz.Height > nHeightTotal Then
                        strLines = strLines & strSpace & vbCrLf
                        Exit Do
                    End If
                Loop

                RichTextBox1.AppendText(strLines)
                ' Moves the caret back to the start, so appending the padding leaves the view at
                ' the top of the mail.
                RichTextBox1.SelectionStart = 0
                g.Dispose()
            End If

            RichTextBox1.Update()
            g = RichTextBox1.CreateGraphics()
            ' Stacks the images with a 10-pixel gap. Example: with 40 text lines, a 15-pixel font
            ' height and a scroll of 100, the first image is drawn at y = 600 - 100 = 500. If that
            ' image is 200 tall, the second is drawn at 500 + 210 = 710.
            For i = 0 To m_Images.Length - 1
                If i > 0 Then
                    nTop = nTop + (m_Images(i - 1).Height + 10)
                End If
                y = m_LineCount * RichTextBox1.Font.Height - m_posScroll.Y + nTop
                ' Subtracting m_posScroll.X makes the images scroll sideways together with the
                ' text.
                g.DrawImage(m_Images(i), 0 - m_posScroll.X, y, m_Images(i).Width, m_Images(i).Height)
            Next
            g.Dispose()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Wrap off uses the largest right margin and no word wrap, so long lines scroll sideways. Wrap
    ''' on uses a right margin of 0, which wraps at the control's edge.
    ''' </summary>
    Public Sub Update_OverwrapText()
        With RichTextBox1
            If Not g_AppSettings.PreviewWindow_OverlapText Then
                .RightMargin = Integer.MaxValue
                .WordWrap = False
            Else
                .RightMargin = 0
                .WordWrap = True
            End If
        End With
    End Sub

    ''' <summary>
    ''' After this call, Move and Resize store the window's bounds and state in settings, and Load
    ''' no longer runs its setup.
    ''' </summary>
    Public Sub StartSaveWndRect()
        m_bFormLoaded = True
    End Sub

#Region "ウインドウのPaint"
    ''' <summary>
    ''' Runs for each message to RichTextBox1. The mouse-wheel, scroll and size messages return at
    ''' once; only WM_PAINT does work, recording the scroll offset and then redrawing the images.
    ''' </summary>
    Private Sub subclass1_WindowProcedure( _
        ByRef m As System.Windows.Forms.Message _
    ) Handles subclass1.WindowProcedure

        ' ウィンドウプロシージャでメッセージを受け取った場合に呼ばれます。

        Static bEnter As Boolean = False
            Static bLeave As Boolean = False
            If m.HWnd.Equals(RichTextBox1.Handle) Then
                HideCaret(m.HWnd)
                Select Case m.Msg
                    Case WM_MOUSEWHEEL, WM_HSCROLL
                        Exit Sub
                    Case WM_VSCROLL
                    Exit Sub
                    Case WM_SIZE
                        Exit Sub
                    Case WM_PAINT
                        ' Character 0 moves to negative client coordinates as the text scrolls, so
                        ' negating its position gives the scroll offset that DrawImages subtracts.
                        m_posScroll.X = 0 - RichTextBox1.GetPositionFromCharIndex(0).X
                        m_posScroll.Y = 0 - RichTextBox1.GetPositionFromCharIndex(0).Y
                        DrawImages()

                    Case Else

                End Select
            End If
        End Sub
#End Region

    'Mono の ShowDialog は、先に Show して隠したフォーム自身も無効にする（Esc でも閉じない）ので、モーダルで表示されたら有効に戻す
    Private Sub frmPreview_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        If Me.Visible AndAlso Me.Modal Then Me.Enabled = True
    End Sub

    Private Sub frmPreview_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Escape closes the preview the same way as the Close menu item.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Prints the whole body text as one string, at (20, 20) in black, with the current font, and
    ''' reports that there are no further pages.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim img As Image
        img = Image.FromFile("C:\Documents and Settings\tortevik\デスクトップ\splashsomedays-3.jpg")

        e.Graphics.DrawString(RichTextBox1.Text, RichTextBox1.Font, New SolidBrush(Color.Black), New PointF(20, 20))
        e.HasMorePages = False

        img.Dispose()
    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        OpenAttachFile()
    End Sub

    Private Sub ListView1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListView1.KeyDown
        If e.KeyCode = Keys.Enter Then
            OpenAttachFile()
        End If
    End Sub

    Private Sub RichTextBox1_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RichTextBox1.SelectionChanged
        ' Copy is enabled only while some text is selected.
        mnuPopupTextCopy.Enabled = RichTextBox1.SelectionLength > 0
    End Sub

    Private Sub RichTextBox1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles RichTextBox1.LinkClicked
        ' Raised only while DetectUrls is on. The link text, a URL or mail address, is passed to
        ' the shell.
        g_MainForm.ShellOpen(e.LinkText)
    End Sub

    Private Sub frmPreview_MenuComplete(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MenuComplete
        ' A single space rather than an empty string is put back after menu navigation has shown
        ' item descriptions.
        StatusBar1.Text = " "
    End Sub

    Private Sub frmPreview_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Move
        If Not m_bFormLoaded Then Exit Sub

        ' Saves bounds only in the Normal state, so the restored size is not overwritten by a
        ' maximised or minimised window.
        If WindowState = FormWindowState.Normal Then
            With g_AppSettings
                .PreviewWindow_Bounds.Left = Me.Left
                .PreviewWindow_Bounds.Top = Me.Top
                .PreviewWindow_Bounds.Width = Me.Width
                .PreviewWindow_Bounds.Height = Me.Height
            End With
        End If
    End Sub

    Private Sub frmPreview_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If Not m_bFormLoaded Then Exit Sub

        If WindowState <> FormWindowState.Minimized Then
            ' Minimized is never stored, so the saved state is always Normal or Maximized.
            g_AppSettings.PreviewWindow_Style = WindowState

            ' A width of -2 sizes the column to fit its header, and for the last column this fills
            ' the remaining width of the list.
            ListView1.Columns(0).Width = -2
        End If
    End Sub

#Region "システムのcode pageを読み込む"
    ''' <summary>
    ''' Menu item that carries one code page: its number, its web name and its display name. The
    ''' default item leaves all three at 0 or empty, and mnuEncoding_Click uses that to mean "show
    ''' the original text".
    ''' </summary>
    Class MyMenuItem

        Inherits MenuItem
        Public WebName As String
        Public EncodingName As String
        Public Number As Integer
    End Class

    ''' <summary>
    ''' Fills oMenuItem from a Shift_JIS text file, split into lines on CR LF. A line "[Name]"
    ''' starts a submenu; "-" lines and entries that follow go into it until a "}" line; "{" lines
    ''' are ignored. Any other line is "number webname display name". For example, "932 shift_jis
    ''' Japanese (Shift-JIS)" gives Number 932 and the text "Japanese (Shift-JIS)".
    ''' </summary>
    Public Sub LoadEncodings(ByVal strFile As String, ByVal oMenuItem As MenuItem)
        Dim f_bMenuStart As Boolean
        Dim strName As String
        Dim oMyMenuItem As New MyMenuItem
        ' Default entry that restores the original body. It starts checked, and it is the only
        ' item before the file's entries that gets a click handler.
        oMyMenuItem.Text = "規定"
        oMyMenuItem.Checked = True
        oMenuItem.MenuItems.Add(oMyMenuItem)
        AddHandler oMyMenuItem.Click, AddressOf mnuEncoding_Click

        Dim oSeparator As New MyMenuItem
        oSeparator.Text = "-"
        oMenuItem.MenuItems.Add(oSeparator)

        Dim oSR As New System.IO.StreamReader(strFile, System.Text.Encoding.GetEncoding("SHIFT_JIS"))
        Dim strData As String = oSR.ReadToEnd()
        oSR.Close()

        Dim P As Integer
        Dim strLines() As String = Split(strData, vbNewLine, , CompareMethod.Binary)
        For P = 0 To UBound(strLines)
            Dim strLine As String = Trim(strLines(P))
            If strLine <> "" Then
                Try
                    Dim strMark As String = Mid(strLine, 1, 1)
                    If strMark = "[" Then
                        strLine = Replace(strLine, "[", "")
                        strLine = Replace(strLine, "]", "")
                        f_bMenuStart = True
                        Dim oMyMenuItem2 As New MyMenuItem
                        oMyMenuItem2.Text = strLine
                        oMenuItem.MenuItems.Add(oMyMenuItem2)
                        oMyMenuItem = oMyMenuItem2
                    ElseIf strMark = "{" Then

                    ElseIf strMark = "}" Then
                        f_bMenuStart = False
                    ElseIf strMark = "-" Then
                        Dim oMyMenuItem2 As New MyMenuItem
                        oMyMenuItem2.Text = "-"
                        If f_bMenuStart = False Then
                            oMenuItem.MenuItems.Add(oMyMenuItem2)
                        Else
                            oMyMenuItem.MenuItems.Add(oMyMenuItem2)
                        End If
                    Else
                        ' Splits into at most three parts, so the display name may contain spaces.
                        ' A non-numeric first field, or fewer than three parts, throws, and that
                        ' line is skipped.
                        Dim strItem() As String = Split(strLine, " ", 3, CompareMethod.Binary)

                        Dim n As Integer = CInt(strItem(0))
                        Dim s1 As String = strItem(1)
                        Dim s2 As String = strItem(2)

                        Dim f As New MyMenuItem

                        f.Text = s2
                        f.WebName = s1
                        f.EncodingName = s2
                        f.Number = n

                        If f_bMenuStart = False Then
                            oMenuItem.MenuItems.Add(f)
                            AddHandler f.Click, AddressOf mnuEncoding_Click
                        Else
                            oMyMenuItem.MenuItems.Add(f)
                            AddHandler f.Click, AddressOf mnuEncoding_Click
                        End If
                    End If
                Catch
                End Try
            End If
        Next
    End Sub

    ''' <summary>
    ''' Unchecks every item up to two levels deep, checks the clicked one, and re-decodes the first
    ''' body text with that item's code page. The images are then redrawn over fresh padding.
    ''' </summary>
    Public Sub mnuEncoding_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim i As Integer
            Dim j As Integer
            For i = 0 To Me.mnuViewEncodings.MenuItems.Count - 1
                Me.mnuViewEncodings.MenuItems(i).Checked = False
                For j = 0 To Me.mnuViewEncodings.MenuItems(i).MenuItems.Count - 1
                    Me.mnuViewEncodings.MenuItems(i).MenuItems(j).Checked = False
                Next
            Next

            Dim f As MyMenuItem
            f = CType(sender, MyMenuItem)
            f.Checked = True
            ' Stays False while the text is replaced, so any DrawImages call in between only
            ' redraws and does not append padding to text that is about to be replaced.
            m_bImageFirstProcess = False
            ' The default item restores m_Body and leaves the flag False, so later paints draw the
            ' images without appending padding to that text.
            If f.Number = 0 AndAlso f.WebName = "" AndAlso f.EncodingName = "" Then
                SetBody(m_Body, False)
                Exit Sub
            Else
                Dim sjisBytes() As Byte
                ' The mail file is read as Shift_JIS, so this gives back its bytes.
                sjisBytes = System.Text.Encoding.GetEncoding("SHIFT_JIS").GetBytes(m_Body)
                ' Decoding with the chosen code page can fail, for example on an unknown number.
                ' The Catch below swallows that, leaving the check marks already moved and the
                ' previous text shown.
                SetBody(System.Text.Encoding.GetEncoding(f.Number).GetString(sjisBytes), False)
            End If
            ' Set after the new text is in place, so this DrawImages call rebuilds the line count
            ' and the padding for it.
            m_bImageFirstProcess = True
            DrawImages()
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "コンテキストメニュー操作系"
    Private Sub mnuPopupAttachOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopupAttachOpen.Click
        OpenAttachFile()
    End Sub

    ''' <summary>
    ''' Saves only the first selected attachment. The dialog starts with the attachment's full path
    ''' as the file name, and a copy error is shown in full in a message box.
    ''' </summary>
    Private Sub mnuPopupAttachSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopupAttachSaveAs.Click
        If ListView1.SelectedItems.Count = 0 Then Exit Sub

        Dim objWindow As SaveFileDialog = New SaveFileDialog

        Dim strFileName As String = CStr(ListView1.SelectedItems(0).Tag)

        objWindow.FileName = strFileName
        objWindow.Filter = "添付ファイル (*.*)|*.*"

        If objWindow.ShowDialog = DialogResult.OK Then
            Try
                FileCopy(strFileName, objWindow.FileName)
            Catch ex As Exception
                MsgBox(ex.ToString, MsgBoxStyle.Critical)
            End Try
        End If
        ' Runs after the dialog whether or not anything was saved.
        CFile.DefaultDirectory()
    End Sub

    ''' <summary>
    ''' Copies every attachment, selected or not, into one chosen folder; an empty string from the
    ''' dialog means nothing is copied.
    ''' </summary>
    Private Sub mnuPopupAttachSaveAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPopupAttachSaveAll.Click
        Dim strFolder As String = CFolderBrowserDialog.Show(Me.Handle, "保存先のフォルダを指定してください。")

        If strFolder <> "" Then
            Dim P As Integer
            For P = 0 To ListView1.Items.Count - 1
                ' The target name is the item text up to its last "(", for example
                ' "report.pdf(15KB)" becomes "report.pdf". Item text must contain "(", and a copy
                ' error is not caught here.
                FileCopy(CStr(ListView1.Items(P).Tag), strFolder & "\" & ListView1.Items(P).Text.Substring(0, ListView1.Items(P).Text.LastIndexOf("(")))
            Next
        End If
    End Sub

    Private Sub mnuPopupTextCopy_Click( _
  ByVal sender As System.Object, _
  ByVal e As System.EventArgs) _
  Handles mnuPopupTextCopy.Click

        Clipboard.SetDataObject(RichTextBox1.SelectedText)

    End Sub

    Private Sub mnuPopupTextSelectAll_Click( _
  ByVal sender As System.Object, _
  ByVal e As System.EventArgs) _
  Handles mnuPopupTextSelectAll.Click

        ' Selects from the first character to the end of the text, including any image padding
        ' lines.
        RichTextBox1.SelectionStart = 0
        RichTextBox1.SelectionLength = RichTextBox1.Text.Length
    End Sub
#End Region

    Private Sub mnuFileClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileClose.Click
        Me.Close()
    End Sub

    Private Sub mnuFileSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSaveAs.Click
        Dim objWindow As SaveFileDialog = New SaveFileDialog
        objWindow.Filter = "メールファイル (*.eml)|*.eml|すべてのファイル (*.*)|*.*"

        If objWindow.ShowDialog = DialogResult.OK Then
            ' Copies the original mail file byte for byte, whatever encoding is currently shown.
            FileCopy(m_FilePath, objWindow.FileName)
        End If
        CFile.DefaultDirectory()
    End Sub

    Private Sub mnuViewFontSizeLargeMax_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewFontSizeLargeMax.Click
        RefreshFont(ENUM_EASY_FONTSIZE.LARGE_MAX, mnuViewFontSizeFixed.Checked)
    End Sub

    Private Sub mnuViewFontSizeLarge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewFontSizeLarge.Click
        RefreshFont(ENUM_EASY_FONTSIZE.LARGE, mnuViewFontSizeFixed.Checked)
    End Sub

    Private Sub mnuViewFontSizeMiddle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewFontSizeMiddle.Click
        RefreshFont(ENUM_EASY_FONTSIZE.MIDDLE, mnuViewFontSizeFixed.Checked)
    End Sub

    Private Sub mnuViewFontSizeSmall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewFontSizeSmall.Click
        RefreshFont(ENUM_EASY_FONTSIZE.SMALL, mnuViewFontSizeFixed.Checked)
    End Sub

    Private Sub mnuViewFontSizeSmallMax_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewFontSizeSmallMax.Click
        RefreshFont(ENUM_EASY_FONTSIZE.SMALL_MAX, mnuViewFontSizeFixed.Checked)
    End Sub

    Private Sub mnuViewFontSizeFixed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewFontSizeFixed.Click
        ' Toggles the check first, because RefreshFont reads the current size from m_FontSizeID
        ' and takes the fixed choice from this argument.
        mnuViewFontSizeFixed.Checked = Not mnuViewFontSizeFixed.Checked

        RefreshFont(m_FontSizeID, mnuViewFontSizeFixed.Checked)
    End Sub

    Private Sub mnuFileProperty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileProperty.Click
        Dim objFrm As New frmMailProperty
        objFrm.SetSourceFromFile(m_FilePath)
        ' A ContentLength of 0 leaves the size box as the property form filled it from the file.
        If ContentLength <> Nothing Then
            objFrm.txtSize.Text = CStr(toKB(ContentLength)) & "KB"
        End If
        objFrm.ShowDialog()
    End Sub

    Private Sub mnuViewHighlight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewHighLight.Click
        ' Toggles the check first, because SetHighlight reads the new state from the menu check.
        mnuViewHighLight.Checked = Not mnuViewHighLight.Checked

        SetHighlight(mnuViewHighLight.Checked)
    End Sub

    ''' <summary>
    ''' Shows the hovered item's description in the status bar. Items that are not CIconMenuItem
    ''' make the cast fail, which leaves strDesc Nothing and blanks the status bar.
    ''' </summary>
    Private Sub mnuMenus_Select(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewFontSizeLarge.Select, mnuViewFontSize.Select, mnuViewEncodings.Select, mnuViewFontSizeMiddle.Select, mnuView3.Select, mnuView2.Select, mnuView1.Select, mnuView.Select, mnuFileSaveAs.Select, mnuFileResponceMail.Select, mnuFileProperty.Select, mnuFileNewMail.Select, mnuFileClose.Select, mnuFile3.Select, mnuFile2.Select, mnuFile1.Select, mnuFile.Select, mnuViewFontSizeSmall.Select, mnuViewFontSizeSmallMax.Select, mnuViewFontSizeMiddle.Select, mnuViewFontSizeLargeMax.Select, mnuViewFontSizeFixed.Select, mnuViewFontSize1.Select, mnuViewHighLight.Select, mnuViewOverlapText.Select, mnuPopupAttachOpen.Select, mnuPopupAttach1.Select, mnuPopupAttachSaveAs.Select, mnuPopupAttachSaveAll.Select, mnuPopupText1.Select, mnuPopupTextSelectAll.Select, mnuPopupTextCopy.Select
        Dim strDesc As String

        Try
            strDesc = CType(sender, CIconMenuItem).Description
        Catch ex As Exception
        End Try

        StatusBar1.Text = strDesc
    End Sub

    Private Sub mnuViewOverlapText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewOverlapText.Click
        ' The setting is flipped first, because Update_OverwrapText reads the setting and not the
        ' menu check.
        g_AppSettings.PreviewWindow_OverlapText = Not g_AppSettings.PreviewWindow_OverlapText
        mnuViewOverlapText.Checked = g_AppSettings.PreviewWindow_OverlapText

        Update_OverwrapText()
    End Sub

    Private Sub mnuFileResponceMail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileResponceMail.Click
        ' Builds a mailto: link from the From header text exactly as displayed.
        g_MainForm.ShellOpen("mailto:" & txtFrom.Text)
    End Sub

    Private Sub mnuFileNewMail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileNewMail.Click
        g_MainForm.ShellOpen("mailto:")
    End Sub

    Private Structure PAINTSTRUCT
        Public hDC As Long
        Public fErase As Long
        Public rcPaint As RECT
        Public fRestore As Long
        Public fIncUpdate As Long
        Public rgbReserved As Byte
    End Structure

    ''' <summary>
    ''' Win32 rectangle with the fields in left, top, right, bottom order. DrawText with DT_CALCRECT
    ''' writes the measured width into Right.
    ''' </summary>
    Private Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    Private Structure SCROLLINFO
        Public cbSize As Long
        Public fMask As Long
        Public nMin As Long
        Public nMax As Long
        Public nPage As Long
        Public nPos As Long
        Public nTrackPos As Long
    End Structure

End Class
