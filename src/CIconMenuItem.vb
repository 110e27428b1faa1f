Imports System.Drawing.Imaging

''' <summary>
''' 画像付きのメニュー項目。テキスト "--" は区切り線 ("-") になる。
''' メニューバー直下 (Parent が MainMenu) の項目は画像を描かず、普通の項目と同じ見た目にする。
''' </summary>
Public Class CIconMenuItem
    Inherits MenuItem

    ''' <summary>
    ''' Each image is drawn into a square slot of this many pixels, whether or not the item has an
    ''' image, so the text of all items in a popup lines up.
    ''' </summary>
    Private Const IMAGE_SIZE As Integer = 16
    ''' <summary>
    ''' The padding used around the image slot, between the image and the text, and around separator
    ''' lines.
    ''' </summary>
    Private Const MARGIN As Integer = 3
    ''' <summary>
    ''' The space between the end of the item text and the right-aligned shortcut text.
    ''' </summary>
    Private Const SHORTCUT_GAP As Integer = 24
    ''' <summary>
    ''' The width kept free at the right edge of popup items for the submenu arrow, which the text
    ''' rectangle never enters.
    ''' </summary>
    Private Const ARROW_WIDTH As Integer = 16

    ' Mono は所有者描画の項目にサブメニューの矢印を描かない (Windows は描く)
    Private Shared ReadOnly s_IsMono As Boolean = (Type.GetType("Mono.Runtime") IsNot Nothing)

    Private m_Description As String = ""
    Private m_Image As Image

    Public Sub New()
        Me.New("", "", Nothing)
    End Sub

    Public Sub New(ByVal text As String)
        Me.New(text, "", Nothing)
    End Sub

    Public Sub New(ByVal text As String, ByVal description As String)
        Me.New(text, description, Nothing)
    End Sub

    Public Sub New(ByVal text As String, ByVal image As Image)
        Me.New(text, "", image)
    End Sub

    Public Sub New(ByVal text As String, ByVal description As String, ByVal image As Image)
        ' Text "--" is stored as "-", which is the form that IsSeparator checks for. Any other
        ' text, including Nothing, is passed through unchanged.
        MyBase.New(IIf(text = "--", "-", text))
        m_Description = description
        m_Image = image
        ' Mono は MeasureItem イベントにハンドラがないと所有者描画の寸法を求めないので、
        ' 上書きではなくイベントで処理する (Handles Me.MeasureItem / Me.DrawItem)
        Me.OwnerDraw = True
    End Sub

    ''' <summary>ステータスバーに出す説明文</summary>
    Public Property Description() As String
        Get
            Return m_Description
        End Get
        Set(ByVal value As String)
            m_Description = value
        End Set
    End Property

    ''' <summary>テキストの左に描く画像 (Nothing で画像なし)</summary>
    Public Property Image() As Image
        Get
            Return m_Image
        End Get
        Set(ByVal value As Image)
            m_Image = value
        End Set
    End Property

    ''' <summary>
    ''' True only for top-level menu bar items. Items in a ContextMenu or in a submenu have a
    ''' different Parent type, so they get the full popup layout.
    ''' </summary>
    Private ReadOnly Property IsMenuBarItem() As Boolean
        Get
            Return TypeOf Me.Parent Is MainMenu
        End Get
    End Property

    ''' <summary>
    ''' This returns an empty string when the shortcut is hidden or not set. Otherwise the Shortcut
    ''' value is cast to Keys and KeysConverter turns it into a display string such as Ctrl+S.
    ''' </summary>
    Private Function ShortcutText() As String
        If Not Me.ShowShortcut OrElse Me.Shortcut = Shortcut.None Then Return ""
        Return New KeysConverter().ConvertToString(CType(Me.Shortcut, Keys))
    End Function

    ''' <summary>
    ''' With Show, "&amp;F" draws an underlined F; with Hide, the &amp; is dropped and nothing is
    ''' underlined. NoWrap keeps the text on one line so it matches the height measured in
    ''' MeasureItem.
    ''' </summary>
    Private Shared Function MakeFormat(ByVal bShowPrefix As Boolean, ByVal align As StringAlignment) As StringFormat
        Dim fmt As New StringFormat()
        fmt.HotkeyPrefix = IIf(bShowPrefix, Drawing.Text.HotkeyPrefix.Show, Drawing.Text.HotkeyPrefix.Hide)
        fmt.Alignment = align
        fmt.LineAlignment = StringAlignment.Center
        fmt.FormatFlags = fmt.FormatFlags Or StringFormatFlags.NoWrap
        Return fmt
    End Function

    Private Sub CIconMenuItem_MeasureItem(ByVal sender As Object, ByVal e As MeasureItemEventArgs) Handles Me.MeasureItem
        ' A separator is 2*3+2 = 8 pixels high, which leaves room for the two-pixel etched line
        ' that DrawItem draws at the middle.
        If Me.IsSeparator() Then
            e.ItemHeight = 2 * MARGIN + 2
            e.ItemWidth = IMAGE_SIZE
            Exit Sub
        End If

        Dim font As Font = SystemInformation.MenuFont
        Using fmt As StringFormat = MakeFormat(True, StringAlignment.Near)
            ' The width is measured with the prefix shown, so "&" is not counted, which matches
            ' the width actually drawn.
            Dim sz As SizeF = e.Graphics.MeasureString(Me.Text, font, PointF.Empty, fmt)

            If IsMenuBarItem Then
                ' A bar item gets its text width plus a margin on each side. For example, 40.2
                ' pixels of text gives 41 + 6 = 47.
                e.ItemWidth = CInt(Math.Ceiling(sz.Width)) + 2 * MARGIN
                e.ItemHeight = Math.Max(SystemInformation.MenuHeight, CInt(Math.Ceiling(sz.Height)))
                Exit Sub
            End If

            ' Popup width example: 50 pixels of text gives 3 + 16 + 6 + 50 = 75. A 40-pixel
            ' shortcut adds 24 + 40, giving 139, and the arrow space makes 155.
            Dim w As Integer = MARGIN + IMAGE_SIZE + 2 * MARGIN + CInt(Math.Ceiling(sz.Width))
            Dim strShortcut As String = ShortcutText()
            If strShortcut <> "" Then
                w += SHORTCUT_GAP + CInt(Math.Ceiling(e.Graphics.MeasureString(strShortcut, font).Width))
            End If
            e.ItemWidth = w + ARROW_WIDTH
            ' The height is the larger of the image slot with margins (22) and the text height
            ' plus margins. For example, text 15 pixels high gives max(22, 21) = 22.
            e.ItemHeight = Math.Max(IMAGE_SIZE + 2 * MARGIN, CInt(Math.Ceiling(sz.Height)) + 2 * MARGIN)
        End Using
    End Sub

    Private Function IsSeparator() As Boolean
        Return Me.Text = "-"
    End Function

    Private Sub CIconMenuItem_DrawItem(ByVal sender As Object, ByVal e As DrawItemEventArgs) Handles Me.DrawItem
        Dim g As Graphics = e.Graphics
        Dim rc As Rectangle = e.Bounds
        ' HotLight is included so that a menu bar item under the mouse is also drawn as selected.
        Dim bSelected As Boolean = ((e.State And (DrawItemState.Selected Or DrawItemState.HotLight)) <> 0)
        Dim bEnabled As Boolean = Me.Enabled AndAlso (e.State And (DrawItemState.Disabled Or DrawItemState.Grayed)) = 0
        ' A disabled item never gets the highlight background, even while it is selected, so it
        ' keeps the menu color and gray text.
        Dim backColor As Color = IIf(bSelected AndAlso bEnabled, SystemColors.Highlight, SystemColors.Menu)
        Dim foreColor As Color
        If Not bEnabled Then
            foreColor = SystemColors.GrayText
        ElseIf bSelected Then
            foreColor = SystemColors.HighlightText
        Else
            foreColor = SystemColors.MenuText
        End If

        ' Bar items keep the menu background until they are selected. Popup items use backColor,
        ' which already includes the disabled rule.
        Using br As New SolidBrush(IIf(IsMenuBarItem AndAlso Not bSelected, SystemColors.Menu, backColor))
            g.FillRectangle(br, rc)
        End Using

        If Me.IsSeparator() Then
            ' The dark line and the light line one pixel below it give the etched look, both inset
            ' by MARGIN on each side.
            Dim y As Integer = rc.Top + rc.Height \ 2
            g.DrawLine(SystemPens.ControlDark, rc.Left + MARGIN, y, rc.Right - MARGIN, y)
            g.DrawLine(SystemPens.ControlLightLight, rc.Left + MARGIN, y + 1, rc.Right - MARGIN, y + 1)
            Exit Sub
        End If

        ' If the event supplies no font, the system menu font is used, the same font MeasureItem
        ' measured with.
        Dim font As Font = IIf(e.Font Is Nothing, SystemInformation.MenuFont, e.Font)
        ' The NoAccelerator state means keyboard cues are hidden, so mnemonic underlines are drawn
        ' only when it is absent.
        Dim bPrefix As Boolean = ((e.State And DrawItemState.NoAccelerator) = 0)

        'メニューバーの項目: テキストだけ
        If IsMenuBarItem Then
            Using fmt As StringFormat = MakeFormat(bPrefix, StringAlignment.Center), tb As New SolidBrush(foreColor)
                g.DrawString(Me.Text, font, tb, rc, fmt)
            End Using
            Exit Sub
        End If

        '画像 (なければチェックマーク)
        Dim rcImage As New Rectangle(rc.Left + MARGIN, rc.Top + (rc.Height - IMAGE_SIZE) \ 2, IMAGE_SIZE, IMAGE_SIZE)
        If m_Image IsNot Nothing Then
            If Me.Checked Then
                ' The 16x16 slot is inflated to 20x20, then shrunk to 19x19. DrawRectangle covers
                ' width+1 pixels, so the frame spans exactly 20 pixels around the image.
                Dim rcFrame As Rectangle = Rectangle.Inflate(rcImage, 2, 2)
                rcFrame.Width -= 1 : rcFrame.Height -= 1
                g.DrawRectangle(SystemPens.Highlight, rcFrame)
            End If
            If bEnabled Then
                g.DrawImage(m_Image, rcImage)
            Else
                '淡色表示: 灰色にして半透明
                Dim cm As New ColorMatrix(New Single()() { _
                    New Single() {0.3F, 0.3F, 0.3F, 0, 0}, _
                    New Single() {0.59F, 0.59F, 0.59F, 0, 0}, _
                    New Single() {0.11F, 0.11F, 0.11F, 0, 0}, _
                    New Single() {0, 0, 0, 0.5F, 0}, _
                    New Single() {0, 0, 0, 0, 1}})
                ' Each output channel takes 0.3R + 0.59G + 0.11B, and alpha is halved. For
                ' example, a pure red pixel becomes gray 0.3 at half opacity.
                Using ia As New ImageAttributes()
                    ia.SetColorMatrix(cm)
                    g.DrawImage(m_Image, rcImage, 0, 0, m_Image.Width, m_Image.Height, GraphicsUnit.Pixel, ia)
                End Using
            End If
        ElseIf Me.Checked Then
            ' An item without an image shows its checked state as a bullet (RadioCheck) or a check
            ' mark drawn inside the same slot.
            ControlPaint.DrawMenuGlyph(g, rcImage, IIf(Me.RadioCheck, MenuGlyph.Bullet, MenuGlyph.Checkmark), foreColor, backColor)
        End If

        'テキストとショートカット
        Dim rcText As New Rectangle(rcImage.Right + 2 * MARGIN, rc.Top, rc.Right - ARROW_WIDTH - (rcImage.Right + 2 * MARGIN), rc.Height)
        ' The shortcut is drawn right-aligned in the same rectangle as the text, and it ends
        ' ARROW_WIDTH before the right edge.
        Using tb As New SolidBrush(foreColor)
            Using fmt As StringFormat = MakeFormat(bPrefix, StringAlignment.Near)
                g.DrawString(Me.Text, font, tb, rcText, fmt)
            End Using
            Dim strShortcut As String = ShortcutText()
            If strShortcut <> "" Then
                ' The prefix is hidden for the shortcut so that an "&" in the converted key name
                ' is drawn literally.
                Using fmt As StringFormat = MakeFormat(False, StringAlignment.Far)
                    g.DrawString(strShortcut, font, tb, rcText, fmt)
                End Using
            End If
        End Using

        'サブメニューの矢印 (Windows はシステムが描く)
        If s_IsMono AndAlso Me.IsParent Then
            ' The arrow box is IMAGE_SIZE - MARGIN = 13 pixels wide, starts at the reserved
            ' ARROW_WIDTH strip and is centered vertically like the image.
            Dim rcArrow As New Rectangle(rc.Right - ARROW_WIDTH, rc.Top + (rc.Height - IMAGE_SIZE) \ 2, IMAGE_SIZE - MARGIN, IMAGE_SIZE)
            ControlPaint.DrawMenuGlyph(g, rcArrow, MenuGlyph.Arrow, foreColor, backColor)
        End If
    End Sub

End Class
