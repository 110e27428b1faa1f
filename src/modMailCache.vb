' Keeps a per-account text cache of mail headers, one key=value per line, and answers lookups
' against it. ReadMCC parses the file into a CMailHeaderCache and WriteMCC serialises it back,
' skipping items with no header. The other routines each read the whole file, search or change the
' items, and, when they changed something, write the whole file again. Items are matched by the ID
' that CreateMailID derives from the header text, or by the header's X-UIDL value.
Imports System.Windows.Forms

Module modMailCache
#Region "*1 Mail Header Cache"

    Public Sub ReadMCC(ByVal strFile As String, ByRef c As CMailHeaderCache)
        Dim nI As Integer
        Dim nInt As Integer
        Dim vSngFlot As Single
        Dim bBol As Boolean
        Dim strVal As String

        Dim s As String
        ' The file may be missing or empty; the cache is still replaced by a new empty object
        ' below, so callers get a non-null cache with Items Nothing.
        ReadFile(strFile, s)


        c = New CMailHeaderCache

        ' now let's Parse the xml

        Dim strL() As String = Split(s, vbCrLf)

        Dim strLine() As String
        ' Each non-empty line is handled alone and any error in it is swallowed, so a bad line is
        ' skipped while the lines around it still load.
        For Each l As String In strL

            If l = "" Then Continue For

            Try
                strLine = Split(l, "=", 2)
                strVal = strLine(1)

                ' All three conversions are tried on every value, and a failed one keeps the
                ' previous line's result, so only the field the key needs is meaningful.
                Try
                    nInt = CInt(strVal)
                Catch ex As Exception
                End Try
                Try
                    vSngFlot = CSng(strVal)
                Catch ex As Exception
                End Try
                Try
                    bBol = CBool(strVal)
                Catch ex As Exception
                End Try



                Select Case UCase(strLine(0))

                    Case "VERSION" : c.Version = vSngFlot
                    ' A MAILINDEX line starts a new item; nI then points at it, and the
                    ' MODIFIEDDATE and HEADER lines after it fill that same item.
                    Case "MAILINDEX"

                        If c.Items Is Nothing Then
                            nI = 0
                            ReDim c.Items(nI)
                        Else
                            nI += 1
                            ReDim Preserve c.Items(nI)
                        End If

                        c.Items(nI) = New CMailHeaderCache.Item
                        c.Items(nI).MailIndex = nInt

                    Case "MODIFIEDDATE"

                        Dim a() As String = Split(strVal, "-")

                        With c.Items(nI)

                            ' The value holds six dash-separated numbers in year, month, day,
                            ' hour, minute, second order, as WriteMCC produces them.
                            .ModifiedDate = New DateTime(CInt(a(0)), CInt(a(1)), CInt(a(2)), CInt(a(3)), CInt(a(4)), CInt(a(5)))
                        End With

                    Case "HEADER" : c.Items(nI).Header = DecryptString(strVal, "X")

                End Select

            Catch
            End Try
        Next

    End Sub

    Public Sub WriteMCC(ByVal strFile As String, ByRef c As CMailHeaderCache)
        Dim nI As Integer
        Dim strData As String

        ' HEADER
        AddKeyValueLine(strData, "Version", 2)

        Dim strTemp() As String

        ' Items with a Nothing header are left out, which is how callers drop an entry from the
        ' file.
        For nI = 0 To UBound(c.Items)
            If c.Items(nI).Header Is Nothing Then Continue For

            AddKeyValueLine(strData, "MailIndex", c.Items(nI).MailIndex)
            With c
                ' The parts are not zero-padded, so a time of 9:05:07 is stored as "9-5-7" after
                ' the date parts; ReadMCC reads them back with CInt.
                strTemp = New String() {.Items(nI).ModifiedDate.Year, "-", .Items(nI).ModifiedDate.Month, "-", .Items(nI).ModifiedDate.Day, "-", .Items(nI).ModifiedDate.Hour, "-", .Items(nI).ModifiedDate.Minute, "-", .Items(nI).ModifiedDate.Second}
            End With
            AddKeyValueLine(strData, "ModifiedDate", String.Concat(strTemp))

            AddKeyValueLine(strData, "Header", EncryptString(c.Items(nI).Header, "X"))
        Next

        WriteFile(strFile, strData)

    End Sub


#End Region

    Public Sub DeleteAllCache()

        Dim strDir As String = Application.StartupPath + "\Cache\"

        Try : Kill(strDir + "*.dat") : Catch ex As Exception : End Try
        Try : Kill(strDir + "*_mcc.xml") : Catch ex As Exception : End Try

    End Sub

    Function WriteCache(ByVal strID As String, ByVal strHeader As String, ByVal nMailIndex As Integer, ByVal dModifiedDate As DateTime, Optional ByRef ret_New As Boolean = False, Optional ByVal nContentLength As Integer = 0) As Boolean
        Dim item As New CMailHeaderCache.Item

        Dim c As CMailHeaderCache

        ' The path is relative to the working directory, while DeleteAllCache builds its folder
        ' from the startup path.
        Dim strFile As String = "Cache\" + strID + ".dat"

        ReadMCC(strFile, c)


        ' The line goes at the end of the header block, before the first blank line; without a
        ' blank line Split gives one part and the line is appended to the end.
        If nContentLength > 0 Then  ' add X-Content-Length
            Dim aa() As String = Split(strHeader, vbCrLf + vbCrLf, 2)
            aa(0) += vbCrLf + "X-Content-Length: " + nContentLength.ToString

            strHeader = Join(aa, vbCrLf + vbCrLf)
        End If

        ' The mail ID is taken after X-Content-Length is added, so it comes from the same text
        ' that gets stored.
        Dim strMailIDMain As String = CreateMailID(strHeader)
        Dim nI As Integer

        ' header cache
        item.ModifiedDate = dModifiedDate
        item.MailIndex = nMailIndex
        item.BinaryData = Nothing
        item.Header = strHeader

        If c Is Nothing OrElse c.Items Is Nothing Then
            c = New CMailHeaderCache
            ReDim c.Items(0)

            c.Items(0) = New CMailHeaderCache.Item
            c.Items(0) = item

            ret_New = True
        Else
            Dim strMailID As String
            Dim bFound As Boolean
            ' The loop does not stop at the first match, so every item with the same mail ID is
            ' replaced by the new item.
            For nI = 0 To UBound(c.Items)

                strMailID = CreateMailID(c.Items(nI).Header)

                If strMailIDMain = strMailID Then
                    ' *** REFRESH ***

                    c.Items(nI) = item
                    bFound = True
                End If
            Next

            ' An unmatched header is appended as a new last item and ret_New is set, as on the
            ' empty-cache path.
            If Not bFound Then
                ' *** NEW ***

                nI = c.Items.Length
                ReDim Preserve c.Items(nI)

                c.Items(nI) = New CMailHeaderCache.Item
                c.Items(nI) = item

                ret_New = True
            End If
        End If

        WriteMCC(strFile, c)

    End Function

    Function FindCache_UIDL(ByRef Account As CMailAccountManager.CMailAccount, ByVal strUIDL As String, ByRef ret_MailIndex As Integer, ByRef ret_MailID As String, ByRef ret_Header As String) As Boolean
        Dim strFile As String = "Cache\" + Account.SystemID + ".dat"

        Dim c As CMailHeaderCache
        ReadMCC(strFile, c)

        If c Is Nothing Then Return False
        If c.Items Is Nothing Then Return False

        Dim strValue As String
        Dim nI As Integer

        For nI = 0 To UBound(c.Items)

            ' The X-UIDL header value is read from each cached header and compared with the server
            ' UIDL; the first equal item wins.
            MailHeaderAnalyzer(c.Items(nI).Header, "X-UIDL", strValue, "", Nothing, 0)

            If strUIDL = strValue Then
                ' *** FIND ***
                ret_MailID = CreateMailID(c.Items(nI).Header)
                ret_MailIndex = c.Items(nI).MailIndex
                ret_Header = c.Items(nI).Header

                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' サーバーがメールを削除した後の番号に合わせて、削除したメール（nDeleted）より後のメールの番号を詰める。
    ''' 削除したメールはキャッシュから除く（ヘッダーの無い項目は書かれない）
    ''' </summary>
    Sub RenumberCache_Deleted(ByVal Account As CMailAccountManager.CMailAccount, ByVal nDeleted() As Integer)
        Dim strFile As String = "Cache\" + Account.SystemID + ".dat"
        Dim c As CMailHeaderCache
        ReadMCC(strFile, c)
        If c Is Nothing OrElse c.Items Is Nothing Then Exit Sub

        For Each item As CMailHeaderCache.Item In c.Items
            Dim nIndex As Integer = item.MailIndex
            If Array.IndexOf(nDeleted, nIndex) >= 0 Then item.Header = Nothing
            ' An index drops by one for each deleted number below it. With nDeleted {2, 5}, index
            ' 6 becomes 4, index 3 becomes 2, and index 5 loses its header.
            For Each n As Integer In nDeleted
                If n < nIndex Then item.MailIndex -= 1
            Next
        Next
        WriteMCC(strFile, c)
    End Sub

    Function FindCache_MailID(ByRef Account As CMailAccountManager.CMailAccount, ByVal strMailID As String, ByRef ret_MailIndex As Integer, ByRef ret_Header As String) As Boolean
        Dim strFile As String = "Cache\" + Account.SystemID + ".dat"

        Dim c As CMailHeaderCache
        ReadMCC(strFile, c)

        If c Is Nothing Then Return False
        If c.Items Is Nothing Then Return False

        Dim nI As Integer
        Dim strMIDCache As String

        ' Items are compared in file order and the first matching mail ID is returned.
        For nI = 0 To UBound(c.Items)

            strMIDCache = CreateMailID(c.Items(nI).Header)

            If strMailID = strMIDCache Then

                ret_MailIndex = c.Items(nI).MailIndex
                ret_Header = c.Items(nI).Header

                Return True
            End If
        Next

        Return False
    End Function

    Function ReadCache_MailData(ByVal Account As CMailAccountManager.CMailAccount, ByVal strMailID As String, ByRef ret_Message As String) As Boolean

        Dim strFile As String = "Cache\" + Account.SystemID + ".dat"

        Dim c As CMailHeaderCache
        ReadMCC(strFile, c)

        If c Is Nothing Then Return False
        If c.Items Is Nothing Then Return False

        Dim nI As Integer
        Dim strMIDCache As String

        For nI = 0 To UBound(c.Items)

            strMIDCache = CreateMailID(c.Items(nI).Header)

            If strMailID = strMIDCache Then

                ' The whole cached header text is returned as the message.
                ret_Message = c.Items(nI).Header

                Return True
            End If

        Next


        Return False
    End Function
End Module
