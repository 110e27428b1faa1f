' Builds an outgoing mail from a raw message and then either returns it or delivers it in a plain
' SMTP exchange. Sendmail unfolds the header and turns each run of characters outside codes 31 to
' 126 into an encoded word with ToHeaderEncoding. It adds a To field when the message has none and
' converts the body with ToJISW_Text. Delivery then expects the replies in a fixed order: 220 on
' connect, 250 after HELO, MAIL FROM and RCPT TO, 354 after DATA, and 250 after the message. Recv
' and Send do this work on the one TcpClient, and each logs through Info.
Imports System.Net.Sockets, System.Text

Module modSendMail
    Public Function Sendmail(ByVal strHost As String, ByVal strUserName As String, ByVal strFrom As String, ByVal strTo As String, ByVal strMailMessage As String, Optional ByVal nPort As Integer = 25, Optional ByVal bResultOnly As Boolean = False, Optional ByRef ret_Result As String = "") As SENDMAIL_RESULTS
        Dim bError As Boolean
        Dim strReceive As String
        Dim strComposedMessage As String
        Dim astr(5) As String
        Dim i As Integer
        Dim j As Integer
        Dim nLast As Integer
        Dim strChar As String
        Dim iStream As NetworkStream
        Dim Site1 As New TcpClient()
        Dim cCharCode As Integer
        Dim strTarget As String

        ''''''''''''''''''' Get header & body '''''''''''''''''''''
        Dim s = Split(strMailMessage, vbCrLf & vbCrLf, 2)
        ' Without a blank line between header and body, the message is all header.
        Dim strHeadersJis As String = s(0)
        ' Every line that starts with "." gets one more, so no line ends the DATA phase early and
        ' the server, which takes off the first dot, reads the line as written.
        Dim strBodyJis As String = Mid(Replace(vbCrLf & If(s.Length = 2, s(1), ""), vbCrLf & ".", vbCrLf & ".."), 3)

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ''''''''''''''''' ヘッダ(JIS)を1行に変換 '''''''''''''''''
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        strHeadersJis = Replace(strHeadersJis, vbCrLf & vbTab, " ", 1, -1)
        ' Together with the tab replacement above, this joins each folded continuation onto its
        ' field, so "Subject: a" CRLF " b" becomes "Subject: a b" and every field becomes one
        ' element of the split below.
        strHeadersJis = Replace(strHeadersJis, vbCrLf & " ", " ", 1, -1)

        Dim s1() As String
        Dim s2() As String
        Dim strToHeaderUtf8 As String = ""
        Dim strToHeaderEncoding As String
        Dim bFoundToTag As Boolean = False

        s1 = Split(strHeadersJis, vbCrLf)

        For i = 0 To s1.Length - 1
            ' Splitting at the first colon only keeps values that contain colons, such as times,
            ' whole.
            s2 = Split(s1(i), ":", 2)
            ' A line without a colon has no value and is left out like an empty field.
            strTarget = If(s2.Length = 2, Trim(s2(1)), "")

            If UCase(s2(0)) = "TO" Then
                bFoundToTag = True
            End If

            If strTarget <> "" Then
                Dim strNonAsciiJis As String
                Dim nStartOfNonAscii As Integer = -1

                strToHeaderEncoding = ""
                nLast = strTarget.ToCharArray().Length - 1

                For j = 0 To nLast
                    strChar = strTarget.Chars(j)
                    cCharCode = Asc(strChar)

                    ' Characters with codes 31 to 126 are copied as they are; any other character
                    ' starts or extends a run that is later encoded as one unit.
                    If cCharCode >= 31 And cCharCode <= 126 Then
                        If nStartOfNonAscii <> -1 Then
                            ' A printable character closes the pending run, which becomes one
                            ' encoded word with the printable character after it, so "Re: XY ok"
                            ' with X and Y non-ASCII gives "Re: =?ISO-2022-JP?B?...?= ok".
                            strNonAsciiJis = strTarget.Substring(nStartOfNonAscii, j - nStartOfNonAscii)

                            strToHeaderEncoding &= ToHeaderEncoding(strNonAsciiJis)

                            strToHeaderEncoding &= strChar
                            nStartOfNonAscii = -1
                        Else
                            strToHeaderEncoding &= strChar
                        End If
                    Else
                        If nStartOfNonAscii = -1 Then nStartOfNonAscii = j
                        ' A run that reaches the end of the value has no printable character to
                        ' close it, so it is encoded here.
                        If j = nLast Then strToHeaderEncoding &= ToHeaderEncoding(strTarget.Substring(nStartOfNonAscii, j - nStartOfNonAscii + 1))
                    End If
                Next
                ' Each kept field is rebuilt as name, colon, one space and the encoded value,
                ' ending in CRLF; fields with an empty value never get here.
                strToHeaderUtf8 = strToHeaderUtf8 & s2(0) & ": " & strToHeaderEncoding & vbCrLf
            End If
        Next
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        strToHeaderUtf8 = TrimCrLf(strToHeaderUtf8)

        ' The To field comes from strTo only when the message had none, compared without regard to
        ' case; RCPT TO always uses strTo.
        If Not bFoundToTag Then
            strToHeaderUtf8 &= (vbCrLf & "To: " & strTo)
        End If

        strComposedMessage = strToHeaderUtf8 & vbCrLf & vbCrLf & ToJISW_Text(strBodyJis)
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        ret_Result = strComposedMessage
        ' ret_Result holds the composed message in both modes; with bResultOnly nothing is
        ' connected and SUCCESS is returned at once.
        If bResultOnly Then Site1.Close() : Return SENDMAIL_RESULTS.SUCCESS


        Try
            ' bError stays True unless the reply after the message is 250, so a wrong greeting or
            ' any refused step gives FAILED_SENDMAIL, while exceptions from connecting or the
            ' stream give FAILED_CONNECT.
            bError = True
            Site1.Connect(strHost, nPort)
            iStream = Site1.GetStream()

            ' 「HELO」コマンドを送信してください、マシンネームなので適当でもOK。
            If Recv(Site1, strReceive, 220) Then
                Send(Site1, CommandLine("HELO", strUserName))

                If Recv(Site1, strReceive, 250) Then
                    Send(Site1, CommandLine("MAIL FROM:", strFrom))

                    If Recv(Site1, strReceive, 250) Then
                        Send(Site1, CommandLine("RCPT TO:", strTo))

                        If Recv(Site1, strReceive, 250) Then
                            Send(Site1, "DATA")

                            If Recv(Site1, strReceive, 354) Then
                                ' Send appends CRLF, so the message ends with CRLF "." CRLF, the
                                ' terminator the 354 reply asks for.
                                Send(Site1, strComposedMessage & vbCrLf & ".")

                                If Recv(Site1, strReceive, 250) Then bError = False
                            End If
                        End If
                    End If
                End If
                ' QUIT is sent whenever the greeting was 220, even after a later step failed; the
                ' 221 reply does not change the result.
                Send(Site1, "QUIT")
                Recv(Site1, strReceive, 221)
            End If

            Site1.Close()

            If bError Then Return SENDMAIL_RESULTS.FAILED_SENDMAIL
        Catch
            Site1.Close()
            Return SENDMAIL_RESULTS.FAILED_CONNECT
        End Try

        Return SENDMAIL_RESULTS.SUCCESS
    End Function

    ''' <summary>
    ''' Returns True only when the first three characters of the full reply equal nNumber; a closed
    ''' connection, a reply shorter than three characters or a stream error gives False.
    ''' </summary>
    Private Function Recv(ByVal tcp As TcpClient, ByRef ret_Responce As String, ByVal nNumber As Integer) As Boolean
        Dim iStream As NetworkStream

        Try
            iStream = tcp.GetStream()
            Dim b(tcp.ReceiveBufferSize - 1) As Byte
            Dim nRead As Integer = 0
            Dim lines() As String
            ret_Responce = ""
            ' Reads until the reply's last line ("250 OK", not "250-...") has come whole, however
            ' many lines and segments it takes.
            Do
                Dim nLength As Integer = iStream.Read(b, nRead, b.Length - nRead)
                If nLength = 0 Then Exit Do
                nRead += nLength
                ret_Responce = System.Text.Encoding.UTF8.GetString(b, 0, nRead)
                ' A complete reply ends in CRLF, so the last element is empty and lines.Length - 2
                ' is the final line: "250-a" CRLF "250 OK" CRLF gives "250 OK", whose fourth
                ' character is a space.
                lines = Split(ret_Responce, vbCrLf)
            Loop Until ret_Responce.EndsWith(vbCrLf) AndAlso Mid(lines(lines.Length - 2), 4, 1) <> "-"

            Info(" > " & ret_Responce.Substring(0, ret_Responce.Length - 2).Replace(vbCrLf, vbCrLf & " > "))

            Recv = (ret_Responce.Substring(0, 3) = CStr(nNumber)) 'TRUE OR FALSE
        Catch
            Recv = False 'エラー
        End Try
    End Function

    Private Function CommandLine(ByVal strCommand As String, ByVal strParam As String) As String
        CommandLine = strCommand & " " & strParam
    End Function

    ''' <summary>
    ''' Writes the line plus CRLF as ASCII bytes and logs it without the CRLF; an exception gives
    ''' False.
    ''' </summary>
    Private Function Send(ByVal tcp As TcpClient, ByVal strMessage As String) As Boolean
        Dim iStream As System.Net.Sockets.NetworkStream
        Dim b() As Byte

        Try
            iStream = tcp.GetStream()
            b = System.Text.Encoding.ASCII.GetBytes(strMessage & vbCrLf)
            iStream.Write(b, 0, b.Length)

            Info(strMessage)

            Send = True
        Catch
            Send = False
        End Try
    End Function

End Module
