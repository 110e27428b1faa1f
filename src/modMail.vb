''' <summary>
''' Parses raw mail text held in CRLF-delimited strings or files: it splits header from body,
''' unfolds header lines and pulls out named fields, converts header dates, and builds a mail ID
''' from the Date and X-UIDL values. MailHeaderAnalyzer is the shared parser.
''' IsIgnoreMailConditional uses it to match From and Subject against the global ignore conditions.
''' ReadMailFile_WriteAttachmentFiles uses it first to find the multipart boundary and then, for
''' each part, to read Content-Transfer-Encoding and Content-Type. That reader walks the file line
''' by line through a three-state loop, appending text parts to the body and streaming every other
''' part into its own file under Temp, named after the mail file. The module has no fields; apart
''' from the global condition manager and the files it reads and writes, every routine works only on
''' its arguments.
''' </summary>
Module modMail

    ''' <summary>条件にマッチするとき、除外されるべきかを検査する</summary>
    ''' <param name="strMailHeader">メールヘッダー</param>
    ''' <returns>マッチする</returns>
    Public Function IsIgnoreMailConditional(ByVal strMailHeader As String) As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim FieldName As String
        Dim HeaderValue As String
        Dim FilterValue As String
        Dim TargetFieldStr As String

        ' Without a condition manager or a group list, no mail is ignored.
        If Always2.g_IgnoreMailConditionalManager Is Nothing Then Return False
        If Always2.g_IgnoreMailConditionalManager.Items Is Nothing Then Return False

        With Always2.g_IgnoreMailConditionalManager

            For i = 0 To .Items.Length - 1
                ' A group whose condition list is Nothing is skipped, and the scan goes on to the
                ' next group.
                If .Items(i).Items Is Nothing Then
                    '何もしない
                Else
                    ' Groups and conditions are scanned in order, and the first condition that
                    ' matches returns True, so a single hit anywhere is enough to ignore the mail.
                    For j = 0 To .Items(i).Items.Length - 1
                        ' Condition names are upper-cased before comparison, so "From" and "from"
                        ' both select the FROM header; names other than FROM and SUBJECT are
                        ' passed over.
                        FieldName = UCase(.Items(i).Items(j).Name)

                        '>>>メールヘッダーのプロパティ名が有効な値に
                        If FieldName = "FROM" OrElse _
                           FieldName = "SUBJECT" Then
                            '>>>ヘッダーを変数に格納
                            HeaderValue = ""
                            ' Both outputs are reset for each condition because MailHeaderAnalyzer
                            ' writes them only when it finds the field; otherwise the previous
                            ' condition's values would be matched again.
                            TargetFieldStr = ""
                            ' For FROM, ret_str1 gets the address and ret_str2 the decoded display
                            ' name or Nothing; for SUBJECT only ret_str1 is set. After joining
                            ' them with a space, a non-empty filter with CR/LF trimmed is tested
                            ' by InStr in text mode, which is a case-insensitive substring test:
                            ' the filter "sale" matches the subject "Big SALE".
                            modMail.MailHeaderAnalyzer(strMailHeader:=  strMailHeader,
                                                       strPropertyName:=.Items(i).Items(j).Name,
                                                       ret_str1:=      HeaderValue,
                                                       ret_str2:=      TargetFieldStr)
                            '>>>文字列型の場合
                            HeaderValue = HeaderValue & " " & TargetFieldStr


                            '>>>条件が両方とも存在する
                            If Not HeaderValue Is Nothing And _
                               Not HeaderValue = "" And _
                               Not .Items(i).Items(j).Value Is Nothing And _
                               Not .Items(i).Items(j).Value = "" Then

                                '>>>改行をトリミングする
                                FilterValue = modString.TrimCrLf(.Items(i).Items(j).Value)
                                '>>>文字列を部分一致させる
                                If InStr(HeaderValue, FilterValue, CompareMethod.Text) > 0 Then
                                    '>>>一致した
                                    Return True
                                End If
                            End If
                        End If
                    Next
                End If
            Next
            '>>>一致しない
            Return False
        End With
    End Function

    ''' <summary>メールデータをヘッダーと本文に分割する</summary>
    ''' <param name="strMailMessage">メールデータ</param>
    ''' <param name="ret_MailMessage">メールデータ</param>
    Public Function FixMail(ByVal strMailMessage As String, ByRef ret_MailMessage As String) As Boolean
        '>>>メールデータをヘッダーと本文に分割する
        Dim fix_MailHeader As String
        Dim fix_MailBody As String
        ' The three-argument overload does the work. When it returns False, the parts may be empty
        ' or only the header may be set, yet they are joined anyway, so ret_MailMessage means
        ' something only when the result is True.
        FixMail = FixMail(strMailMessage, fix_MailHeader, fix_MailBody)
        ' Header and body are rejoined with the single blank line that the split consumed.
        ret_MailMessage = fix_MailHeader & vbCrLf & vbCrLf & fix_MailBody
    End Function

    ''' <summary>メールデータをヘッダーと本文に分割する</summary>
    ''' <param name="strMailMessage">メールデータ</param>
    ''' <param name="ret_MailHeader">メールヘッダー</param>
    ''' <param name="ret_MailBody">メール本文</param>
    ''' <returns>成否</returns>
    Public Function FixMail(ByVal strMailMessage As String, ByRef ret_MailHeader As String, ByRef ret_MailBody As String) As Boolean

        '>>>空文字列
        If strMailMessage = "" Then Return False
        ' Any exception returns False. One example is a message with no blank line, where ary(1)
        ' does not exist after the header split; ret_MailHeader may already be set by then.
        Try
            ' A limit of 2 splits at the first CRLF only, so the first line can be tested on its
            ' own; text without any CRLF is rejected.
            Dim ary() As String = Split(strMailMessage, vbCrLf, 2)
            '>>>ヘッダーと本文に分割できない場合
            If ary.Length <> 2 Then Return False

            Dim strMailAll As String
            ' A first line starting with "+OK" (a POP3 status line) is dropped and only the rest
            ' is cut into lines; otherwise the whole message is cut into lines.
            If Mid(Trim(ary(0)), 1, 3) = "+OK" Then
                ary = Split(ary(1), vbCrLf, -1)
            Else
                ary = Split(strMailMessage, vbCrLf, -1)
            End If
            ' The last element is removed. For text ending in CRLF, that element is the empty
            ' string after it: "A" CRLF "B" CRLF gives A, B, "" and keeps A, B. For text without a
            ' final CRLF, it is the real last line.
            ReDim Preserve ary(ary.Length - 2)
            '>>>行を結合する
            strMailAll = String.Join(vbCrLf, ary)

            '>>>ヘッダーと本文に分割
            Dim strHead As String
            Dim strBody As String
            ' Limit 2 splits at the first blank line only, so blank lines inside the body stay in
            ' the body.
            ary = Split(strMailAll, vbCrLf & vbCrLf, 2)
            strHead = ary(0)
            ret_MailHeader = strHead
            strBody = ary(1)

            '>>>ヘッダー
            '>>>改行と半角空白を削除
            strHead = strHead.Replace(vbCrLf & " ", "")
            '>>>改行とタブを削除
            strHead = strHead.Replace(vbCrLf & vbTab, "")
            '>>>タブを削除
            strHead = strHead.Replace(vbTab, "")

            '>>>本文
            ret_MailBody = strBody

        Catch
            '>>>エラー
            Return False
        End Try

        Return True
    End Function

#Region "MailHeaderAnalyzer()"

    ''' <summary>メールヘッダーから指定されたプロパティの値を取得する</summary>
    ''' <param name="strMailHeader">メールヘッダー</param>
    ''' <param name="strPropertyName">検索するプロパティ名</param>
    ''' <param name="ret_str1">文字列型の戻り値</param>
    ''' <param name="ret_str2">文字列型の第２戻り値</param>
    ''' <param name="ret_obj1">オブジェクト型の戻り値</param>
    ''' <param name="ret_int1">整数型の戻り値</param>
    ''' <returns>見つかったとき真を返します</returns>
    Public Function MailHeaderAnalyzer(ByVal strMailHeader As String, _
                                       ByVal strPropertyName As String, _
                       Optional ByRef ret_str1 As String = "", _
                       Optional ByRef ret_str2 As String = "", _
                       Optional ByRef ret_obj1 As Object = Nothing, _
                       Optional ByRef ret_int1 As Integer = 0 _
                       ) As Boolean


        Dim ary() As String
        Dim n As Integer
        Dim strHead As String
        Dim strProperty As String
        Dim strValue As String
        Dim ary2() As String
        Dim ary3() As String
        Dim ary_param() As String
        Dim blnIsAttachment As Boolean
        Dim blnIsReceived As Boolean
        Dim blnIsFoundValue As Boolean

        Dim ISO2022JP As String
        Dim line As String
        ' Labels indexed by priority number 1 to 5; index 0 is a single space, returned when the
        ' priority is absent or not recognised.
        Dim ary_priority(5) As String
        Dim sbp_line As String


        '>>>Priorityの値比較用
        '<0:該当なし>
        ary_priority(0) = " "
        '<1:高い>
        ary_priority(1) = "重要"
        '<2:高い>
        ary_priority(2) = "高い"
        '<3:標準>
        ary_priority(3) = "通常"
        '<4:低い>
        ary_priority(4) = "低い"
        '<5:低い>
        ary_priority(5) = "最低"

        '>>>プロパティ名を比較するため、すべて大文字にする
        strPropertyName = UCase(strPropertyName)

        ' ATTACHMENT is not a header name. It switches the loop to look for the boundary parameter
        ' of Content-Type and return it in ret_str1.
        If strPropertyName = "ATTACHMENT" Then
            '>>>添付ファイル情報の場合
            blnIsAttachment = True
        End If

        ' PRIORITY is looked up as the X-Priority header. ret_str1 starts as the blank label, so
        ' callers get that label when no such header exists.
        If strPropertyName = "PRIORITY" Then
            '>>>優先度を検索に指定された場合
            strPropertyName = "X-PRIORITY"
            ret_str1 = ary_priority(0)

        End If

        '>>>行毎に分割する
        ary = Split(strMailHeader, vbCrLf)

        ' First pass over continuation lines. A line starting with a space is trimmed and given
        ' one leading space; a line starting with a tab has all its tabs turned into spaces.
        ' Either way, every folded line then begins with a space.
        For n = 0 To ary.Length - 1
            '>>>空行を除外する
            If ary(n) <> "" Then
                '>>>行頭の一文字を調べる
                strHead = Mid(ary(n), 1, 1)
                Select Case strHead
                    Case " "
                        '>>>半角空白
                        ary(n) = " " & Trim(ary(n))

                    Case vbTab
                        '>>>タブ
                        ary(n) = Replace(ary(n), vbTab, " ")

                    Case Else
                        '>>>それ以外なら放置する

                End Select
            End If
        Next

        '>>>ヘッダーを行毎に分割する前に一文字目が半角空白なら上の行と結合しておく
        strMailHeader = Join(ary, vbCrLf)
        ' Removing CRLF plus space joins each folded line onto the previous one with no separator:
        ' "Subject: abc" followed by a tab-indented "def" becomes "Subject: abcdef".
        strMailHeader = Replace(strMailHeader, vbCrLf & " ", "")

        '>>>行毎に分割する
        ary = Split(strMailHeader, vbCrLf)
        '>>>行毎に取得する
        For Each line In ary

            '>>>プロパティ名:値の形式で分割する
            ary2 = Split(line, ":", 2)

            '>>>0:プロパティ名
            '>>>1:値
            If ary2.Length = 2 Then

                '>>>プロパティ名
                strProperty = UCase(ary2(0))
                '>>>空白を削除
                strValue = Trim(ary2(1))

                ' Only lines containing a colon reach here. The name is upper-cased but not
                ' trimmed, so "Subject :" with a space before the colon never matches.
                If blnIsAttachment Then
                    '>>>添付ファイル用の処理を行う
                    If strProperty = "CONTENT-TYPE" Then
                        '>>>セミコロンで分割
                        ary_param = Split(strValue, ";")
                        ' Parameters are split on ";", and the first one named BOUNDARY (any case,
                        ' surrounding spaces ignored) with a non-empty value ends the search. For
                        ' example, Content-Type: multipart/mixed; boundary="xyz" returns xyz
                        ' without quotes, and the function returns True.
                        For Each sbp_line In ary_param
                            If sbp_line <> "" Then
                                '>>>イコールで分割
                                ary3 = Split(sbp_line, "=", 2)

                                If ary3.Length = 2 Then
                                    If UCase(Trim(ary3(0))) = "BOUNDARY" Then
                                        '>>>添付ファイルの.boundery値を取得
                                        ary3(1) = Trim(ary3(1))
                                        If Not ary3(1) = "" Then
                                            If Mid(ary3(1), 1, 1) = Chr(34) Then
                                                '>>>「"」で囲まれている
                                                ary3(1) = Mid(ary3(1), 2, ary3(1).Length - 2)
                                            End If
                                            '>>>取得した
                                            ret_str1 = ary3(1)
                                            Return True
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If

                Else
                    '>>>指定されたプロパティを処理する
                    If strProperty = strPropertyName Then
                        ' An exception while handling one header line is swallowed and the scan
                        ' moves to the next line, keeping any outputs already written.
                        Try

                            ' Only FROM, TO, SUBJECT, CONTENT-TYPE and CONTENT-TRANSFER-ENCODING
                            ' set the returned flag and stop at their first line. The other cases
                            ' write their outputs and keep scanning, so the result is False for
                            ' them even when a value was written.
                            Select Case strProperty
                                Case "RECEIVED"

                                    '>>>受信日時を取得する
                                    If strValue <> "" Then


                                        ' Only the first Received line is used. Its date is taken
                                        ' from the text after its last ";", for example "by mx;
                                        ' Fri, 12 May 2006 08:24:40 +0900".
                                        If blnIsReceived = False Then
                                            blnIsReceived = True

                                            '>>>セミコロンで分割して、日付から後の値のみを取得する
                                            ary3 = Split(strValue, ";")
                                            ret_obj1 = ConvDateFromRFC1123_1(Trim(ary3(ary3.Length - 1)))
                                        End If
                                        Continue For
                                    End If

                                ' Every non-empty Date line overwrites ret_obj1, so the last one
                                ' in the header wins.
                                Case "DATE"
                                    If strValue <> "" Then
                                        '>>>日付を返す
                                        ret_obj1 = ConvDateFromRFC1123_1(Trim(strValue))
                                        Continue For
                                    End If

                                Case "FROM", "TO"
                                    '>>>差出人と名前を分ける（FROM/TO）
                                    ret_str2 = strValue
                                    ' When Braket reports a quoted part, the name text is rebuilt
                                    ' from the three pieces it returns before decoding.
                                    If Braket(ret_str2, Chr(34), Chr(34), ary3, CompareMethod.Text) Then
                                        ret_str2 = ary3(0) & ary3(1) & ary3(2)
                                    End If

                                    ' If decoding leaves the text unchanged, ret_str2 becomes
                                    ' Nothing. A display name is therefore returned only when the
                                    ' decoder changed it; otherwise the decoded form is kept.
                                    ISO2022JP = from_ISO2022JP_BASE64_JIS(ret_str2)
                                    If ret_str2 = ISO2022JP Then
                                        ret_str2 = Nothing
                                    Else
                                        ret_str2 = ISO2022JP
                                    End If
                                    '>>>差出人のアドレスを返す
                                    If Braket(strValue, "<", ">", ary3, CompareMethod.Text) Then
                                        ' The address is the text inside angle brackets when
                                        ' Braket finds them; otherwise it is the whole value.
                                        ret_str1 = ary3(1)
                                    Else
                                        ret_str1 = strValue
                                    End If

                                    ' The address, first with its brackets and then bare, is cut
                                    ' out of the decoded name, so ret_str2 keeps only the name
                                    ' part.
                                    If Not ret_str2 = "" Then
                                        ret_str2 = Replace(ret_str2, "<" & ret_str1 & ">", "")
                                        ret_str2 = Replace(ret_str2, ret_str1, "")
                                    End If

                                    ret_str1 = Trim(ret_str1)

                                    blnIsFoundValue = True
                                    ' Exit For ends the header scan, so only the first matching
                                    ' From or To line is read.
                                    Exit For

                                Case "SUBJECT"
                                    ' The subject is returned decoded; an exception inside the
                                    ' decoder would be caught below and leave the flag False.
                                    ret_str1 = from_ISO2022JP_BASE64_JIS(strValue)
                                    blnIsFoundValue = True
                                    Exit For

                                Case "X-MAILER"
                                    ' X-Mailer keeps scanning, so the last X-Mailer line wins, and
                                    ' the result is not flagged.
                                    ret_str1 = from_ISO2022JP_BASE64_JIS(strValue)

                                    Continue For

                                Case "CONTENT-TYPE"
                                    ret_str1 = strValue
                                    blnIsFoundValue = True
                                    Exit For

                                Case "CONTENT-TRANSFER-ENCODING"
                                    ret_str1 = strValue
                                    blnIsFoundValue = True
                                    Exit For

                                Case "X-PRIORITY"
                                    '>>>優先度
                                    strValue = UCase(Trim(strValue))
                                    ' The value is compared whole after upper-casing. "3 (Normal)"
                                    ' therefore falls to Case Else: ret_str1 becomes the blank
                                    ' label and, with ret_int1 still 0, the fallback below sets it
                                    ' to 3.
                                    Select Case strValue

                                        Case "1", "2", "3", "4", "5"

                                            ' The digit string is converted to the index into
                                            ' ary_priority: "2" gives label index 2 and ret_int1
                                            ' 2.
                                            ret_str1 = ary_priority(CType(strValue, Integer))
                                            ret_int1 = CType(strValue, Integer)
                                        ' Word forms map as follows: HIGH or HIGHT to 1, NORMAL to
                                        ' 3, LOW to 5.
                                        Case "HIGHT", "HIGH"
                                            ret_str1 = ary_priority(1)
                                            ret_int1 = 1
                                        Case "NORMAL"
                                            ret_str1 = ary_priority(3)
                                            ret_int1 = 3
                                        Case "LOW"
                                            ret_str1 = ary_priority(5)
                                            ret_int1 = 5
                                        Case Else
                                            ret_str1 = ary_priority(0)
                                    End Select
                                    ' A priority that could not be read counts as 3. Because
                                    ' ret_int1 is ByRef, a non-zero value the caller passed in is
                                    ' kept instead.
                                    If ret_int1 = 0 Then ret_int1 = 3

                                    Continue For

                                Case "X-UIDL"
                                    '>>>UIDL
                                    If Braket(strValue, "<", ">", ary3, CompareMethod.Text) Then
                                        ' A UIDL in angle brackets is returned without them; the
                                        ' last X-UIDL line wins.
                                        ret_str1 = ary3(1)
                                    Else
                                        ret_str1 = strValue
                                    End If
                                    Continue For

                                Case "X-CONTENT-LENGTH"
                                    '>>>サイズ
                                    ret_str1 = Trim(strValue)
                            End Select


                        Catch

                        End Try
                    End If
                End If
            End If
        Next
        ' This is False for ATTACHMENT when no boundary was found, and for every field whose case
        ' never sets the flag.
        Return blnIsFoundValue
    End Function
#End Region

#Region "ConvDateFromRFC1123_1()"
    ''' <summary>
    '''【"Fri, 12 May 2006 08:24:40 +0900"→"2006/05/12 8:24:40"】</summary>
    ''' <param name="strDate">変換したい日付文字列</param>
    ''' <returns>DateTime</returns>
    Public Function ConvDateFromRFC1123_1(ByVal strDate As String) As DateTime
        Dim utc年月日 As DateTime
        Dim n As Integer
        Dim a As Integer
        Dim n_tmp As Integer
        Dim n_zone As Integer
        Dim ary() As String
        Dim ary2(2) As String

        Try
            ' For "Fri, 12 May 2006 08:24:40 +0900", the tokens are "Fri,", "12", "May", "2006",
            ' "08:24:40" and "+0900".
            ary = Split(strDate, " ")
            '>>>日付を取得する
            For n = 0 To ary.Length - 1
                'nの値を全て調べる

                Try

                    ' The first token that converts to Integer marks the day. "Fri," fails and
                    ' "12" succeeds, so a is 1; a string with no weekday gives 0, and so does one
                    ' where no token converts.
                    a = CType(ary(n), Integer)
                    '>>>数値に変換できた時点で、その位置をaに保存する
                    a = n
                    Exit For
                Catch
                End Try
            Next


            ' Day, month and year sit at a, a+1 and a+2 and are reordered into year/month/day:
            ' 2006/May/12.
            ary2(0) = ary(2 + a)
            ary2(1) = ary(1 + a)
            ary2(2) = ary(0 + a)
            ' The date and the time token at a+3 are joined as text with a space and converted
            ' back to DateTime. Too few tokens throw, and the exception ends in the outer Catch.
            utc年月日 = CType(Join(ary2, "/"), Date) & _
                               " " & _
                               CType(ary(3 + a), Date)

            '>>>ローカルタイムゾーン
            n_tmp = GetUtcOffsetHour()

            '>>>時差がない場合、続行しない

            If ary.Length - 1 >= 4 + a Then

                '>>>時差を調整する
                Try

                    ' The zone token is read as an integer and divided by 100: "+0900" gives 900,
                    ' then 9. Nine hours are taken off to reach UTC, and the local offset is added
                    ' back. A non-numeric zone such as "GMT" throws, is caught, and leaves the
                    ' time unshifted.
                    n_zone = CType(CType(ary(4 + a), Integer) / 100, Integer)
                    utc年月日 = utc年月日.AddHours(-n_zone)

                    utc年月日 = utc年月日.AddHours(n_tmp)
                Catch
                End Try

            End If

            ' When parsing fails before this assignment, the function returns the default
            ' DateTime.
            ConvDateFromRFC1123_1 = utc年月日
        Catch
        End Try


    End Function
#End Region

#Region "ConvDateFromRFC1123_2()"
    ''' <summary>
    '''【"Fri, 12 May 2006 08:24:40 +0900"→"2006/05/12 8:24:40"】</summary>
    ''' <param name="strDate">変換したい日付文字列</param>
    ''' <returns>DateTime</returns>
    Public Function ConvDateFromRFC1123_2(ByVal strDate As String) As DateTime
        Dim format As String

        ' A bare GMT zone is the zero offset.
        strDate = Trim(strDate)
        ' A trailing " GMT" becomes "+0000" with the space kept: "Fri, 12 May 2006 08:24:40 GMT"
        ' becomes "Fri, 12 May 2006 08:24:40 +0000".
        If strDate.EndsWith(" GMT") Then strDate = strDate.Substring(0, strDate.Length - 3) & "+0000"
        strDate = Replace(strDate, "GMT", "")
        strDate = Replace(strDate, "JST", "")
        ' Zone names and parentheses are removed, so a trailing comment such as "(JST)" after the
        ' offset disappears, and the final Trim drops the space left behind.
        strDate = Replace(strDate, "(", "")
        strDate = Replace(strDate, ")", "")
        strDate = Trim(strDate)
        ' The format needs a weekday, a one- or two-digit day, an English month abbreviation (from
        ' InvariantInfo), a four-digit year and a 24-hour time. Any other shape makes ParseExact
        ' throw a FormatException, which nothing here catches.
        format = "ddd, d MMM yyyy HH':'mm':'ss zzz"

        Return DateTime.ParseExact(strDate, format, System.Globalization.DateTimeFormatInfo.InvariantInfo)
    End Function
#End Region

#Region "GetUtcOffsetHour()"
    Public Function GetUtcOffsetHour() As Integer
        ' Only the Hours part of the current offset is returned, so a +05:30 zone gives 5. The
        ' offset is taken for the present moment, not for the date being converted.
        Return System.TimeZone.CurrentTimeZone.GetUtcOffset(Now).Hours
    End Function
#End Region

#Region "MailBodyAnalyzer() Utf-8 to JIS"

    ''' <summary>メール本文をJIS形式に変換する</summary>
    ''' <param name="strMailBody">メール本文</param>
    ''' <param name="ret_data">JIS形式に変換されたメール本文</param>
    ''' <returns>成否</returns>
    Public Function MailBodyAnalyzer(ByVal strMailBody As String, ByRef ret_data As String) As Boolean
        Dim data_temp As String
        Dim data_buff As String

        Try
            '>>>行に分割する
            Dim ary() As String = Split(strMailBody, vbCrLf)
            Dim tStr As String

            ' Each line is converted on its own and followed by CRLF, so the result always ends in
            ' CRLF, including after the last line.
            For Each tStr In ary
                toJIS(tStr, data_temp)
                data_buff = data_buff & data_temp & vbCrLf
            Next

            ret_data = data_buff

        Catch
            ' On an exception ret_data keeps its incoming value, because it is assigned only after
            ' the whole loop.
            Return False
        End Try

        Return True
    End Function
#End Region

#Region "Split_To_HeaderAndBody"
    ''' <summary>メールデータをヘッダーと本文に分割する</summary>
    ''' <param name="strMailMessage">メールデータ</param>
    ''' <param name="ret_Header">メールヘッダー</param>
    ''' <param name="ret_Body">メール本文</param>
    Public Sub Split_To_HeaderAndBody(ByVal strMailMessage As String, _
                                      Optional ByRef ret_Header As String = "", _
                                      Optional ByRef ret_Body As String = "")
        '>>>分割する
        Dim msg() As String = Split(strMailMessage, vbCrLf & vbCrLf, 2)
        ' Limit 2 splits at the first blank line only. With no blank line, the whole text is the
        ' header and ret_Body keeps the value it came in with.
        If msg.Length >= 1 Then ret_Header = msg(0)
        If msg.Length >= 2 Then ret_Body = msg(1)
    End Sub
#End Region

#Region "CreateMailID"
    ''' <summary>メールIDを作成する</summary>
    ''' <param name="strMailData">メールデータ</param>
    ''' <returns>メールID</returns>
    Public Function CreateMailID(ByVal strMailData As String) As String
        Dim synthesize_MailID As String
        Dim n As Integer
        Dim ary1() As String
        Dim str_Property As String
        Dim str_Value As String
        Dim ary_temp() As String

        Dim strMailHeader As String
        synthesize_MailID = ""
        ' The first piece before any blank line is the header; the rest of the mail is not used.
        ary1 = Split(strMailData, vbCrLf & vbCrLf)
        strMailHeader = ary1(0)
        ' Folded lines are joined with one space before the header is cut into lines.
        strMailHeader = Replace(strMailHeader, vbCrLf & vbTab, " ")
        strMailHeader = Replace(strMailHeader, vbCrLf & " ", " ")
        ary1 = Split(strMailHeader, vbCrLf)

        For n = 0 To ary1.Length - 1
            '>>>空行を除去する
            If ary1(n) = "" Then Continue For

            '>>>プロパティ名：値の配列を作る
            ary_temp = Split(ary1(n), ":", 2)
            If ary_temp.Length <> 2 Then Continue For

            '>>>0:プロパティ名
            '>>>1:値
            str_Property = UCase(Trim(ary_temp(0)))
            str_Value = Trim(ary_temp(1))

            ' Date and X-UIDL values are appended in header order, separated by a space: "Date: D"
            ' then "X-UIDL: U" gives "D U". With neither header the ID is empty, and a repeated
            ' header adds its value again.
            Select Case str_Property
                Case "DATE", "X-UIDL"

                    If synthesize_MailID = "" Then
                        synthesize_MailID = synthesize_MailID & str_Value

                    Else
                        synthesize_MailID = synthesize_MailID & " " & str_Value
                    End If

            End Select
        Next

        Return synthesize_MailID


    End Function
#End Region

#Region "ReadMailFile_WriteAttachmentFiles"
    ''' <summary>メールファイルを読み込み、本文を取得して添付ファイルを書き出す</summary>
    ''' <param name="strMailFilePath">メールファイルのパス</param>
    ''' <param name="ret_Header">メールヘッダー</param>
    ''' <param name="ret_Body">メール本文</param>
    ''' <param name="ret_AttachmentFileNames">添付ファイル名</param>
    Public Sub ReadMailFile_WriteAttachmentFiles(ByVal strMailFilePath As String, _
                                                 ByRef ret_Header As String, _
                                                 ByRef ret_Body As String, _
                                                 ByRef ret_AttachmentFileNames() As String)

        Dim blnHasFileName As Boolean
        Dim blnWriteQue As Boolean
        ' True while diskTo holds an open attachment file; data lines then go to that file instead
        ' of ret_Body.
        Dim blnIsAttachment As Boolean
        Dim AttachmentData() As Byte

        ' Counts the attachment files opened so far; it is also the index of the next entry in
        ' ret_AttachmentFileNames.
        Dim n As Integer
        Dim i As Integer
        Dim nMailIndex As Integer
        ' 0 before the first delimiter, 1 while reading a part's header into text_bodyTemp, 2 while
        ' reading its data.
        Dim nPartState As Integer
        ' Counts the entries that differ from a candidate generated name; when this count equals
        ' the array length, the candidate is unused.
        Dim nUnmatch As Integer

        Dim diskFrom As New CFile
        Dim diskTo As New CFile

        Dim result As String
        Dim str_AccountID As String
        Dim str_Boundery As String
        Dim str_ContentTransferEncoding As String
        Dim str_ContentType As String
        Dim str_FileName As String

        ' Collects the current part's header lines while nPartState is 1.
        Dim text_bodyTemp As String
        Dim text_Decoded As String
        ' Keeps the bytes of a character split across encoded lines until the rest arrives.
        Dim textDecoder As System.Text.Decoder = System.Text.Encoding.UTF8.GetDecoder()
        Dim chars() As Char
        ' A 7bit or 8bit attachment line after the first is written after a line break.
        Dim blnFirstLine As Boolean

        ' Nothing or an empty path returns at once, leaving every ByRef output untouched.
        If strMailFilePath Is Nothing Then Return
        If strMailFilePath = "" Then Return

        '>>>メールファイル名
        Dim msgPath() As String = Split(strMailFilePath, "\")
        Dim tm() As String = Split(msgPath(msgPath.Length - 1), "_", 2)
        str_AccountID = tm(0)
        ' The file name must be <text>_<number>.<ext>: "abc_12.eml" gives str_AccountID "abc" and
        ' nMailIndex 12. A name without "_" or with a non-numeric second part throws here, before
        ' any file is opened.
        nMailIndex = CInt(Split(tm(1), ".", 2)(0))

        ' The list starts with one empty slot, so a mail without attachments returns a one-element
        ' array whose entry is Nothing.
        ReDim ret_AttachmentFileNames(0)
        With diskFrom
            .Open(strMailFilePath, _
                  CFile.ENUM_ACCESS_MODE.TEXT_READ, _
                  CFile.ENUM_ENCODING_NAME.SHIFT_JIS)

            '>>>メールヘッダーを取得する
            Dim msg_PreHeader As String = ""
            ' Header lines are collected up to the first empty line, each followed by CRLF; the
            ' body loops below continue from the line after it.
            Do While .TextReadLine(result)
                If result = "" Then Exit Do
                msg_PreHeader = msg_PreHeader & result & vbCrLf
            Loop

            ' ATTACHMENT mode fills str_Boundery only when the top-level Content-Type has a
            ' boundary parameter, so a non-multipart mail leaves it empty and takes the plain
            ' branch below.
            MailHeaderAnalyzer(msg_PreHeader, "ATTACHMENT", str_Boundery)
            ret_Header = msg_PreHeader
            If str_Boundery <> "" Then
                ' Body lines are compared with "--" plus the boundary as a part delimiter, and
                ' with "--" appended to that as the closing delimiter.
                str_Boundery = "--" & str_Boundery
            End If

            If str_Boundery <> "" Then
                text_bodyTemp = ""
                ' nPartState drives each line: 0 skips lines until the first delimiter, 1 collects
                ' a part header until its blank line, and 2 sends data lines to ret_Body or to the
                ' open attachment file.
                Do
                    '>>>読み込み
                    If .TextReadLine(result) = False Then
                        blnWriteQue = True
                        Exit Do
                    End If

                    If result Is Nothing Then 'bug:1.26
                        blnWriteQue = True
                        Exit Do
                    End If

                    '>>>終端文字列
                    If (nPartState = 2 And result = str_Boundery) OrElse _
                        result = str_Boundery & "--" Then

                        ' A delimiter seen in data, or the closing delimiter in any state, ends
                        ' the current part: an open attachment file is closed, and the lines that
                        ' follow are collected as a new part header.
                        If (nPartState = 2) And blnIsAttachment Then
                            diskTo.Close()
                            blnIsAttachment = False
                        End If
                        'boundary発見
                        'ヘッダー部分へ
                        text_bodyTemp = ""
                        result = ""
                        nPartState = 1
                    Else
                        '改行で区切られた一行をデータとして処理する
                        If nPartState = 2 AndAlso (result <> "" OrElse blnIsAttachment) Then
                            'データ部分

                            If UCase(str_ContentTransferEncoding) = "BASE64" Then
                                ' Each base64 line is decoded on its own, and a line that fails to
                                ' decode is dropped. A text body's line breaks are in its data, and
                                ' textDecoder joins a character split across lines.
                                Try
                                    'base64をデコードする
                                    AttachmentData = System.Convert.FromBase64String(result)

                                    ' Empty lines reach this point only for attachments; in a text
                                    ' part they are skipped.
                                    If blnIsAttachment Then
                                        ' Decoded bytes are appended to the file opened when this
                                        ' part's header ended.
                                        diskTo.BinaryWriteAppend(AttachmentData)
                                    Else
                                        ' GetCharCount sizes the buffer and GetChars decodes
                                        ' through textDecoder, which holds back the bytes of an
                                        ' incomplete UTF-8 sequence until the next line. Text
                                        ' parts are read as UTF-8 whatever charset their header
                                        ' names.
                                        ReDim chars(textDecoder.GetCharCount(AttachmentData, 0, AttachmentData.Length) - 1)
                                        textDecoder.GetChars(AttachmentData, 0, AttachmentData.Length, chars, 0)
                                        text_Decoded = New String(chars)
                                        '本文に追加する
                                        ret_Body = ret_Body & text_Decoded
                                    End If
                                Catch
                                End Try

                            ElseIf UCase(str_ContentTransferEncoding) = "QUOTED-PRINTABLE" Then
                                Try
                                    'quotedエンコーディング
                                    AttachmentData = CQuotedPrintable.Decode(result)
                                    If blnIsAttachment Then
                                        diskTo.BinaryWriteAppend(AttachmentData)
                                    Else
                                        ReDim chars(textDecoder.GetCharCount(AttachmentData, 0, AttachmentData.Length) - 1)
                                        textDecoder.GetChars(AttachmentData, 0, AttachmentData.Length, chars, 0)
                                        text_Decoded = New String(chars)
                                        '本文に追加する（行末の = は改行ではない）
                                        ret_Body = ret_Body & text_Decoded & If(result.EndsWith("="), "", vbCrLf)
                                    End If
                                Catch
                                End Try
                            ElseIf UCase(str_ContentTransferEncoding) = "7BIT" Then
                                Try
                                    text_Decoded = ""
                                    If blnIsAttachment Then
                                        ' blnFirstLine puts CRLF before every line except the
                                        ' first, so the lines "a" and "b" are written as "a" CRLF
                                        ' "b", with no trailing break.
                                        toJIS(If(blnFirstLine, "", vbCrLf) & result, AttachmentData)
                                        diskTo.BinaryWriteAppend(AttachmentData)
                                        blnFirstLine = False
                                    Else
                                        ' Each 7bit text line is converted by toJIS and added to
                                        ' the body with CRLF.
                                        toJIS(result, text_Decoded)
                                        '本文に追加する
                                        ret_Body = ret_Body & text_Decoded & vbCrLf
                                    End If
                                Catch
                                End Try
                            Else
                                Try
                                    If blnIsAttachment Then

                                        ' The file was read as Shift_JIS, so this gives back its bytes.
                                        AttachmentData = System.Text.Encoding.GetEncoding("SHIFT_JIS").GetBytes(If(blnFirstLine, "", vbCrLf) & result)
                                        diskTo.BinaryWriteAppend(AttachmentData)
                                        blnFirstLine = False

                                    Else
                                        ' Lines with any other transfer encoding, or none, are
                                        ' added to the body unchanged, each followed by CRLF.
                                        ret_Body = ret_Body & result & vbCrLf


                                    End If
                                Catch ex As Exception

                                End Try
                            End If
                        End If
                        'ヘッダー部分
                        If nPartState = 1 AndAlso result = "" AndAlso TrimCrLf(text_bodyTemp) <> "" Then
                            ' The blank line that ends a part header switches to data. This test
                            ' runs after the data branch, so that blank line is never taken as
                            ' data. A blank line right after a delimiter does not end the header,
                            ' because text_bodyTemp is still empty then.
                            nPartState = 2
                            '>>>Content-Transfer-Encoding
                            MailHeaderAnalyzer(text_bodyTemp, _
                                               "Content-Transfer-Encoding", _
                                               str_ContentTransferEncoding)
                            ' The encoding is upper-cased and trimmed once here. A part without
                            ' this header keeps the previous part's value, because
                            ' MailHeaderAnalyzer writes only when it finds the field.
                            str_ContentTransferEncoding = UCase(Trim(str_ContentTransferEncoding))

                            blnHasFileName = False
                            str_FileName = ""
                            ' The UTF-8 decoder is cleared for each new part, so bytes left over
                            ' from the previous part are not joined to this one.
                            textDecoder.Reset()

                            '>>>Content-Type
                            MailHeaderAnalyzer(text_bodyTemp, _
                                               "Content-Type", _
                                               str_ContentType)

                            ' str_ContentType likewise keeps the previous part's value when this
                            ' part has no Content-Type line. The media type is the text before the
                            ' first ";".
                            Dim strCt() As String = Split(str_ContentType, ";")
                            Dim strCt_type As String = Trim(strCt(0))
                            Dim strCt2() As String
                            ' Parameters named NAME or FILENAME set the file name, and the last
                            ' one found wins. The value is decoded and passed through
                            ' ToFileNamePart, so name="a/b.txt" becomes a_b.txt.
                            For i = 0 To strCt.Length - 1
                                strCt2 = Split(Trim(strCt(i)), "=", 2)
                                If strCt2.Length = 2 Then
                                    strCt2(0) = UCase(strCt2(0))
                                    If strCt2(0) = "NAME" Or _
                                       strCt2(0) = "FILENAME" Then
                                        '>>>ファイル名を返す
                                        If Mid(strCt2(1), 1, 1) = Chr(34) Then
                                            '>>>「"」で囲まれている
                                            strCt2(1) = Mid(strCt2(1), 2, strCt2(1).Length - 2)
                                        End If
                                        str_FileName = ToFileNamePart(from_ISO2022JP_BASE64_JIS(strCt2(1)))

                                    End If
                                End If
                            Next

                            ' A part with no file name whose type is exactly "text/plain"
                            ' (case-sensitive) is body text. Any other unnamed part, such as
                            ' text/html, is saved as an attachment under a generated name.
                            If str_FileName = "" And strCt_type = "text/plain" Then
                                'ファイル名がなく、本文
                                nPartState = 2
                                text_bodyTemp = ""
                            Else
                                If str_FileName = "" Then
                                    Do
                                        ' Candidate names are "file" plus Rnd()*10000 rounded to
                                        ' an integer (0 to 10000). A new candidate is drawn until
                                        ' no entry equals its full account_index_name form.
                                        str_FileName = "file" & CInt(Rnd() * 10000)

                                        nUnmatch = 0
                                        For i = 0 To ret_AttachmentFileNames.Length - 1
                                            '>>>同じファイル名が存在しなかった場合
                                            '>>>同じファイル名が存在する場合は新規作成する
                                            If Not ret_AttachmentFileNames(i) = str_AccountID & "_" & nMailIndex.ToString & "_" & str_FileName Then
                                                nUnmatch += 1
                                            End If
                                        Next
                                        '>>>配列の数と同数の場合、すべての比較が終わっている
                                    Loop Until nUnmatch = ret_AttachmentFileNames.Length
                                End If

                                ' n = 0 reuses the single initial slot; each later attachment
                                ' grows the array by one and keeps the earlier names.
                                If n = 0 Then
                                    ReDim ret_AttachmentFileNames(0)
                                Else
                                    ReDim Preserve ret_AttachmentFileNames(n)
                                End If

                                ' Saved names have the form account_index_name, for example
                                ' abc_12_report.pdf for the mail file abc_12.eml.
                                ret_AttachmentFileNames(n) = str_AccountID & "_" & _
                                                             nMailIndex.ToString & "_" & _
                                                             str_FileName

                                If Not ret_AttachmentFileNames Is Nothing AndAlso _
                                       ret_AttachmentFileNames.Length > 0 AndAlso _
                                       Not ret_AttachmentFileNames(n) = "" Then
                                    blnIsAttachment = True
                                    blnFirstLine = True
                                    ' The file is created under Temp, relative to the current
                                    ' directory. Incrementing n makes the next attachment take the
                                    ' next slot.
                                    diskTo.Open("Temp\" & ret_AttachmentFileNames(n), _
                                                CFile.ENUM_ACCESS_MODE.BINARY_WRITE, _
                                                CFile.ENUM_ENCODING_NAME.SHIFT_JIS)
                                    n = n + 1
                                    nPartState = 2
                                    text_bodyTemp = ""
                                End If
                            End If
                        End If
                        '>>>最初の境界識別子(boundery)が見つかった
                        If nPartState = 0 And result = str_Boundery Then
                            ' The first delimiter starts the first part header; lines before it
                            ' are dropped, because nothing else handles state 0.
                            result = ""
                            text_bodyTemp = ""
                            nPartState = 1
                        ElseIf nPartState = 1 Then
                            'ヘッダー
                            text_bodyTemp = text_bodyTemp & result & vbCrLf
                        End If
                    End If
                Loop
                ' Closes an attachment that is still open when the input ended before a closing
                ' delimiter.
                diskTo.Close()
            Else
                ' Without a boundary, the rest of the file becomes the body, line by line, each
                ' line followed by CRLF.
                Do
                    If .TextReadLine(result) = False OrElse result Is Nothing Then 'bug:1.26
                        Exit Do
                    End If
                    ret_Body = ret_Body & result & vbCrLf
                Loop
            End If

            .Close()
        End With
    End Sub

    ''' <summary>ファイル名に使えない文字（パス区切りを含む）を置き換える</summary>
    ''' <param name="name">ファイル名</param>
    ''' <returns>ファイル名</returns>
    Private Function ToFileNamePart(ByVal name As String) As String
        If name Is Nothing Then Return name
        ' Every character listed by Path.GetInvalidFileNameChars, both path separators included,
        ' becomes "_", so a decoded name stays a single file name inside Temp: "..\x.txt" becomes
        ' ".._x.txt".
        For Each c As Char In System.IO.Path.GetInvalidFileNameChars()
            name = name.Replace(c, "_"c)
        Next
        Return name
    End Function

#End Region

#Region "FileRead_HeaderEx"
    ''' <summary>メールファイルのヘッダー（最初の空行まで、各行 CRLF 付き）を読む</summary>
    ''' <param name="strFilePath">メールファイルのパス</param>
    ''' <param name="ret_Header">メールヘッダー</param>
    Public Function FileRead_HeaderEx(ByVal strFilePath As String, ByRef ret_Header As String) As Boolean
        Dim f As New CFile
        ' A file that cannot be opened gives False and leaves ret_Header untouched; otherwise the
        ' function returns the result of TextReadTo and closes the file.
        If f.Open(strFilePath, CFile.ENUM_ACCESS_MODE.TEXT_READ, CFile.ENUM_ENCODING_NAME.SHIFT_JIS) = False Then Return False
        FileRead_HeaderEx = f.TextReadTo("", ret_Header)
        f.Close()
    End Function
#End Region

End Module
