' Wraps a Windows tray icon. It keeps one Shell_NotifyIcon data structure in the layout chosen at
' construction: wide bytes, Shift-JIS bytes, or marshaled strings. It also subclasses the given
' window to receive the icon's callback messages. Property setters only change that stored
' structure, and the shell sees them on the next Add, Modify or ShowBalloon, all of which go
' through Update. Add must run first, because Modify and ShowBalloon do nothing until it has.
' WndProc turns callback messages into mouse and balloon events, then passes every message on to
' the base window procedure.
Imports System.Runtime.InteropServices

Public Class CNotifyIcon
    Inherits NativeWindow

    ''' <summary>
    ''' Three declarations share one shell entry point under two aliases. The overloads are chosen
    ''' by structure type, so each character-set mode sends its own layout.
    ''' </summary>
    Private Declare Function Shell_NotifyIconW Lib "shell32.dll" Alias "Shell_NotifyIconW" (ByVal dwMessage As Int32, ByRef lpData As NOTIFYICONDATAW) As Int32
    Private Declare Function Shell_NotifyIconA Lib "shell32.dll" Alias "Shell_NotifyIconA" (ByVal dwMessage As Int32, ByRef lpData As NOTIFYICONDATAA) As Int32
    Private Declare Function Shell_NotifyIconA Lib "shell32.dll" Alias "Shell_NotifyIconA" (ByVal dwMessage As Int32, ByRef lpData As NOTIFYICONDATAA2) As Int32

    ''' <summary>
    ''' ANSI layout with raw byte buffers at one byte per character, so tip, info and title take
    ''' 128, 256 and 64 bytes. MySet fills them with Shift-JIS bytes.
    ''' </summary>
    Private Structure NOTIFYICONDATAA
        Public cbSize As Integer ' As Int32
        Public hWnd As IntPtr
        Public uID As Integer 'As Int32
        Public uFlags As Integer ' As Int32
        Public uCallbackMessage As Integer ' As Int32
        Public hIcon As IntPtr
        <VBFixedArray(128 - 1), MarshalAs(UnmanagedType.ByValArray, SizeConst:=128)>
        Public szTip As Byte()
        Public dwState As Integer ' As Int32
        Public dwStateMask As Integer ' As Int32
        <VBFixedArray(256 - 1), MarshalAs(UnmanagedType.ByValArray, SizeConst:=256)>
        Public szInfo As Byte()
        Public uTimeOutOrVersion As Integer ' As Int32
        <VBFixedArray(64 - 1), MarshalAs(UnmanagedType.ByValArray, SizeConst:=64)>
        Public szInfoTitle As Byte()
        Public dwInfoFlags As Integer ' As Int32

    End Structure

    ''' <summary>
    ''' Same ANSI layout, but here the marshaler converts strings into fixed buffers of 128, 256 and
    ''' 64 characters. Used when the character set is neither UNICODE nor ANSI.
    ''' </summary>
    Private Structure NOTIFYICONDATAA2
        Public cbSize As Integer ' As Int32
        Public hWnd As IntPtr
        Public uID As Integer 'As Int32
        Public uFlags As Integer ' As Int32
        Public uCallbackMessage As Integer ' As Int32
        Public hIcon As IntPtr
        <VBFixedString(128), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=128)>
        Public szTip As String
        Public dwState As Integer ' As Int32
        Public dwStateMask As Integer ' As Int32
        <VBFixedString(256), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=256)>
        Public szInfo As String
        Public uTimeOutOrVersion As Integer ' As Int32
        <VBFixedString(64), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=64)>
        Public szInfoTitle As String
        Public dwInfoFlags As Integer ' As Int32
    End Structure

    ''' <summary>
    ''' Wide layout with buffer sizes in bytes, twice the character counts: 256, 512 and 128 bytes
    ''' hold 128, 256 and 64 UTF-16 characters.
    ''' </summary>
    Private Structure NOTIFYICONDATAW
        Public cbSize As Integer ' As Int32
        Public hWnd As IntPtr
        Public uID As Integer 'As Int32
        Public uFlags As Integer ' As Int32
        Public uCallbackMessage As Integer ' As Int32
        Public hIcon As IntPtr
        <VBFixedArray(256 - 1), MarshalAs(UnmanagedType.ByValArray, SizeConst:=256)>
        Public szTip As Byte()
        Public dwState As Integer ' As Int32
        Public dwStateMask As Integer ' As Int32
        <VBFixedArray(512 - 1), MarshalAs(UnmanagedType.ByValArray, SizeConst:=512)>
        Public szInfo As Byte()
        Public uTimeOutOrVersion As Integer ' As Int32
        <VBFixedArray(128 - 1), MarshalAs(UnmanagedType.ByValArray, SizeConst:=128)>
        Public szInfoTitle As Byte()
        Public dwInfoFlags As Integer ' As Int32
    End Structure

    ''' <summary>
    ''' Balloon notifications arrive in the callback's LParam; for example, WM_USER + 2 = 1026 when
    ''' a balloon is shown.
    ''' </summary>
    Private Const NIN_BALLOONSHOW As Integer = (WM_USER + 2)
    Private Const NIN_BALLOONHIDE As Integer = (WM_USER + 3)
    Private Const NIN_BALLOONTIMEOUT As Integer = (WM_USER + 4)
    Private Const NIN_BALLOONUSERCLICK As Integer = (WM_USER + 5)

    Private Const NIF_MESSAGE As Integer = &H1
    Private Const NIF_ICON As Integer = &H2
    Private Const NIF_TIP As Integer = &H4
    Private Const NIF_STATE As Integer = &H8
    Private Const NIF_INFO As Integer = &H10
    Private Const NIS_HIDDEN As Integer = &H1
    Private Const NIS_SHAREDICON As Integer = &H2
    Private Const NOTIFYICON_VERSION As Integer = 3

    Private Const NIM_ADD As Integer = &H0
    Private Const NIM_MODIFY As Integer = &H1
    Private Const NIM_DELETE As Integer = &H2
    Private Const NIM_SETFOCUS As Integer = &H3
    Private Const NIM_SETVERSION As Integer = &H4

    Private Const GWL_USERDATA As Integer = -21
    Private Const GWL_WNDPROC As Integer = -4
    Private Const WM_USER As Integer = 1024
    ''' <summary>
    ''' Message id the icon is registered with: 1024 + 101 = 1125. WndProc acts only on this id.
    ''' </summary>
    Private Const TRAY_CALLBACK As Integer = WM_USER + 101
    Private Const WM_MOUSEMOVE As Integer = &H200
    Private Const WM_LBUTTONDOWN As Integer = &H201
    Private Const WM_LBUTTONUP As Integer = &H202
    Private Const WM_LBUTTONDBLCLK As Integer = &H203
    Private Const WM_RBUTTONDOWN As Integer = &H204
    Private Const WM_RBUTTONUP As Integer = &H205
    Private Const WM_RBUTTONDBLCLK As Integer = &H206

    ''' <summary>
    ''' Selectors for MyGet, not shell values; they pick which of tip, info text or info title to
    ''' decode.
    ''' </summary>
    Private Const FLAG_TIP As Integer = 1
    Private Const FLAG_INFO As Integer = 2
    Private Const FLAG_INFOTITLE As Integer = 3

    ''' <summary>
    ''' Buffer sizes in bytes passed to MySet. The wide ones are double the character counts of the
    ''' structure fields.
    ''' </summary>
    Private Const NOTIFY_SZTIP_SIZE_W As Integer = 128 * 2
    Private Const NOTIFY_SZINFO_SIZE_W As Integer = 256 * 2
    Private Const NOTIFY_SZINFOTITLE_SIZE_W As Integer = 64 * 2
    Private Const NOTIFY_SZTIP_SIZE_A As Integer = (128 * 1)
    Private Const NOTIFY_SZINFO_SIZE_A As Integer = (256 * 1)
    Private Const NOTIFY_SZINFOTITLE_SIZE_A As Integer = (64 * 1)

    ''' <summary>
    ''' Only the structure matching m_CharcterSet is filled and sent; the other two keep their
    ''' default values.
    ''' </summary>
    Private m_NID_A As NOTIFYICONDATAA
    Private m_NID_A2 As NOTIFYICONDATAA2
    Private m_NID_W As NOTIFYICONDATAW

    ''' <summary>
    ''' Set by Add and cleared by Delete, and checked by Modify, ShowBalloon and Delete. It records
    ''' that the calls were made, not whether they worked, because Update drops the shell's return
    ''' value.
    ''' </summary>
    Private m_bAdd As Boolean

    ''' <summary>
    ''' Any value other than UNICODE and ANSI, UNKNOWN included, selects the string-marshaled
    ''' layout.
    ''' </summary>
    Public Enum ENUM_CHARCTERSET
        UNKNOWN
        UNICODE
        ANSI
    End Enum

    Private m_CharcterSet As ENUM_CHARCTERSET

    Public Shadows Event MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
    Public Shadows Event MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
    Public Shadows Event MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs)
    Public Shadows Event MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)

    Public Event BalloonHideUserClick(ByVal sender As Object, ByVal e As EventArgs)
    Public Event BalloonShow(ByVal sender As Object, ByVal e As EventArgs)
    Public Event BalloonHide(ByVal sender As Object, ByVal e As EventArgs)
    Public Event BalloonHideTimeOut(ByVal sender As Object, ByVal e As EventArgs)

    Public Enum ENUM_NOTIFYICON_ICONS
        NIIF_NONE
        NIIF_INFO
        NIIF_WARNING
        NIIF_ERROR
    End Enum
    ''' <summary>
    ''' hWnd must be the handle of a Windows Forms control, because Control.FromHandle on it is used
    ''' to subscribe to HandleDestroyed. Each branch takes cbSize from Marshal.SizeOf of its own
    ''' layout, requests version 3 through uTimeOutOrVersion, and sets the callback message and
    ''' identifier 1. It enables the tip, icon and message flags; the balloon flag is added only
    ''' during ShowBalloon.
    ''' </summary>
    Public Sub New(ByVal hWnd As IntPtr, ByVal nCharcterSet As ENUM_CHARCTERSET)
        MyBase.New()
        Me.m_CharcterSet = nCharcterSet
        If Me.m_CharcterSet = ENUM_CHARCTERSET.UNICODE Then
            Me.m_NID_W.cbSize = Runtime.InteropServices.Marshal.SizeOf(Me.m_NID_W)
            Me.m_NID_W.hWnd = hWnd
            Me.m_NID_W.uTimeOutOrVersion = NOTIFYICON_VERSION
            Me.m_NID_W.uCallbackMessage = TRAY_CALLBACK
            Me.m_NID_W.uFlags = (NIF_TIP Or NIF_ICON Or NIF_MESSAGE)
            Me.m_NID_W.uID = 1
            Me.m_NID_W.szTip = New Byte(256) {}
            Me.m_NID_W.szInfo = New Byte(512) {}
            Me.m_NID_W.szInfoTitle = New Byte(128) {}
        ElseIf Me.m_CharcterSet = ENUM_CHARCTERSET.ANSI Then
            Me.m_NID_A.cbSize = Runtime.InteropServices.Marshal.SizeOf(Me.m_NID_A)
            Me.m_NID_A.hWnd = hWnd
            Me.m_NID_A.uTimeOutOrVersion = NOTIFYICON_VERSION
            Me.m_NID_A.uCallbackMessage = TRAY_CALLBACK
            Me.m_NID_A.uFlags = (NIF_TIP Or NIF_ICON Or NIF_MESSAGE)
            Me.m_NID_A.uID = 1
            Me.m_NID_A.szTip = New Byte(128) {}
            Me.m_NID_A.szInfo = New Byte(256) {}
            Me.m_NID_A.szInfoTitle = New Byte(64) {}
        Else

            Me.m_NID_A2.cbSize = Runtime.InteropServices.Marshal.SizeOf(Me.m_NID_A2)
            Me.m_NID_A2.hWnd = hWnd
            Me.m_NID_A2.uTimeOutOrVersion = NOTIFYICON_VERSION
            Me.m_NID_A2.uCallbackMessage = TRAY_CALLBACK
            Me.m_NID_A2.uFlags = (NIF_TIP Or NIF_ICON Or NIF_MESSAGE)
            Me.m_NID_A2.uID = 1


        End If

        ' Subclasses the window so that its messages pass through WndProc below.
        Me.AssignHandle(hWnd)
        ' Mono leaves a NativeWindow on a destroyed window's handle, where Control.FromHandle then
        ' finds it instead of a control: let go of the handle with the window.
        AddHandler Control.FromHandle(hWnd).HandleDestroyed, Sub() Me.ReleaseHandle()
    End Sub

    ''' <summary>
    ''' Text setters only change the stored buffer. Wide and Shift-JIS modes go through MySet, which
    ''' truncates; string mode appends a terminating null and leaves sizing to the marshaler.
    ''' </summary>
    Public Property BalloonSubText As String
        Get
            Return MyGet(FLAG_INFO)
        End Get
        Set(ByVal value As String)
            If Me.m_CharcterSet = ENUM_CHARCTERSET.UNICODE Then
                MySet(value, m_NID_W.szInfo, NOTIFY_SZINFO_SIZE_W)
            ElseIf Me.m_CharcterSet = ENUM_CHARCTERSET.ANSI Then

                MySet(value, m_NID_A.szInfo, NOTIFY_SZINFO_SIZE_A)
            Else
                Me.m_NID_A2.szInfo = value & ControlChars.NullChar
            End If
        End Set
    End Property

    Public Property BalloonTitle As String
        Get

            Return MyGet(FLAG_INFOTITLE)
        End Get
        Set(ByVal value As String)
            If Me.m_CharcterSet = ENUM_CHARCTERSET.UNICODE Then
                MySet(value, m_NID_W.szInfoTitle, NOTIFY_SZINFOTITLE_SIZE_W)
            ElseIf Me.m_CharcterSet = ENUM_CHARCTERSET.ANSI Then
                MySet(value, m_NID_A.szInfoTitle, NOTIFY_SZINFOTITLE_SIZE_A)
            Else
                Me.m_NID_A2.szInfoTitle = value & ControlChars.NullChar
            End If

        End Set
    End Property

    ''' <summary>
    ''' ENUM_NOTIFYICON_ICONS values 0 to 3 are stored unchanged in dwInfoFlags, and the shell reads
    ''' them only when ShowBalloon sends NIF_INFO.
    ''' </summary>
    Public Property BalloonIcon As ENUM_NOTIFYICON_ICONS
        Get
            If Me.m_CharcterSet = ENUM_CHARCTERSET.UNICODE Then
                Return Me.m_NID_W.dwInfoFlags
            ElseIf Me.m_CharcterSet = ENUM_CHARCTERSET.ANSI Then
                Return Me.m_NID_A.dwInfoFlags
            Else
                Return Me.m_NID_A2.dwInfoFlags
            End If
        End Get
        Set(ByVal value As ENUM_NOTIFYICON_ICONS)
            If Me.m_CharcterSet = ENUM_CHARCTERSET.UNICODE Then
                Me.m_NID_W.dwInfoFlags = value
            ElseIf Me.m_CharcterSet = ENUM_CHARCTERSET.ANSI Then
                Me.m_NID_A.dwInfoFlags = value
            Else
                Me.m_NID_A2.dwInfoFlags = value
            End If
        End Set

    End Property
    Public Property Tooltip As String
        Get
            Return MyGet(FLAG_TIP)
        End Get
        Set(ByVal value As String)
            If Me.m_CharcterSet = ENUM_CHARCTERSET.UNICODE Then
                MySet(value, m_NID_W.szTip, NOTIFY_SZTIP_SIZE_W)
            ElseIf Me.m_CharcterSet = ENUM_CHARCTERSET.ANSI Then
                MySet(value, m_NID_A.szTip, NOTIFY_SZTIP_SIZE_A)
            Else
                Me.m_NID_A2.szTip = value & ControlChars.NullChar
            End If
        End Set
    End Property

    ''' <summary>
    ''' The handle is only stored; the shell receives it on the next Add or Modify.
    ''' </summary>
    Public Property Icon As IntPtr
        Get
            If Me.m_CharcterSet = ENUM_CHARCTERSET.UNICODE Then
                Return Me.m_NID_W.hIcon
            ElseIf Me.m_CharcterSet = ENUM_CHARCTERSET.ANSI Then
                Return Me.m_NID_A.hIcon
            Else
                Return Me.m_NID_A2.hIcon
            End If
        End Get
        Set(ByVal value As IntPtr)
            If Me.m_CharcterSet = ENUM_CHARCTERSET.UNICODE Then
                Me.m_NID_W.hIcon = value
            ElseIf Me.m_CharcterSet = ENUM_CHARCTERSET.ANSI Then
                Me.m_NID_A.hIcon = value
            Else
                Me.m_NID_A2.hIcon = value

            End If
        End Set
    End Property

    ''' <summary>
    ''' Flag is an NIM_ command sent with the current mode's structure, and the shell's return value
    ''' is dropped. In string mode, any text field still Nothing is filled with spaces to its buffer
    ''' length before the call; once a setter has run, its value and null are sent instead.
    ''' </summary>
    Private Sub Update(ByVal Flag As Integer)
        If Me.m_CharcterSet = ENUM_CHARCTERSET.UNICODE Then
            Shell_NotifyIconW(Flag, Me.m_NID_W)
        ElseIf Me.m_CharcterSet = ENUM_CHARCTERSET.ANSI Then
            Shell_NotifyIconA(Flag, Me.m_NID_A)
        Else
            If (Me.m_NID_A2.szTip Is Nothing) Then Me.m_NID_A2.szTip = New String(" "c, NOTIFY_SZTIP_SIZE_A)
            If Me.m_NID_A2.szInfo Is Nothing Then Me.m_NID_A2.szInfo = New String(" "c, NOTIFY_SZINFO_SIZE_A)
            If Me.m_NID_A2.szInfoTitle Is Nothing Then Me.m_NID_A2.szInfoTitle = New String(" "c, NOTIFY_SZINFOTITLE_SIZE_A)
            Shell_NotifyIconA(Flag, Me.m_NID_A2)

        End If
    End Sub

    ''' <summary>
    ''' NIF_INFO is set for a single Modify so the balloon text, title and icon are sent, then Xor
    ''' clears it again. That clear works because the base flags never include NIF_INFO. Before Add,
    ''' Modify returns at once and no balloon appears.
    ''' </summary>
    Public Sub ShowBalloon()

        If Me.m_CharcterSet = ENUM_CHARCTERSET.UNICODE Then
            Me.m_NID_W.uFlags = (Me.m_NID_W.uFlags Or NIF_INFO)
            Modify()
            Me.m_NID_W.uFlags = (Me.m_NID_W.uFlags Xor NIF_INFO)
        ElseIf Me.m_CharcterSet = ENUM_CHARCTERSET.ANSI Then
            Me.m_NID_A.uFlags = (Me.m_NID_A.uFlags Or NIF_INFO)
            Modify()
            Me.m_NID_A.uFlags = (Me.m_NID_A.uFlags Xor NIF_INFO)
        Else
            Me.m_NID_A2.uFlags = (Me.m_NID_A2.uFlags Or NIF_INFO)
            Modify()
            Me.m_NID_A2.uFlags = (Me.m_NID_A2.uFlags Xor NIF_INFO)
        End If
    End Sub

    Public Function IsAdd() As Boolean
        Return Me.m_bAdd
    End Function

    Public Sub Add()
        ' Add does nothing while the icon is shown; Modify and Delete do nothing until Add has run.
        If Me.m_bAdd = True Then Return
        Update(NIM_ADD)
        ' SETVERSION resends the same structure, whose uTimeOutOrVersion still holds 3 from the
        ' constructor.
        Update(NIM_SETVERSION)
        Me.m_bAdd = True
    End Sub

    Public Sub Modify()
        If Me.m_bAdd = False Then Return
        Update(NIM_MODIFY)
    End Sub

    Public Sub Delete()
        If Me.m_bAdd = False Then Return
        Update(NIM_DELETE)
        Me.m_bAdd = False
    End Sub

    ''' <summary>
    ''' dest is replaced by a new zeroed array of nDestLength bytes, so earlier text is discarded
    ''' and the bytes after the copy act as the terminator. At most nDestLength - 2 bytes are
    ''' copied, which keeps at least two zero bytes. For example, a 200-character tip in wide mode
    ''' encodes to 400 bytes and is cut to 254, which is 127 characters.
    ''' </summary>
    Private Sub MySet(ByVal strValue As String, ByRef dest As Byte(), ByVal nDestLength As Integer)
        ReDim dest(nDestLength - 1)

        Dim nLength As Integer

        Dim byArray As Byte()
        If Me.m_CharcterSet = ENUM_CHARCTERSET.UNICODE Then
            byArray = Text.Encoding.Unicode.GetBytes(strValue)
        ElseIf Me.m_CharcterSet = ENUM_CHARCTERSET.ANSI Then
            ' Shift-JIS is also used by MyGet to decode, so the two must change together.
            byArray = Text.Encoding.GetEncoding("SHIFT-JIS").GetBytes(strValue)
        Else
            Exit Sub
        End If


        If byArray.Length > nDestLength - 2 Then
            nLength = nDestLength - 2
        Else
            nLength = byArray.Length
        End If

        Array.Copy(byArray, dest, nLength)
    End Sub

    ''' <summary>
    ''' Decodes the whole buffer, so the result keeps the trailing zero bytes as null characters.
    ''' For example, after Tooltip = "Hi" in wide mode, the 256-byte buffer returns "Hi" followed by
    ''' 126 nulls. In string mode the stored string is returned as is, with its appended null. Any
    ''' exception is swallowed and Nothing is returned.
    ''' </summary>
    Private Function MyGet(ByVal Flag As Integer) As String
        Dim strRet As String = Nothing
        Try
            If Me.m_CharcterSet = ENUM_CHARCTERSET.UNICODE Then

                Select Case Flag
                    Case FLAG_TIP

                        strRet = Text.Encoding.Unicode.GetString(Me.m_NID_W.szTip)

                    Case FLAG_INFO

                        strRet = Text.Encoding.Unicode.GetString(Me.m_NID_W.szInfo)

                    Case FLAG_INFOTITLE

                        strRet = Text.Encoding.Unicode.GetString(Me.m_NID_W.szInfoTitle)

                End Select

            ElseIf Me.m_CharcterSet = ENUM_CHARCTERSET.ANSI Then
                Select Case Flag
                    Case FLAG_TIP

                        strRet = Text.Encoding.GetEncoding("SHIFT-JIS").GetString(Me.m_NID_A.szTip)

                    Case FLAG_INFO

                        strRet = Text.Encoding.GetEncoding("SHIFT-JIS").GetString(Me.m_NID_A.szInfo)

                    Case FLAG_INFOTITLE

                        strRet = Text.Encoding.GetEncoding("SHIFT-JIS").GetString(Me.m_NID_A.szInfoTitle)

                End Select

            Else
                Select Case Flag
                    Case FLAG_TIP
                        strRet = Me.m_NID_A2.szTip
                    Case FLAG_INFO
                        strRet = Me.m_NID_A2.szInfo
                    Case FLAG_INFOTITLE
                        strRet = Me.m_NID_A2.szInfoTitle
                End Select
            End If
        Catch
        End Try
        Return strRet
    End Function


    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If (m.Msg = TRAY_CALLBACK) Then
            ' LParam holds the mouse message or balloon notification for this icon. Mouse events
            ' carry a click count of 1, or 2 for double clicks, with all coordinates left at zero.
            Select Case m.LParam.ToInt32()
                Case WM_LBUTTONDOWN
                    RaiseEvent MouseDown(Me, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                Case WM_RBUTTONDOWN
                    RaiseEvent MouseDown(Me, New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0))

                Case WM_LBUTTONUP
                    RaiseEvent MouseUp(Me, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))

                Case WM_RBUTTONUP
                    RaiseEvent MouseUp(Me, New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0))

                Case WM_MOUSEMOVE
                    RaiseEvent MouseMove(Me, New MouseEventArgs(MouseButtons.None, 0, 0, 0, 0))

                Case WM_LBUTTONDBLCLK
                    RaiseEvent MouseDoubleClick(Me, New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0))

                Case WM_RBUTTONDBLCLK
                    RaiseEvent MouseDoubleClick(Me, New MouseEventArgs(MouseButtons.Right, 2, 0, 0, 0))

                Case NIN_BALLOONSHOW
                    RaiseEvent BalloonShow(Me, New EventArgs)
                Case NIN_BALLOONHIDE
                    RaiseEvent BalloonHide(Me, New EventArgs)
                Case NIN_BALLOONTIMEOUT
                    RaiseEvent BalloonHideTimeOut(Me, New EventArgs)
                Case NIN_BALLOONUSERCLICK
                    RaiseEvent BalloonHideUserClick(Me, New EventArgs)
            End Select
        End If

        ' Every message, handled or not, goes on to the base procedure so the window's own
        ' processing still runs.
        MyBase.WndProc(m)
    End Sub
End Class
