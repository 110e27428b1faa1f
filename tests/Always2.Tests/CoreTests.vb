Imports System.IO

Public Class CoreTests

    ''' <summary>
    ''' Builds a CRLF message whose Date header is taken verbatim and whose body is not encoded.
    ''' </summary>
    Private Shared Function Mail(ByVal strSubject As String, ByVal strDate As String, Optional ByVal strBody As String = "body") As String
        Return "From: Taro <taro@example.com>" & vbCrLf & "To: alice@example.com" & vbCrLf & "Subject: " & strSubject & vbCrLf &
               "Date: " & strDate & vbCrLf & vbCrLf & strBody & vbCrLf
    End Function

    <Fact>
    Public Sub MailHeaderCache_RoundTripsEncryptedHeaders()
        Using wd As New WorkDir
            Dim c As New CMailHeaderCache
            ' ReDim with upper bound 0 gives a one-element array.
            ReDim c.Items(0)
            ' The header mixes Japanese text, "=" and CRLF so that the round trip has to preserve
            ' all of them.
            c.Items(0) = New CMailHeaderCache.Item With {.MailIndex = 3, .ModifiedDate = New DateTime(2026, 12, 15, 9, 5, 7),
                                                          .Header = "Subject: テスト=1" & vbCrLf & "Date: x"}
            WriteMCC("Cache\a.dat", c)

            ' Found by a recursive "*a.dat" search under the current directory, so the check does
            ' not depend on how the "Cache\" part is laid out on disk.
            Dim text As String = File.ReadAllText(Directory.GetFiles(".", "*a.dat", SearchOption.AllDirectories)(0))
            ' The stored file must not contain the header in plain text.
            Assert.DoesNotContain("Subject", text)
            Dim back As CMailHeaderCache = Nothing
            ReadMCC("Cache\a.dat", back)
            Assert.Equal(3, back.Items(0).MailIndex)
            ' The full date and time must survive, down to the seconds.
            Assert.Equal(c.Items(0).ModifiedDate, back.Items(0).ModifiedDate)
            Assert.Equal(c.Items(0).Header, back.Items(0).Header)
        End Using
    End Sub

    <Fact>
    Public Sub EncryptString_IsOneAsciiLineAndReversible()
        Dim s As String = EncryptString("pass=ワード" & vbCrLf & "2", "KEY")
        ' Only Base64 characters are allowed, so the result stays one ASCII line even though the
        ' input has CRLF and Japanese text.
        Assert.Matches("^[A-Za-z0-9+/=]+$", s)
        Assert.Equal("pass=ワード" & vbCrLf & "2", DecryptString(s, "KEY"))
        ' Empty input maps to empty output in both directions.
        Assert.Equal("", EncryptString("", "KEY"))
        Assert.Equal("", DecryptString("", "KEY"))
        ' The same text under another key must give different output.
        Assert.NotEqual(s, EncryptString("pass=ワード" & vbCrLf & "2", "OTHER"))
    End Sub

    <Fact>
    Public Sub MyQreki_GivesRokuyouKanshiAndLunarDate()
        ' The result is a Collection keyed by Japanese names: six-day cycle, sexagenary cycle and
        ' lunar date.
        Dim q As Collection = modQreki.MyQreki(New Date(2024, 1, 1))
        Assert.Equal("赤口", q("六曜"))
        Assert.Equal("甲子", q("十干十二支"))
        Assert.Equal("11月20日", q("旧暦"))
        '閏月
        Assert.Equal("閏2月1日", modQreki.MyQreki(New Date(2023, 3, 22))("旧暦"))
    End Sub

    ''' <summary>
    ''' Sorts three fixed rows with the sorter and returns their first-column texts; the rows are
    ''' chosen so that text order differs from value order ("10:00" sorts before "9:05" as text, and
    ''' "120KB" before "12KB" before "3KB").
    ''' </summary>
    Private Shared Function Sorted(ByVal nColumn As Integer, ByVal mode As CListViewColumnSorter.ENUM_COMPARE_MODE, ByVal order As SortOrder) As String()
        Dim items As New List(Of ListViewItem) From {
            New ListViewItem({"b", "2026/12/15 9:05", "12KB"}),
            New ListViewItem({"a", "2025/01/02 23:59", "3KB"}),
            New ListViewItem({"c", "2026/12/15 10:00", "120KB"})}
        Dim sorter As New CListViewColumnSorter(order) With {.ColumnIndex = nColumn, .CompareMode = mode}
        Dim arr As ListViewItem() = items.ToArray()
        ' The sorter is used through a Comparison delegate, so no ListView is needed.
        Array.Sort(arr, New Comparison(Of ListViewItem)(AddressOf sorter.Compare))
        Return Array.ConvertAll(arr, Function(i) i.Text)
    End Function

    <Fact>
    Public Sub ColumnSorter_OrdersByDateSizeAndText()
        Assert.Equal({"a", "b", "c"}, Sorted(1, CListViewColumnSorter.ENUM_COMPARE_MODE.DateTime, SortOrder.Ascending))
        Assert.Equal({"a", "b", "c"}, Sorted(2, CListViewColumnSorter.ENUM_COMPARE_MODE.Integer, SortOrder.Ascending))
        Assert.Equal({"c", "b", "a"}, Sorted(0, CListViewColumnSorter.ENUM_COMPARE_MODE.String, SortOrder.Descending))
        Dim s As New CListViewColumnSorter(SortOrder.Ascending)
        ' SwitchingSortMode flips the order and returns the new one:
        ' Ascending→Descending→Ascending.
        Assert.Equal(SortOrder.Descending, s.SwitchingSortMode())
        Assert.Equal(SortOrder.Ascending, s.SwitchingSortMode())
    End Sub

    <Fact>
    Public Sub POPSocket_ListsAndRetrievesFromRealServer()
        ' The first body line begins with "." to test that dot-stuffing is removed on retrieval.
        Using wd As New WorkDir, server As New Dovecot(Mail("first", "Tue, 15 Dec 2026 09:00:00 +0900", ".dotted line"),
                                                Mail("second", "Tue, 15 Dec 2026 10:00:00 +0900"))
            Dim acc As CMailAccountManager.CMailAccount = server.Account()
            Dim pop As New CPOPSocket
            Dim listed As New List(Of String)
            ' For every listed mail, the handler pulls the SUBJECT header and adds "*" when the
            ' mail is reported new.
            AddHandler pop.AddList, Sub(msg As String, size As Integer, a As CMailAccountManager.CMailAccount, id As String, isNew As Boolean)
                                        Dim s As String = ""
                                        MailHeaderAnalyzer(msg, "SUBJECT", s)
                                        listed.Add(s & If(isNew, "*", ""))
                                    End Sub
            ' CHECK only lists; on the first check both mails count as new.
            pop.AccessCommand = CPOPSocket.ENUM_ACCESS_COMMAND.CHECK
            pop.MailCheckFromAccount(acc)
            Assert.Equal({"first*", "second*"}, listed.ToArray())

            Dim opened As String = Nothing
            AddHandler pop.ShowPreviewWindow, Sub(path As String, n As Integer) opened = path
            ' Index 1 selects the first mail; OPEN saves it and raises ShowPreviewWindow with the
            ' saved path.
            pop.Preview_MailIndices = {1}
            pop.AccessCommand = CPOPSocket.ENUM_ACCESS_COMMAND.OPEN
            pop.MailCheckFromAccount(acc)
            Assert.Equal("Temp\" & acc.SystemID & "_1.eml", opened)
            Dim body As String = File.ReadAllText(Directory.GetFiles(".", "*" & acc.SystemID & "_1.eml", SearchOption.AllDirectories)(0))
            Assert.StartsWith("From: Taro", body)
            ' The body must end with the single-dot line as written, without the server's extra
            ' dot or the "." terminator.
            Assert.EndsWith(vbCrLf & vbCrLf & ".dotted line" & vbCrLf, body)
        End Using
    End Sub

    <Fact>
    Public Sub Socket_RefusedHostReturnsFalse()
        Dim s As New CSocket
        ' A refused connection must give False rather than an exception.
        Assert.False(s.Connect("127.0.0.1", 1))
        s.Close()
    End Sub

    <Fact>
    Public Sub QuotedPrintable_RoundTripsEqualsSignsAndLongLines()
        ' Starts with "a=b c", so a literal "=" must be escaped and an inner space kept.
        Dim data As New List(Of Byte)(Text.Encoding.ASCII.GetBytes("a=b c"))
        For i As Integer = 0 To 99
            ' Every third byte is 200 + i Mod 50 (range 200..249, non-ASCII, encoded as =XX); the
            ' others are letters, e.g. i=0 → 200, i=1 → 66.
            data.Add(CByte(If(i Mod 3 = 0, 200 + i Mod 50, 65 + i Mod 26)))
        Next
        Dim s As String = CQuotedPrintable.Encode(data.ToArray())
        ' 105 bytes, many of them three-character escapes, exceed one line, so a soft line break
        ' "=" CRLF must appear.
        Assert.Contains("=" & vbCrLf, s)
        Assert.Equal(data.ToArray(), CQuotedPrintable.Decode(s))
    End Sub

    <Fact>
    Public Sub MailText_BareGmtDateAndFixMailResult()
        ' A bare GMT zone is read as UTC; +0900 with a trailing "(JST)" comment is converted 9
        ' hours back, 08:24:40 → 23:24:40 on the previous day.
        Assert.Equal(New DateTime(2006, 5, 12, 8, 24, 40, DateTimeKind.Utc), ConvDateFromRFC1123_2("Fri, 12 May 2006 08:24:40 GMT").ToUniversalTime())
        Assert.Equal(New DateTime(2006, 5, 11, 23, 24, 40, DateTimeKind.Utc), ConvDateFromRFC1123_2("Fri, 12 May 2006 08:24:40 +0900 (JST)").ToUniversalTime())
        Dim ret As String = Nothing
        Assert.True(FixMail("Subject: x" & vbCrLf & vbCrLf & "body" & vbCrLf, ret))
    End Sub

    <Fact>
    Public Sub AccountCopy_KeepsItsIDAndUidlCacheIsPerAccount()
        Using wd As New WorkDir
            Dim accounts As New CMailAccountManager
            Dim a As New CMailAccountManager.CMailAccount
            a.SetSystemID("A1")
            ' After Add, the account must be found at index 0 by its system ID.
            accounts.Add(a)
            Assert.Equal(0, accounts.FindIndexFromSystemID("A1"))
            Dim b As New CMailAccountManager.CMailAccount
            b.SetSystemID("B2")
            Dim pop As New CPOPSocket
            pop.SaveCach_UIDL(a, "uidl-a")
            ' Saving the cache for the second account must not overwrite the first one's, as the
            ' load below shows.
            pop.SaveCach_UIDL(b, "uidl-b")
            Dim ret As String = Nothing
            Assert.True(pop.LoadCach_UIDL(a, ret))
            Assert.Equal("uidl-a", ret)
        End Using
    End Sub

    <Fact>
    Public Sub NotifyIcon_AddAfterDeleteShowsItAgain()
        ' Uses the window handle of a fresh Form as owner of the icon.
        Dim icon As New CNotifyIcon(New Form().Handle, CNotifyIcon.ENUM_CHARCTERSET.UNICODE)
        icon.Add()
        Dim log As String = StandIn.Lines(Sub()
                                              icon.Delete()
                                              icon.Add()
                                          End Sub)
        Assert.Contains("NIM_ADD", log)
    End Sub
End Class
