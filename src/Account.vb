''' <summary>
''' Keeps an in-memory list of mail accounts in a plain array that grows and shrinks by one slot per
''' Add or Remove, with Count treating a Nothing array as empty. Add builds a fresh CMailAccount
''' from the given values and stamps it with a system ID, generating one through CreateID when none
''' is given. Lookups reach accounts by position, by system ID or by display name, and the ID and
''' name lookups return the first match. The nested CMailAccount and its SMTP and auto-response
''' classes hold one account's settings as public fields under the XML root MailAccount.
''' CAppSettings holds window, column, notification, sound, icon and mailer settings under the XML
''' root AppSettings, along with small value types for bounds, fonts and list columns.
''' </summary>
Public Class CMailAccountManager
    Private m_Items() As CMailAccount

    Const FIND_RESULT_ERROR_NULL As Integer = -2
    Const FIND_RESULT_ERROR_NOTFOUND As Integer = -1

    Public Function Add(ByVal strID As String, ByVal strName As String, ByVal strHost As String, ByVal nPort As Integer, ByVal strUserName As String, ByVal strPassword As String, ByVal nAlgorithm As CMailAccount.ENUM_APOP_ALGORITHM, ByVal nMailCheckMode As CMailAccount.ENUM_MAILCHECK_MODE, ByVal bEnabled As Boolean, ByVal clsSMTP As CMailAccount.SMTPAccount) As Integer
        ' Count is 0 when the array is Nothing, so the first Add allocates a one-slot array
        ' instead of preserving; later calls grow it by one, and the new account always takes the
        ' last index, which is returned.
        Dim n As Integer = Count()
        If n = 0 Then
            ReDim m_Items(0)
        Else
            ReDim Preserve m_Items(n)
        End If

        m_Items(n) = New CMailAccount
        m_Items(n).SetItems(strName, strHost, nPort, strUserName, strPassword, nAlgorithm, nMailCheckMode, bEnabled, clsSMTP)
        ' A missing or empty ID means a new one is generated; CreateID keeps drawing until its
        ' candidate matches no stored ID, so the new entry's ID is distinct from every other
        ' account's.
        If strID Is Nothing OrElse strID = "" Then m_Items(n).SetSystemID(CreateID()) Else m_Items(n).SetSystemID(strID)
        Return n
    End Function
    ''' <summary>
    ''' Copies the fields of itm into a new entry rather than storing itm itself, keeping its
    ''' SystemID or generating one if empty; the SMTP object is passed on as the same reference, so
    ''' both accounts share it.
    ''' </summary>
    Public Sub Add(ByVal itm As CMailAccount)
        With itm
            Me.Add(.SystemID, .Name, .Host, .Port, .UserName, .Password, .Algorithm, .MailCheckMode, .Enabled, itm.SMTP)
        End With
    End Sub

    ''' <summary>
    ''' Returns -1 when no account has the ID, an empty list included, as FindID_ResultIndex does.
    ''' </summary>
    Public Function FindIndexFromSystemID(ByVal strSystemID As String) As Integer
        For i As Integer = 0 To Count() - 1
            If m_Items(i).SystemID = strSystemID Then
                Return i
            End If
        Next
        Return FIND_RESULT_ERROR_NOTFOUND
    End Function
    ''' <summary>
    ''' Builds an ID from nine random values, each written as one or two hex digits with no padding,
    ''' so IDs run from 9 to 18 characters: Rnd returning 0.5 gives 127.5, which Hex rounds to 128,
    ''' written "80", while 0.01 gives 2.55, rounded to 3 and written "3". m_Items must already be
    ''' allocated, as Add ensures, since its length is read directly.
    ''' </summary>
    Public Function CreateID() As String
        Dim HexCode(8) As String
NEW_GUID:
        For n As Integer = 0 To HexCode.Length - 1
            HexCode(n) = Hex(Rnd() * &HFF)
        Next
        Dim strID As String = Join(HexCode, "")

        Dim nExecuteCount As Integer = 0
        ' Counts the accounts whose ID differs from the candidate; any shortfall against the array
        ' length means a duplicate, and control jumps back to draw a fresh ID.
        For i As Integer = 0 To m_Items.Length - 1
            If Not m_Items(i).SystemID = strID Then
                nExecuteCount += 1
            End If
        Next
        If Not nExecuteCount = m_Items.Length Then GoTo NEW_GUID
        Return strID
    End Function

    ''' <summary>
    ''' An empty or Nothing name returns -2 before any scan; otherwise the first account whose name
    ''' equals strName wins, and -1 means none.
    ''' </summary>
    Private Function FindIndexFromName(ByVal strName As String) As Integer
        If strName = "" Then Return FIND_RESULT_ERROR_NULL
        For i As Integer = 0 To Count() - 1
            If m_Items(i).Name = strName Then
                Return i
            End If
        Next
        Return FIND_RESULT_ERROR_NOTFOUND
    End Function
    Public Function FindID_ResultIndex(ByVal strID As String) As Integer
        For i As Integer = 0 To Count() - 1
            If m_Items(i).SystemID = strID Then
                Return i
            End If
        Next
        Return FIND_RESULT_ERROR_NOTFOUND
    End Function
    Default Public Property Item(ByVal nIndex As Integer) As CMailAccount
        Get
            Return m_Items(nIndex)
        End Get
        Set(ByVal Value As CMailAccount)
            m_Items(nIndex) = Value
        End Set
    End Property
    ''' <summary>
    ''' A not-found (-1) or empty-name (-2) index makes the array access throw, and the exception is
    ''' swallowed, so Get returns Nothing and Set does nothing in those cases, as also when the list
    ''' is empty.
    ''' </summary>
    Default Public Property Item(ByVal strName As String) As CMailAccount
        Get
            Dim r As CMailAccount = Nothing
            Try
                Dim n As Integer = FindIndexFromName(strName)
                r = m_Items(n)
            Catch
            End Try
            Return r
        End Get
        Set(ByVal Value As CMailAccount)
            Try
                Dim n As Integer = FindIndexFromName(strName)
                m_Items(n) = Value
            Catch
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Removes the first account with the given name by shifting later entries down one slot and
    ''' trimming the last; returns -2 for an empty name, -1 when not found, otherwise the removed
    ''' index.
    ''' </summary>
    Public Function Remove(ByVal strName As String) As Integer
        Dim n As Integer = FindIndexFromName(strName)
        If n = FIND_RESULT_ERROR_NULL Then Return FIND_RESULT_ERROR_NULL
        If n = FIND_RESULT_ERROR_NOTFOUND Then Return FIND_RESULT_ERROR_NOTFOUND
        ' Removing the only account sets the array to Nothing so Count reports 0; this path falls
        ' off the end of the function and returns 0, which is that account's index.
        If Count() = 1 Then
            m_Items = Nothing
        Else
            If n = 0 Then
                ' Example: removing index 0 of three entries copies 1 to 0 and 2 to 1, then the
                ' ReDim keeps slots 0 and 1.
                For i As Integer = 1 To Count() - 1
                    m_Items(i - 1) = m_Items(i)
                Next
                ReDim Preserve m_Items(Count - 2)
            Else
                ' The last entry needs no shifting; trimming the array drops it.
                If n >= Count() - 1 Then
                    ReDim Preserve m_Items(Count - 2)
                Else
                    ' Example: removing index 1 of four entries moves 2 to 1 and 3 to 2, then
                    ' trims to three slots.
                    For i As Integer = n To Count() - 2
                        m_Items(i) = m_Items(i + 1)
                    Next
                    ReDim Preserve m_Items(Count - 2)
                End If
            End If
            Return n
        End If
    End Function
    Public ReadOnly Property Count() As Integer
        Get
            If m_Items Is Nothing Then Return 0
            Return m_Items.Length
        End Get
    End Property

    <System.Xml.Serialization.XmlRoot("MailAccount")> _
    Public Class CMailAccount
        ''' <summary>
        ''' SMTP settings for the account; Port starts at 25, and Responce starts with a new
        ''' instance rather than Nothing.
        ''' </summary>
        Public Class SMTPAccount
            Public bEnabled As Boolean
            Public MailAddress As String
            Public Host As String
            Public UserName As String
            Public Port As Integer = 25
            Public Responce As New AutoResponceAccount
        End Class

        Public Class AutoResponceAccount
            Public Class MailMessage
                Public Header As String
                Public Body As String
            End Class
            Public Class Conditional
                Public Name As String
                Public Value As String
            End Class

            ''' <summary>
            ''' Left Nothing until assigned, unlike Mail, which starts as an empty message.
            ''' </summary>
            Public ConditionalItems() As Conditional
            Public Mail As New MailMessage
        End Class

        Public Version As Single = 1.0F
        Public Name As String
        Public Host As String
        Public Port As Integer
        Public UserName As String
        Public Password As String

        Public Algorithm As ENUM_APOP_ALGORITHM
        Public MailCheckMode As ENUM_MAILCHECK_MODE
        Public Enabled As Boolean
        ''' <summary>
        ''' SetItems replaces this default instance with the caller's object.
        ''' </summary>
        Public SMTP As New SMTPAccount
        ''' <summary>
        ''' Set only through SetSystemID; Add assigns it right after SetItems.
        ''' </summary>
        Private m_SystemID As String
        Public ReadOnly Property SystemID() As String
            Get
                Return m_SystemID
            End Get
        End Property
        Public Sub SetSystemID(ByVal strID As String)
            m_SystemID = strID
        End Sub

        Public Enum ENUM_APOP_ALGORITHM
            NONE = 0
            MD5 = 1
            SHA1 = 2
        End Enum
        Public Enum ENUM_MAILCHECK_MODE
            LIST = 0
            UIDL = 1
        End Enum

        ''' <summary>
        ''' Assigns every account field except Version and SystemID; clsSMTP is stored as given, not
        ''' copied.
        ''' </summary>
        Public Sub SetItems(ByVal strName As String, ByVal strHost As String, ByVal nPort As Integer, ByVal strUserName As String, ByVal strPassword As String, ByVal nAlgorithm As ENUM_APOP_ALGORITHM, ByVal nMailCheckMode As ENUM_MAILCHECK_MODE, ByVal bEnabled As Boolean, ByVal clsSMTP As SMTPAccount)
            Name = strName
            Host = strHost
            Port = nPort
            UserName = strUserName
            Password = strPassword
            Algorithm = nAlgorithm
            MailCheckMode = nMailCheckMode
            Enabled = bEnabled
            SMTP = clsSMTP
        End Sub
    End Class
End Class


<System.Xml.Serialization.XmlRoot("AppSettings")> _
Public Class CAppSettings
    Implements ICloneable
    ''' <summary>
    ''' Get always returns True and Set discards the value.
    ''' </summary>
    Public Property foo() As Boolean
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    ''' <summary>
    ''' MemberwiseClone makes a shallow copy: structure fields such as the bounds and fonts are
    ''' copied, but the arrays MainWindow_Column_Visibles and MainWindow_Toolbar_Buttons stay shared
    ''' with the original, so changing an element in one shows in the other.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function
    Public Version As Single

#Region "メイン画面"
#Region "ウィンドウ"
    Public MainWindow_SaveBounds As Boolean
    Public MainWindow_Bounds As RECT
    Public MainWindow_Style As Integer
    Public MainWindow_MailList_Font As MyFont
    Public MainWindow_MailList_Text_Color As Integer
    Public MainWindow_MailList_Back_Color As Integer
    Public MainWindow_MailList_UseBackgroundImage As Boolean
    Public MainWindow_MailList_BackgroundImage As String
    Public MainWindow_MailList_Back_Alpha As Integer
    Public MainWindow_Log_Font As MyFont
    Public MainWindow_Log_Text_Color As Integer
    Public MainWindow_Log_Back_Color As Integer
    Public MainWindow_Tab_Font As MyFont
    Public MainWindow_Tab_Text_Color As Integer
    Public MainWindow_Tab_Back_Color As Integer
    Public MainWindow_Statusbar_Font As MyFont
    Public MainWindow_Statusbar_Text_Color As Integer
    Public MainWindow_Statusbar_Back_Color As Integer

    Public MainWindow_TopMost As Boolean
    Public MainWindow_SnapOnScreenEdge As Boolean

    Public MainWindow_Toolbar_Visible As Boolean
    Public MainWindow_Toolbar_Text_Visible As Boolean
    Public MainWindow_Statusbar_Visible As Boolean
#End Region
#Region "列"
    Public MainWindow_Column_Visibles() As COLUMN_HEADER
    Public MainWindow_Column_Sort_Key As String
    Public MainWindow_Column_Sort_Order As System.Windows.Forms.SortOrder
#End Region
#Region "起動"
    Public MailCheck_Auto As Boolean
    Public MailCheck_Interval As Integer
    Public Startup_Minimized As Boolean
    Public Startup_MailCheck As Boolean
#End Region
#Region "通知ウィンドウ"
    Public NotifyWindow_AutoShow As Boolean
    Public NotifyWindow_SnapScreen As Integer
    Public NotifyWindow_UseAutoHideen As Boolean
    Public NotifyWindow_WaitTime As Integer

    Public NotifyWindow_BackgroundImage As String
    Public NotifyWindow_ShowEffect As ENUM_NOTIFY_SHOW_EFFECT
    Public NotifyWindow_UseTransparencyColor As Boolean
    Public NotifyWindow_TransparencyColor As Integer
    Public NotifyWindow_BorderStyle As Integer
    Enum ENUM_NOTIFY_SHOW_EFFECT
        POPUP = 0
        FADE = 1
        FADEPOPUP = 2
    End Enum
#End Region
#Region "サウンド"
    Public Sound_Play As Boolean
    Public Sound_UseNewMail As Boolean
    Public Sound_NewMail As String
#End Region
    Public Icon_Waiting As String
    Public Icon_Communication As String
    Public Icon_NewMail As String
#End Region
#Region "プレビューウィンドウ"
    Public PreviewWindow_SaveBounds As Boolean
    Public PreviewWindow_Bounds As RECT
    Public PreviewWindow_Style As Integer
    Public PreviewWindow_Font As MyFont
    Public PreviewWindow_UnFixed_FontName As String
    Public PreviewWindow_UseFixedFont As Boolean
    Public PreviewWindow_Text_Color As Integer
    Public PreviewWindow_Back_Color As Integer

    Public PreviewWindow_Font_HeightLight As Boolean

    Public PreviewWindow_Attachments_AutoShowImage As Boolean
#End Region
#Region "ログ"
    Public Logger_POP_OutputFile As Boolean
#End Region

    Public NotifyLED_Use As Boolean
    Public NotifyLED_Pattern As Integer

    Public NotifyBalloon_Use As Boolean = True
    Public NotifyBalloon_FirstMessage As Boolean = True

    Public Ignore_AutoDeleteMail As Boolean = False 'メールチェックを無視する時にメールを自動消去するか
    Public Ignore_AutoDeleteMail_DelayDays As Integer = 15

    Public PreviewWindow_OverlapText As Boolean = True

    Public Mailer_CustomPath As String = ""
    Public Mailer_ShellAndClose As Boolean = False

    Public Icon_MailList_NewMail As String
    Public Icon_MailList_Attachment As String
    Public Icon_MailList_Priority As String

    Public MainWindow_Toolbar_Buttons() As Integer = {1, 0, 9, 0, 2, 3, 4, 0, 5, 6, 7, 0, 8}
    Public MainWindow_AutoShow As Boolean = False

    Public PreviewWindow_VirusFileShowMessage As Boolean = True

    Public CreatedShortcutFileVersion As Single
    Public DeleteMailToMailCheck As Boolean = False

    Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Width As Integer
        Public Height As Integer
    End Structure
    Structure MyFont
        Public FaceName As String
        Public Size As Single
        Public Style As Integer
        ''' <summary>
        ''' Style holds FontStyle flag bits as an Integer and is cast back here; SetFont(Font)
        ''' stores them the other way.
        ''' </summary>
        Public Function CreateFont() As System.Drawing.Font
            Return New System.Drawing.Font(FaceName, Size, CType(Style, System.Drawing.FontStyle))
        End Function
        Public Sub SetFont(ByVal strFaceName As String, ByVal sngSize As Single, ByVal nStyle As Integer)
            Me.FaceName = strFaceName
            Me.Size = sngSize
            Me.Style = nStyle
        End Sub
        Public Sub SetFont(ByVal f As System.Drawing.Font)
            Me.FaceName = f.Name
            Me.Size = f.Size
            Me.Style = f.Style
        End Sub
    End Structure
    Structure COLUMN_HEADER
        Public Name As String
        Public Width As Integer
        Public Align As System.Windows.Forms.HorizontalAlignment
        Public Sub SetItem(ByVal strName As String, ByVal nWidth As Integer, Optional ByVal nAlign As System.Windows.Forms.HorizontalAlignment = System.Windows.Forms.HorizontalAlignment.Left)
            Name = strName
            Width = nWidth
            Align = nAlign
        End Sub
    End Structure
    Structure COLUMN_KEYNAME
        Public Name As String
        Public Key As String
        Public Align As System.Windows.Forms.HorizontalAlignment
        ''' <summary>
        ''' Nothing for the optional alignment becomes 0, which is HorizontalAlignment.Left.
        ''' </summary>
        Public Sub SetItem(ByVal strKey As String, ByVal strName As String, Optional ByVal nAlign As System.Windows.Forms.HorizontalAlignment = Nothing)
            Key = strKey
            Name = strName
            Align = nAlign
        End Sub
    End Structure
    Class FontAndColor
        Public Font As MyFont
        Public TextColor As System.Drawing.Color
        Public BackColor As System.Drawing.Color
        Public NoColor As Boolean
        Public FontName As String
    End Class
End Class
