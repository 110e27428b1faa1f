' Gathers text helpers: Win32 date, time and ellipsis formatting, ISO-2022-JP conversion for mail
' headers and bodies, Base64, and small trims. ToHeaderEncoding builds encoded words from
' ToJISW_Bytes and toBase64. from_ISO2022JP_BASE64_JIS undoes them by finding each word with
' Braket and decoding it through fromBase64 and toJIS.
Imports System.Text
Imports System.Runtime.InteropServices

Module modString

    Private Declare Unicode Function GetDateFormat Lib "kernel32" Alias "GetDateFormatW" _
            (ByVal Locale As Integer, _
            ByVal dwFlags As Integer, _
            ByRef lpDate As SYSTEMTIME, _
            <MarshalAs(UnmanagedType.LPWStr)> ByVal lpFormat As String, _
            ByVal lpDateStr As StringBuilder, _
            ByVal cchDate As Integer) As Integer

    Private Declare Unicode Function GetTimeFormat Lib "kernel32" Alias "GetTimeFormatW" _
            (ByVal Locale As Integer, _
            ByVal dwFlags As Integer, _
            ByRef lpTime As SYSTEMTIME, _
            <MarshalAs(UnmanagedType.LPWStr)> ByVal lpFormat As String, _
            ByVal lpTimeStr As StringBuilder, _
            ByVal cchTime As Integer) As Integer

    Private Structure SYSTEMTIME
        Dim wYear As Short
        Dim wMonth As Short
        Dim wDayOfWeek As Short
        Dim wDay As Short
        Dim wHour As Short
        Dim wMinute As Short
        Dim wSecond As Short
        Dim wMilliseconds As Short
    End Structure


    Private Declare Unicode Function DrawTextBuffer Lib "user32" Alias "DrawTextW" _
            (ByVal hDC As IntPtr, ByVal lpStr As StringBuilder, ByVal nCount As Integer, _
            ByRef lpRect As TEXT_RECT, ByVal wFormat As Integer) As Integer

    Private Structure TEXT_RECT
        Dim Left, Top, Right, Bottom As Integer
    End Structure

    Private Const DT_SINGLELINE As Integer = &H20
    Private Const DT_NOPREFIX As Integer = &H800
    Private Const DT_END_ELLIPSIS As Integer = &H8000
    Private Const DT_MODIFYSTRING As Integer = &H10000

    ''' <summary>
    ''' 幅 nWidth に収まらない文字列を末尾 "..." で切り詰める（末尾に NUL が残ることがある）
    ''' </summary>
    Public Function GetEndEllipsisText(ByVal hDC As IntPtr, ByVal strText As String, ByVal nWidth As Integer) As String
        ' The four NUL characters give DrawText room to write the ellipsis into the buffer under
        ' DT_MODIFYSTRING.
        Dim sb As New StringBuilder(strText & New String(vbNullChar, 4))
        Dim r As TEXT_RECT
        r.Right = nWidth
        r.Bottom = 100
        ' A count of -1 tells DrawText the text is NUL-terminated; the 100-pixel height only has
        ' to hold one line.
        DrawTextBuffer(hDC, sb, -1, r, DT_SINGLELINE Or DT_NOPREFIX Or DT_END_ELLIPSIS Or DT_MODIFYSTRING)
        Return sb.ToString()
    End Function

    Private Const LOCALE_USER_DEFAULT As Integer = &H400
    Private Const DATE_SHORTDATE As Integer = &H1       '/* use short date picture */
    Private Const DATE_LONGDATE As Integer = &H2        '/* use long date picture */


    ''' <summary>
    ''' Formats with the user's default locale; bLong picks the long or short date picture, and
    ''' bDate and bTime choose which parts appear.
    ''' </summary>
    Public Function MyFormatDateTime(ByVal d As DateTime, ByVal bLong As Boolean, Optional ByVal bDate As Boolean = True, Optional ByVal bTime As Boolean = True) As String
        Dim ts As SYSTEMTIME
        ts.wYear = d.Year
        ts.wMonth = d.Month
        ts.wDay = d.Day
        ts.wHour = d.Hour
        ts.wMinute = d.Minute
        ts.wSecond = d.Second
        ts.wMilliseconds = d.Millisecond

        Dim strFormat As String
        Dim bufstr As StringBuilder
        Dim ret As Integer, fmt As Integer
        Dim dwFlags As Integer


        If bLong Then
            fmt = DATE_LONGDATE
        Else
            fmt = DATE_SHORTDATE
        End If

        Dim sDate As String

        If bDate Then
            strFormat = Nothing

            'get the required buffer size
            bufstr = New StringBuilder(254)
            dwFlags = 0

            ' The size argument is dwFlags, which is 0, so this call only returns the needed
            ' length including the terminating NUL. The second call fills a buffer of that length,
            ' and Mid keeps ret - 1 characters, so a 10-character date gives ret 11 and keeps 10.
            ret = GetDateFormat(LOCALE_USER_DEFAULT, fmt, ts, strFormat, bufstr, dwFlags)

            'now use the required buffer size
            bufstr = New StringBuilder(ret)
            ret = GetDateFormat(LOCALE_USER_DEFAULT, fmt, ts, strFormat, bufstr, ret)
            sDate = Mid$(bufstr.ToString(), 1, ret - 1)

        End If

        Dim sTime As String

        If bTime Then
            'now get the time in the correct buffer this time
            dwFlags = 0
            strFormat = Nothing

            'get the required buffer size
            bufstr = New StringBuilder(254)
            ' This uses the same two-step sizing as the date, with dwFlags 0 serving both as the
            ' flags and as the zero size of the first call.
            ret = GetTimeFormat(LOCALE_USER_DEFAULT, dwFlags, ts, strFormat, bufstr, dwFlags)
            bufstr = New StringBuilder(ret)
            ret = GetTimeFormat(LOCALE_USER_DEFAULT, dwFlags, ts, strFormat, bufstr, ret)
            sTime = Mid$(bufstr.ToString(), 1, ret - 1)

            ' The separating space is added only when a date part was produced.
            If sDate <> "" Then
                sTime = " " + sTime
            End If
        End If


        MyFormatDateTime = sDate & sTime
    End Function


    ''' <summary>
    ''' =?ISO-2022-JP?B?～?= の部分をデコード
    ''' </summary>
    Public Function from_ISO2022JP_BASE64_JIS(ByVal strParam As String) As String
        ' Each pass decodes the first "=?ISO-2022-JP?B?...?=" word, matched without regard to
        ' case, and puts the result between the text before and after it, until no complete word
        ' is left.
        Dim s() As String
        Dim ss As String = strParam

        While Braket(ss, "=?ISO-2022-JP?B?", "?=", s, CompareMethod.Text)
            ' fromBase64 reads the Base64 bytes as UTF-8, then toJIS turns them back into bytes
            ' and reads them with the JIS encoding; if that fails, the word is replaced by an
            ' empty string.
            toJIS(fromBase64(s(1)), ss)
            ss = s(0) & ss & s(2)
        End While

        from_ISO2022JP_BASE64_JIS = ss
    End Function

    ''' <summary>
    ''' BASE64
    ''' </summary>
    Public Function toBase64(ByRef bytData() As Byte) As String
        toBase64 = Convert.ToBase64String(bytData)
    End Function

    Public Function fromBase64(ByVal strData As String) As String
        fromBase64 = Text.Encoding.UTF8.GetString(Convert.FromBase64String(strData))
    End Function

    Public Function fromBase64_Binary(ByVal strData As String) As Byte()
        fromBase64_Binary = Convert.FromBase64String(strData)
    End Function


    ''' <summary>
    ''' ret_data is cleared first, so empty input or a failed conversion returns False with an empty
    ''' string.
    ''' </summary>
    Public Function toJIS(ByVal s1 As String, ByRef ret_data As String) As Boolean
        ret_data = ""

        If s1 = "" Then Return False

        Dim bytData() As Byte
        Try
            bytData = Encoding.UTF8.GetBytes(s1) 'URLモードは面倒なので、無しに。
            ret_data = Encoding.GetEncoding(CFile.ENUM_ENCODING_NAME.ISO2022JP_JIS).GetString(bytData)
        Catch
            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Unlike the String overload, this one leaves ret_data as it was when it returns False.
    ''' </summary>
    Public Function toJIS(ByVal s1 As String, ByRef ret_data() As Byte) As Boolean
        If s1 = "" Then Return False

        Try
            ret_data = Encoding.GetEncoding(CFile.ENUM_ENCODING_NAME.ISO2022JP_JIS).GetBytes(s1) 'URLモードは面倒なので、無しに。
        Catch
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' The JIS-encoded bytes are turned back into a String through UTF-8, so the result carries the
    ''' encoded bytes as characters.
    ''' </summary>
    Public Function ToJISW_Text(ByVal strText As String) As String
        ToJISW_Text = Encoding.UTF8.GetString(Encoding.GetEncoding(CFile.ENUM_ENCODING_NAME.ISO2022JP_JIS).GetBytes(strText))
    End Function

    Public Function ToJISW_Bytes(ByVal strText As String) As Byte()
        ToJISW_Bytes = Encoding.GetEncoding(CFile.ENUM_ENCODING_NAME.ISO2022JP_JIS).GetBytes(strText)
    End Function

    ''' <summary>
    ''' The whole argument becomes one encoded word, however long it is.
    ''' </summary>
    Public Function ToHeaderEncoding(ByVal strPlain As String) As String
        ToHeaderEncoding = "=?ISO-2022-JP?B?" & toBase64(ToJISW_Bytes(strPlain)) & "?="

    End Function


    ''' <summary>
    ''' region between s2 and s3
    ''' </summary>
    ''' <param name="s1">Original  </param>
    ''' <param name="s2">Start left of wrapped with braket</param>
    ''' <param name="s3">End Right of wrapped with braket</param>
    ''' <param name="ret_var">s2,s3の間に挟まれた文字列を返します</param>
    ''' <param name="nCompare">vbBinaryCompare/vbTextCompare(一部LenBのみ)</param>
    ''' <returns>is wrapped with braket, return True</returns>
    Public Function Braket(ByVal s1 As String, ByVal s2 As String, ByVal s3 As String, ByRef ret_var() As String, Optional ByVal nCompare As CompareMethod = CompareMethod.Text) As Boolean
        ' Splits at the first s2 and then at the first s3 after it, giving before, between and
        ' after: Braket("a[b]c", "[", "]", r) gives {"a", "b", "c"}. A missing s2 throws on ss1(1)
        ' and a missing s3 fails the check; both give False and leave ret_var unchanged.
        Dim ss1() As String
        Dim ss2() As String

        Try
            ss1 = Split(s1, s2, 2, nCompare)
            ss2 = Split(ss1(1), s3, 2, nCompare)
            If UBound(ss1) = 1 And UBound(ss2) = 1 Then
                ReDim ret_var(2)
                ret_var(0) = ss1(0)
                ret_var(1) = ss2(0)
                ret_var(2) = ss2(1)
            Else
                Return False
            End If
        Catch
            Return False
        End Try

        Return True
    End Function


    ''' <summary>
    ''' Sizes of 1024 or more round down to whole kilobytes, any size from 1 to 1023 counts as 1,
    ''' and zero or less gives 0: 2047 gives 1 and 2048 gives 2.
    ''' </summary>
    Public Function toKB(ByVal nBytes As Integer) As Integer
        If nBytes <= 0 Then Return 0

        Dim nKB As Integer
        If nBytes > 1023 Then
            nKB = Fix(nBytes / 1024)
        Else
            nKB = 1
        End If
        Return nKB
    End Function


    ''' <summary>
    ''' The fold break is removed together with its tab or space, so "a" CRLF " b" becomes "ab".
    ''' </summary>
    Public Function TabTrim(ByVal s As String) As String
        s = Replace(s, vbCrLf & vbTab, "", 1, -1)
        TabTrim = Replace(s, vbCrLf & " ", "", 1, -1)
    End Function


    ''' <summary>
    ''' Only whole CRLF pairs are stripped from each end; a lone CR or LF stays.
    ''' </summary>
    Public Function TrimCrLf(ByVal s As String) As String
        If s Is Nothing Then Return ""
        If s = "" Then Return ""

        While s <> ""
            If Left(s, 2) = vbCrLf Then
                s = s.Substring(2)
            Else
                Exit While
            End If
        End While

        While s <> ""
            If Right(s, 2) = vbCrLf Then
                s = s.Substring(0, s.Length - 2)
            Else
                Exit While
            End If
        End While

        Return s
    End Function


    ''' <summary>
    ''' A count of zero or less gives an empty string.
    ''' </summary>
    Public Function RepeatString(ByVal s As String, ByVal count As Integer) As String
        Dim s2 As String = ""
        For i As Integer = 1 To count
            s2 &= s
        Next
        RepeatString = s2
    End Function


    ''' <summary>
    ''' Trims whitespace, removes one leading s2 and one trailing s3, and trims again in between:
    ''' TrimSE(" &lt;a&gt; ", "&lt;", "&gt;") gives "a".
    ''' </summary>
    Public Function TrimSE(ByVal s As String, ByVal s2 As String, ByVal s3 As String) As String
        s = s.Trim
        If Left(s, s2.Length) = s2 Then s = s.Substring(s2.Length)
        s = s.Trim
        If Right(s, s3.Length) = s3 Then s = s.Substring(0, s.Length - s3.Length)
        Return s
    End Function


End Module
