Imports shellLink

''' <summary>
''' Runs one POP3 session per call to MailCheckFromAccount over a single CSocket. It connects, logs
''' in, and then checks, previews or deletes mail according to AccessCommand. Results go out through
''' the AddList, ShowPreviewWindow and Progress events, and a log goes through Info and InfoErr.
''' Callers set AccessCommand before the call. For OPEN they also fill Preview_MailIndices, and for
''' DELETE they fill Delete_MailIndices.
''' </summary>
Public Class CPOPSocket
    ''' <summary>
    ''' Declared WithEvents so its Progress event can be forwarded. Cancel and Destroy close it, and
    ''' so does the end of every session.
    ''' </summary>
    Private WithEvents MySocket1 As New CSocket
    ''' <summary>
    ''' Max carries m_ProgressMax, which holds a mail's LIST size only while an OPEN download runs
    ''' and is 0 afterwards.
    ''' </summary>
    Event Progress(ByVal nBytes As Integer, ByVal Max As Integer)
    Event ShowPreviewWindow(ByVal strFilePath As String, ByVal nContentLength As Integer)
    ''' <summary>
    ''' Raised once per message listed during CHECK. bNew comes from the cache write in AddMail, and
    ''' is always False for messages served from the UIDL cache.
    ''' </summary>
    Event AddList(ByVal strMailMessage As String, ByVal nMailSize As Integer, ByVal Account As CMailAccountManager.CMailAccount, ByVal strMailID As String, ByVal bNew As Boolean)
    ''' <summary>
    ''' Selects which branch of MailCheckFromAccount runs. It is read once at the start of each
    ''' session.
    ''' </summary>
    Private m_AccessCommand As ENUM_ACCESS_COMMAND
    Enum ENUM_ACCESS_COMMAND
        NONE
        CHECK
        OPEN
        DELETE
    End Enum
    Private m_RecvBuffer As String
    Private m_bLock As Boolean
    ''' <summary>
    ''' Set from the LIST size of the message being retrieved by RETR, so listeners get a maximum to
    ''' compare byte counts against.
    ''' </summary>
    Private m_ProgressMax As Integer
    ''' <summary>
    ''' POP message numbers to retrieve. Each number also indexes varMailSizes from CMD_LIST, where
    ''' element n holds the size line for message n.
    ''' </summary>
    Public Preview_MailIndices() As Integer
    ''' <summary>
    ''' POP message numbers for DELE or for the summary text. After a CHECK that queued auto-delete
    ''' candidates, this array is replaced by those candidates.
    ''' </summary>
    Public Delete_MailIndices() As Integer
    ''' <summary>
    ''' Incremented only in AddMail when the cache write reports a new message. Here only the
    ''' NewMailCount setter resets it.
    ''' </summary>
    Private m_NewMailCount As Integer
    ''' <summary>
    ''' Raised by Cancel and cleared at the start of CMD_LOGIN. MailCheckFromAccount tests it after
    ''' each server exchange and jumps to L1_Cancel when it is set.
    ''' </summary>
    Private m_Cancelled As Boolean
    ''' <summary>
    ''' When True, the DELETE branch sends no DELE and only appends a summary of each listed message
    ''' to DeleteYouyakuText.
    ''' </summary>
    Public DeleteYouyakuEnable As Boolean
    Public DeleteYouyakuText As String
    ''' <summary>
    ''' When True, a CHECK always does the full LIST plus TOP scan, even for accounts set to the
    ''' UIDL mode.
    ''' </summary>
    Public g_DeleteAfterMailCheck As Boolean
    ''' <summary>
    ''' Filled during a CHECK pass by IgnoreAutoMailDelete_IfAdd. When it is non-empty,
    ''' MailCheckFromAccount runs one extra DELETE pass over it.
    ''' </summary>
    Private m_IgnoreAutoDeleteMailIndices() As Integer
    ''' <summary>
    ''' The socket is closed before the flag is raised. The session then takes the cancel path,
    ''' which skips QUIT, at its next test of m_Cancelled.
    ''' </summary>
    Public Sub Cancel()
        MySocket1.Close()
        m_Cancelled = True
    End Sub
    Public ReadOnly Property Cancelled() As Boolean
        Get
            Return m_Cancelled
        End Get
    End Property
    ''' <summary>
    ''' Passes the socket's byte count through together with the current expected size.
    ''' </summary>
    Private Sub MySocket1_Progress(ByVal nBytes As Integer) Handles MySocket1.Progress
        RaiseEvent Progress(nBytes, m_ProgressMax)
    End Sub
    ''' <summary>
    ''' Logs the command, writing 20 asterisks instead of the PASS argument. It then sends the
    ''' command, a space only when param is non-empty, and param. For example, ("DELE", 3) sends
    ''' "DELE 3" and ("QUIT") sends "QUIT".
    ''' </summary>
    Private Function SendDataln(ByVal cmd As String, Optional ByVal param As String = "") As Boolean
        Dim t As String = ""
        If param <> "" Then
            t = " "
        End If

        If UCase(cmd) = "PASS" Then
            Info(cmd & t & New String("*"c, 20))
        Else
            Info(cmd & t & param)
        End If
        m_bLock = True
        m_RecvBuffer = ""
        m_bLock = False
        MySocket1.SendDataln(cmd & t & param)
    End Function
    ''' <summary>
    ''' Reads until strEOF, which is CRLF for single-line replies and CRLF.CRLF for multi-line ones.
    ''' With a file path, the data goes to the file and True is returned without looking at the
    ''' status. Otherwise only a reply starting with "+OK" gives True; "-ERR", an empty reply, or
    ''' any other text gives False.
    ''' </summary>
    Private Function Responce(Optional ByRef ret_data As String = "", Optional ByVal strEOF As String = vbCrLf, Optional ByVal strWriteFilePath As String = "") As Boolean
        Dim bIsFileTransfer As Boolean = (strWriteFilePath <> "")
        Dim strReceived As String

        MySocket1.Client_Receive(strReceived, strEOF, strWriteFilePath)
        If bIsFileTransfer = False Then
            ret_data = strReceived
            ' Drops the last two characters (the trailing CRLF) and puts " > " before each line of
            ' the log. Math.Max keeps Substring from getting a negative length when the reply is
            ' shorter than two characters.
            Info(" > " & strReceived.Substring(0, Math.Max(0, strReceived.Length - 2)).Replace(vbCrLf, vbCrLf & " > "))
            If strReceived <> "" Then
                If strReceived.Length >= 3 Then
                    If strReceived.Substring(0, 3) = "+OK" Then
                        Return True
                    ElseIf Mid(strReceived, 1, 4) = "-ERR" Then
                        Return False
                    End If
                End If
            End If
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Reads the whole Cache\&lt;SystemID&gt;.uch file as Shift-JIS. An empty file gives False with
    ''' ret_UIDL left empty.
    ''' </summary>
    Public Function LoadCach_UIDL(ByRef account As CMailAccountManager.CMailAccount, ByRef ret_UIDL As String) As Boolean
        Dim cFile As New CFile
        cFile.Open("Cache\" & account.SystemID & ".uch", CFile.ENUM_ACCESS_MODE.TEXT_READ, CFile.ENUM_ENCODING_NAME.SHIFT_JIS)
        ret_UIDL = ""
        cFile.TextReadAll(ret_UIDL)
        cFile.Close()
        If ret_UIDL = "" Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Writes strUIDL to the same per-account file that LoadCach_UIDL reads, and reports True
    ''' whatever happens.
    ''' </summary>
    Public Function SaveCach_UIDL(ByRef account As CMailAccountManager.CMailAccount, ByVal strUIDL As String) As Boolean
        Dim cFile As New CFile
        cFile.Open("Cache\" & account.SystemID & ".uch", CFile.ENUM_ACCESS_MODE.TEXT_WRITE, CFile.ENUM_ENCODING_NAME.SHIFT_JIS)
        cFile.TextWrite(strUIDL)
        cFile.Close()
        Return True
    End Function
    ''' <summary>
    ''' An empty string on either side counts as no match, so two empty caches never compare equal.
    ''' </summary>
    Public Function CompareCach_UIDL(ByVal strUIDL1 As String, ByVal strUIDL2 As String) As Boolean
        If strUIDL1 = "" OrElse strUIDL2 = "" Then
            Return False
        End If
        If StrComp(strUIDL1, strUIDL2) = 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function LoadCach_Headers(ByRef account As CMailAccountManager.CMailAccount, ByRef ret_UIDL As String) As Boolean

    End Function
    Public Function SaveCach_Headers(ByRef account As CMailAccountManager.CMailAccount, ByVal strUIDL As String) As Boolean

    End Function
    Public Function CompareCach_Headers(ByVal strUIDL1 As String, ByVal strUIDL2 As String) As Boolean

    End Function
    ''' <summary>
    ''' Clears any earlier cancel, then authenticates with USER and PASS when the account has no
    ''' APOP algorithm, or with APOP otherwise. Each rejected step logs a message and throws an
    ''' empty Exception, which the Try in MailCheckFromAccount catches.
    ''' </summary>
    Public Function CMD_LOGIN(ByRef Account As CMailAccountManager.CMailAccount, ByVal strFirstMessage As String) As Boolean
        m_Cancelled = False

        Info("ログインしています...")
        If Account.Algorithm = CMailAccountManager.CMailAccount.ENUM_APOP_ALGORITHM.NONE Then
            SendDataln("USER", Account.UserName)
            If Responce() = False Then
                InfoErr("USERコマンドに失敗しました")
                Throw New Exception("")
            End If
            SendDataln("PASS", Account.Password)
            If Responce() = False Then
                InfoErr("PASSコマンドに失敗しました")
                Throw New Exception("")
            End If
        Else
            ' The APOP token is the last space-separated word of the server greeting, with its
            ' CRLF removed. For example, "+OK ready <1.2@h>" plus CRLF gives "<1.2@h>".
            Dim s() As String = Split(strFirstMessage, " ")
            Dim strSecureToken As String = s(s.Length - 1)
            strSecureToken = Replace(strSecureToken, vbCrLf, "")
            Dim HashResult() As Byte
            Select Case Account.Algorithm
                Case CMailAccountManager.CMailAccount.ENUM_APOP_ALGORITHM.MD5
                    Dim md5 As System.Security.Cryptography.MD5CryptoServiceProvider = System.Security.Cryptography.MD5.Create()
                    ' The hash input is the token immediately followed by the password, both
                    ' encoded as ASCII.
                    Dim byteValue() As Byte = System.Text.Encoding.ASCII.GetBytes(strSecureToken & Account.Password)
                    HashResult = md5.ComputeHash(byteValue)
                Case CMailAccountManager.CMailAccount.ENUM_APOP_ALGORITHM.SHA1
                    Dim sha1 As System.Security.Cryptography.SHA1CryptoServiceProvider = System.Security.Cryptography.SHA1.Create()
                    Dim byteValue() As Byte = System.Text.Encoding.ASCII.GetBytes(strSecureToken & Account.Password)
                    HashResult = sha1.ComputeHash(byteValue)
            End Select
            ' BitConverter gives text such as "AB-01". The dashes are removed and the letters
            ' lowercased, giving "ab01", the hex digest that APOP sends after the user name.
            Dim hashString As String = System.BitConverter.ToString(HashResult)
            hashString = Replace(hashString, "-", "")
            hashString = LCase(hashString)
            SendDataln("APOP", Account.UserName & " " & hashString)
            If Responce() = False Then
                InfoErr("APOPコマンドは失敗しました")
                Throw New Exception("")
            End If
        End If
    End Function
    ''' <summary>
    ''' Splits the multi-line LIST reply on CRLF. Element 0 is the status line, so element n is "n
    ''' size" for message n, and each size is the second space-separated field. Lines without a
    ''' second field, such as the final "." or an empty line, leave their size Nothing because the
    ''' error is swallowed.
    ''' </summary>
    Public Sub CMD_LIST(ByRef varMailList() As String, ByRef varMailSizes() As String)
        Dim ListMessage As String
        SendDataln("LIST")
        ' The reply is read up to the CRLF.CRLF terminator, so ListMessage holds every listed
        ' line.
        If Responce(ListMessage, vbCrLf & "." & vbCrLf) = False Then
            InfoErr("LISTコマンドに失敗しました")
            Throw New Exception("")
        End If
        Try
            Dim i As Integer
            Dim j As Integer = 0
            varMailList = Split(ListMessage, vbCrLf)
            ReDim varMailSizes(varMailList.Length - 1)
            For i = 0 To varMailList.Length - 1
                Try
                    varMailSizes(i) = Split(varMailList(i), " ")(1)
                Catch
                End Try
            Next
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Sends "TOP n 1" to get the headers plus one body line, reads up to the terminator, and then
    ''' replaces the text with FixMail's output.
    ''' </summary>
    Public Sub CMD_TOP(ByVal Account As CMailAccountManager.CMailAccount, ByVal nMailIndex As Integer, ByVal varMailSizes() As String, ByRef strMailMessage As String)
        SendDataln("TOP", nMailIndex & " " & "1")
        If Responce(strMailMessage, vbCrLf & "." & vbCrLf) = False Then
            InfoErr("TOPコマンドに失敗しました")
            InfoErr(Account.Host & " はメールチェックに向きません")
            Throw New Exception("")
        End If
        Dim strFixedMessage As String
        FixMail(strMailMessage, strFixedMessage)
        strMailMessage = strFixedMessage
    End Sub
    ''' <summary>
    ''' True when the last CHECK queued no messages for auto-delete.
    ''' </summary>
    Public Function IgnoreNothing() As Boolean
        Return m_IgnoreAutoDeleteMailIndices Is Nothing
    End Function
    ''' <summary>
    ''' Writes the header to the cache for message nMailIndex. WriteCache sets bIsNew by reference;
    ''' a new message raises m_NewMailCount, and then the auto-delete rule is applied and AddList is
    ''' raised.
    ''' </summary>
    Public Sub AddMail(ByVal Account As CMailAccountManager.CMailAccount, ByVal nMailIndex As Integer, ByVal varMailSizes() As String, ByVal strMailMessage As String, ByVal dDateTime As Date)
        Dim nMailSize As Integer
        ' The size starts at 0, so a missing or non-numeric LIST size leaves 0 instead of failing.
        Try : nMailSize = 0
            nMailSize = CInt(varMailSizes(nMailIndex))
        Catch
        End Try

        Dim bIsNew As Boolean = False
        WriteCache(Account.SystemID, strMailMessage, nMailIndex, dDateTime, bIsNew, nMailSize)
        Dim strMailID As String = CreateMailID(strMailMessage)
        If bIsNew = True Then
            m_NewMailCount += 1
        End If
        IgnoreAutoMailDelete_IfAdd(strMailMessage, nMailIndex)
        RaiseEvent AddList(strMailMessage, nMailSize, Account, strMailID, bIsNew)
    End Sub
    ''' <summary>
    ''' Acts only when the setting is on and IsIgnoreMailConditional accepts the header. The message
    ''' is then queued when its Received date is at least the configured number of days old. For
    ''' example, with a delay of 7, a mail received 8 days ago gives 8 &gt;= 7 and is queued.
    ''' </summary>
    Public Sub IgnoreAutoMailDelete_IfAdd(ByVal strMailMessage As String, ByVal nMailIndex As Integer)
        Dim strBody As String
        Dim strHeader As String
        Dim dateReceived As Date
        Dim nDays As Integer
        Dim oDate As Object
        If g_AppSettings.Ignore_AutoDeleteMail Then
            Split_To_HeaderAndBody(strMailMessage, strHeader, strBody)
            If IsIgnoreMailConditional(strHeader) Then
                MailHeaderAnalyzer(strHeader, "RECEIVED", "", "", oDate, 0)
                dateReceived = CDate(oDate)
                ' Days counts whole days and drops the remainder, so an age of 6 days 23 hours
                ' counts as 6.
                nDays = Now.Subtract(dateReceived).Days
                If nDays >= g_AppSettings.Ignore_AutoDeleteMail_DelayDays Then
                    AddArray(m_IgnoreAutoDeleteMailIndices, nMailIndex)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' A Nothing array becomes a one-element array; otherwise the array grows by one with ReDim
    ''' Preserve and the value goes in the new last slot. For example, adding 5 to Nothing gives
    ''' {5}, then adding 9 gives {5, 9}.
    ''' </summary>
    Public Sub AddArray(ByRef intArray() As Integer, ByVal intValue As Integer)
        Dim nIndex As Integer
        If intArray Is Nothing Then
            nIndex = 0
            ReDim intArray(0)
        Else
            nIndex = intArray.Length
            ReDim Preserve intArray(nIndex)
        End If
        intArray(nIndex) = intValue
    End Sub
    ''' <summary>
    ''' Connects, reads the greeting, logs in, and reads the count with STAT. It then runs the
    ''' branch for AccessCommand inside a loop that may add one auto-delete pass, and finally sends
    ''' QUIT and closes. Errors throw into the Catch, cancels jump to L1_Cancel, and a mailbox with
    ''' no mail jumps to L0_Disconnect.
    ''' </summary>
    Public Sub MailCheckFromAccount(ByRef Account As CMailAccountManager.CMailAccount)
        Dim bError As Boolean = False
        Dim bFatalError As Boolean = False
        Dim bCancelled As Boolean = False
        Dim strErrorMessage As String

        ' Taken once, so every message cached in this session gets the same date.
        Dim ProcDate As Date = Now
        Try
            Info(New String("-"c, 50))
            Info(Now.ToLongDateString)
            Select Case Me.m_AccessCommand
                Case CPOPSocket.ENUM_ACCESS_COMMAND.CHECK
                    Info("メールチェックを開始します")
                Case CPOPSocket.ENUM_ACCESS_COMMAND.OPEN
                    Info("メールのプレビューを開始します")
                Case CPOPSocket.ENUM_ACCESS_COMMAND.DELETE
                    Info("メールの削除を開始します")
            End Select
            Dim strHD As String = Account.Host & " (port:" & Account.Port & ") "
            Info(strHD & "に接続しています...")
            ' Any earlier connection is closed before a new one is opened on the same socket.
            MySocket1.Close()
            If MySocket1.Connect(Account.Host, Account.Port) = False Then
                ' Marks the failure as fatal so the disconnect step does not send QUIT over a
                ' connection that never opened.
                bFatalError = True
                InfoErr(strHD & "に接続できませんでした")
                InfoErr("事前にインターネットに接続してないか、ホスト名が正しくありません")
                Throw New Exception("")
            End If
            ' Set only while it is still 0, so it keeps the tick count of the first successful
            ' connection.
            If g_MailCheck_StatTime = 0 Then
                g_MailCheck_StatTime = Environment.TickCount
            End If

            Dim strFirstMessage As String
            ' The greeting has to be read before anything is sent, and APOP takes its token from
            ' it.
            Responce(strFirstMessage)
            If m_Cancelled = True Then GoTo L1_Cancel

            CMD_LOGIN(Account, strFirstMessage)
            If m_Cancelled = True Then GoTo L1_Cancel

            Info("メールの件数を確認しています...")
            SendDataln("STAT")
            Dim statmessage As String
            If Responce(statmessage) = False Then
                If m_Cancelled = True Then GoTo L1_Cancel
                InfoErr("STATコマンドに失敗しました")
                Throw New Exception("")
            End If
            If m_Cancelled = True Then GoTo L1_Cancel
            Dim varMailCount() As String = Split(statmessage, " ")
            ' The STAT reply has the form "+OK count size", so field 1 is the count. For example,
            ' "+OK 3 4500" gives 3.
            Dim MailCount As Integer = CInt(varMailCount(1))
            If MailCount <= 0 Then
                Info("メールはありませんでした")
                GoTo L0_Disconnect
            End If

            Dim i As Integer
            Dim varMailList() As String
            Dim varMailSizes() As String
            ' A local copy lets the loop switch to DELETE for the auto-delete pass without
            ' changing AccessCommand.
            Dim nCommand As ENUM_ACCESS_COMMAND = m_AccessCommand
            Do
                Select Case nCommand
                    Case CPOPSocket.ENUM_ACCESS_COMMAND.CHECK
                        ' Cleared at the start of each CHECK, so only messages seen in this
                        ' session can be queued.
                        m_IgnoreAutoDeleteMailIndices = Nothing
                        ' The full scan fetches TOP for every message from 1 to MailCount.
                        If g_DeleteAfterMailCheck Or Account.MailCheckMode = CMailAccountManager.CMailAccount.ENUM_MAILCHECK_MODE.LIST Then
                            CMD_LIST(varMailList, varMailSizes)
                            If m_Cancelled = True Then GoTo L1_Cancel

                            Info("メールヘッダをダウンロードしています...")
                            For i = 1 To MailCount
                                Dim strMailMessage As String
                                CMD_TOP(Account, i, varMailSizes, strMailMessage)
                                If m_Cancelled = True Then GoTo L1_Cancel
                                AddMail(Account, i, varMailSizes, strMailMessage, ProcDate)
                            Next
                        Else
                            ' The UIDL reply pairs each message number with a unique id, so
                            ' messages already cached need no TOP.
                            SendDataln("UIDL")
                            Dim uidlMessage As String
                            If Responce(uidlMessage, vbCrLf & "." & vbCrLf) = False Then
                                If m_Cancelled = True Then GoTo L1_Cancel
                                InfoErr("UIDLコマンドに失敗しました")
                                InfoErr("アカウント " & Account.Name & " の 高速メールチェック を無効にしてください")
                                Throw New Exception("")
                            End If
                            If m_Cancelled = True Then GoTo L1_Cancel

                            CMD_LIST(varMailList, varMailSizes)
                            If m_Cancelled = True Then GoTo L1_Cancel

                            Dim varMailIndices() As String = Split(uidlMessage, vbCrLf)
                            Dim nCacheIndex As Integer
                            Dim strCachedMailID As String
                            Dim strCachedMessage As String
                            ' Starts at 1 to skip the status line. The final "." line splits into
                            ' one field and is skipped by the length check. Split's limit of 2
                            ' keeps any spaces inside the id.
                            For i = 1 To varMailIndices.Length - 1
                                If varMailIndices(i) <> "" Then
                                    nCacheIndex = 0
                                    Dim varUIDL() As String = Split(varMailIndices(i), " ", 2)
                                    If varUIDL.Length = 2 Then
                                        Dim strUIDL As String = varUIDL(1)
                                        ' On a hit, FindCache_UIDL returns the cached header and
                                        ' id, plus an index that is used to look up the LIST size.
                                        ' The message is raised as not new, and m_NewMailCount is
                                        ' left unchanged.
                                        If FindCache_UIDL(Account, strUIDL, nCacheIndex, strCachedMailID, strCachedMessage) Then
                                            IgnoreAutoMailDelete_IfAdd(strCachedMessage, i)
                                            Dim nMailSize As Integer = CInt(varMailSizes(nCacheIndex))
                                            RaiseEvent AddList(strCachedMessage, nMailSize, Account, strCachedMailID, False)
                                        Else
                                            Dim strMailMessage As String
                                            CMD_TOP(Account, i, varMailSizes, strMailMessage)
                                            If m_Cancelled = True Then GoTo L1_Cancel
                                            AddMail(Account, i, varMailSizes, strMailMessage, ProcDate)
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    ' Each requested message is retrieved with RETR straight into
                    ' Temp\<SystemID>_<n>.eml, with its LIST size as the progress maximum. The
                    ' file path is then passed to ShowPreviewWindow.
                    Case CPOPSocket.ENUM_ACCESS_COMMAND.OPEN
                        CMD_LIST(varMailList, varMailSizes)
                        Info("メールをダウンロードしています...")
                        For i = 0 To Preview_MailIndices.Length - 1
                            m_ProgressMax = varMailSizes(Preview_MailIndices(i))
                            SendDataln("RETR", Preview_MailIndices(i))
                            Dim strMailMessage As String
                            Dim strFilePath As String = "Temp\" & Account.SystemID & "_" & Preview_MailIndices(i).ToString & ".eml"
                            If Responce(strMailMessage, vbCrLf & "." & vbCrLf, strFilePath) = False Then
                                If m_Cancelled = True Then GoTo L1_Cancel
                                InfoErr("RETRコマンドに失敗しました")
                                Throw New Exception("")
                            End If
                            If m_Cancelled = True Then GoTo L1_Cancel

                            Dim strContent As String
                            FileRead_HeaderEx(strFilePath, strContent)
                            RaiseEvent ShowPreviewWindow(strFilePath, m_ProgressMax)
                        Next
                        ' Reset so that later progress events carry a maximum of 0.
                        m_ProgressMax = 0
                    Case CPOPSocket.ENUM_ACCESS_COMMAND.DELETE
                        Info("メールを削除しています...")

                        ' Summary mode fetches each header with TOP and appends a block with
                        ' sender, date, subject and account to DeleteYouyakuText. The mail stays
                        ' on the server.
                        If DeleteYouyakuEnable Then
                            For i = 0 To Delete_MailIndices.Length - 1
                                Dim strMailMessage As String
                                CMD_TOP(Account, Delete_MailIndices(i), varMailSizes, strMailMessage)

                                Dim strSubject As String
                                Dim strFrom As String
                                Dim strFrom2 As String
                                Dim dateRecieve As Object
                                MailHeaderAnalyzer(strMailMessage, "SUBJECT", strSubject, "", Nothing, 0)
                                MailHeaderAnalyzer(strMailMessage, "FROM", strFrom, strFrom2, Nothing, 0)
                                MailHeaderAnalyzer(strMailMessage, "RECEIVED", "", "", dateRecieve, 0)

                                DeleteYouyakuText &= "送信者: " & strFrom & " " & strFrom2 & _
                                            vbCrLf & "日付: " & MyFormatDateTime(CDate(dateRecieve), True, True, True) & _
                                            vbCrLf & "件名: " & strSubject & _
                                            vbCrLf & "アカウント: " & Account.Name & _
                                            vbCrLf & vbCrLf

                            Next
                        ElseIf DeleteYouyakuEnable = False Then
                            ' Sends DELE for each listed number and stops at the first rejection.
                            ' After all deletions succeed, the list is passed to
                            ' RenumberCache_Deleted.
                            For i = 0 To Delete_MailIndices.Length - 1
                                SendDataln("DELE", Delete_MailIndices(i))
                                If Responce() = False Then
                                    If m_Cancelled = True Then GoTo L1_Cancel
                                    InfoErr("DELEコマンドに失敗しました")
                                    Throw New Exception("")
                                End If
                                If m_Cancelled = True Then GoTo L1_Cancel
                            Next
                            RenumberCache_Deleted(Account, Delete_MailIndices)
                        End If
                End Select
                ' After a CHECK that queued candidates, those candidates become Delete_MailIndices
                ' and the loop runs once more as DELETE, still obeying DeleteYouyakuEnable. Any
                ' other pass exits, so there are at most two passes.
                If nCommand = CPOPSocket.ENUM_ACCESS_COMMAND.CHECK And Not m_IgnoreAutoDeleteMailIndices Is Nothing Then
                    Delete_MailIndices = m_IgnoreAutoDeleteMailIndices
                    m_IgnoreAutoDeleteMailIndices = Nothing
                    nCommand = CPOPSocket.ENUM_ACCESS_COMMAND.DELETE
                Else
                    Exit Do
                End If
            Loop
        Catch ex As Exception
            ' Every Exception thrown in the session lands here. Cancel jumps leave the Try without
            ' passing through this Catch.
            bError = True
        End Try

' Reached after the Try ends, with or without an error, and directly when the mailbox is empty.
' QUIT is skipped after a fatal connect failure, and a QUIT failure is swallowed.
L0_Disconnect:
        Try
            If bFatalError = False Then
                Info("ログアウトしています...")
                SendDataln("QUIT")
                If Responce() = False Then
                    InfoErr("QUITコマンドに失敗しました")
                    Throw New Exception("")
                End If
            End If
        Catch
        End Try
        GoTo L2_Cleanup
' The cancel path skips QUIT and goes straight to cleanup.
L1_Cancel:
        bCancelled = True
L2_Cleanup:
        Try
            ' Errors while resetting the main form's progress bar are ignored so that cleanup
            ' always continues.
            g_MainForm.ProgressBar1.Value = 0
            g_MainForm.ProgressBar1.Visible = False
        Catch

        End Try
        Info("ホストとの接続を閉じます")
        ' Runs on every path, so the socket is closed whether the session succeeded, failed or was
        ' cancelled.
        MySocket1.Close()

        ' Cancel takes priority over error when the final status is logged.
        If bCancelled = True Then
            Info("処理はユーザーによってキャンセルされました")
        ElseIf bError = False Then
            Info("処理は正常に終了しました")
        Else
            Info("処理は異常終了しました")
            If strErrorMessage <> "" Then
                Info(strErrorMessage)
            End If
        End If
        If bFatalError = True Then Exit Sub
    End Sub
    ''' <summary>
    ''' Closes the socket without sending QUIT.
    ''' </summary>
    Public Sub Destroy()
        MySocket1.Close()
    End Sub

    ''' <summary>
    ''' AddMail only ever increases the count, so a caller wanting a per-session count resets it
    ''' here.
    ''' </summary>
    Public Property NewMailCount() As Integer
        Set(ByVal value As Integer)
            m_NewMailCount = value
        End Set
        Get
            Return m_NewMailCount
        End Get
    End Property
    ''' <summary>
    ''' Must be set before MailCheckFromAccount, which reads it at the start.
    ''' </summary>
    Public Property AccessCommand() As ENUM_ACCESS_COMMAND
        Set(ByVal value As ENUM_ACCESS_COMMAND)
            Me.m_AccessCommand = value
        End Set
        Get
            Return Me.m_AccessCommand
        End Get
    End Property

End Class
