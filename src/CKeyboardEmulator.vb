''' <summary>
''' NumLock / CapsLock / ScrollLock の状態を読み書きする。
''' 読むときはキーのトグル状態、書くときは状態が違えばキーを押して離す。
''' </summary>
Public Class CKeyboardEmulator

    ''' <summary>
    ''' The low-order bit of the returned Short is the toggle state of the key, which GetLock tests.
    ''' </summary>
    Private Declare Function GetKeyState Lib "user32" (ByVal nVirtKey As Integer) As Short
    Private Declare Sub keybd_event Lib "user32" (ByVal bVk As Byte, ByVal bScan As Byte, ByVal dwFlags As Integer, ByVal dwExtraInfo As IntPtr)

    ''' <summary>
    ''' keybd_event with flags 0 sends a key press, and this flag sends the matching release.
    ''' </summary>
    Private Const KEYEVENTF_KEYUP As Integer = &H2
    ''' <summary>
    ''' These are the Windows virtual-key codes for NumLock, CapsLock and ScrollLock, which the
    ''' three properties pass to GetLock and SetLock.
    ''' </summary>
    Private Const VK_NUMLOCK As Byte = &H90
    Private Const VK_CAPITAL As Byte = &H14
    Private Const VK_SCROLL As Byte = &H91

    ''' <summary>
    ''' Each property reads and writes the live keyboard state, and no value is cached here.
    ''' </summary>
    Public Shared Property NumLock() As Boolean
        Get
            Return GetLock(VK_NUMLOCK)
        End Get
        Set(ByVal value As Boolean)
            SetLock(VK_NUMLOCK, value)
        End Set
    End Property

    Public Shared Property CapsLock() As Boolean
        Get
            Return GetLock(VK_CAPITAL)
        End Get
        Set(ByVal value As Boolean)
            SetLock(VK_CAPITAL, value)
        End Set
    End Property

    Public Shared Property ScrollLock() As Boolean
        Get
            Return GetLock(VK_SCROLL)
        End Get
        Set(ByVal value As Boolean)
            SetLock(VK_SCROLL, value)
        End Set
    End Property

    '下位ビットが 1 ならロック中
    Private Shared Function GetLock(ByVal vk As Byte) As Boolean
        Return (GetKeyState(vk) And 1) <> 0
    End Function

    Private Shared Sub SetLock(ByVal vk As Byte, ByVal value As Boolean)
        ' Each press-and-release flips the toggle, so keys are sent only when the state differs.
        ' Sending them unconditionally would invert a lock that is already correct.
        If GetLock(vk) = value Then Exit Sub
        keybd_event(vk, 0, 0, IntPtr.Zero)
        keybd_event(vk, 0, KEYEVENTF_KEYUP, IntPtr.Zero)
    End Sub

End Class
