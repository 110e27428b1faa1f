Imports System.Globalization

''' <summary>
''' 旧暦・六曜・日の干支
''' </summary>
Module modQreki

    ''' <summary>
    ''' Indexed by (month + day) Mod 6 of the lunar date. For example, 1月1日 gives 2, which is 先勝,
    ''' and sums such as 6 land on 大安 at 0.
    ''' </summary>
    Private ReadOnly m_Rokuyou() As String = {"大安", "赤口", "先勝", "友引", "先負", "仏滅"}
    Private ReadOnly m_Jikkan() As String = {"甲", "乙", "丙", "丁", "戊", "己", "庚", "辛", "壬", "癸"}
    Private ReadOnly m_Juunishi() As String = {"子", "丑", "寅", "卯", "辰", "巳", "午", "未", "申", "酉", "戌", "亥"}
    Private ReadOnly m_Calendar As New JapaneseLunisolarCalendar()

    ''' <summary>
    ''' キー "六曜", "十干十二支", "旧暦" ("11月26日", 閏月は "閏4月1日") の Collection を返す。
    ''' 旧暦の範囲外 (JapaneseLunisolarCalendar の対応外) の日は "六曜" と "旧暦" が ""。
    ''' </summary>
    Public Function MyQreki(ByVal d As Date) As Collection
        Dim ret As New Collection
        Dim strRokuyou As String = ""
        Dim strQreki As String = ""

        ' Out-of-range dates skip the lunar part, but the day stem-branch below is still computed.
        If d >= m_Calendar.MinSupportedDateTime AndAlso d <= m_Calendar.MaxSupportedDateTime Then
            Try
                Dim nYear As Integer = m_Calendar.GetYear(d)
                Dim nMonth As Integer = m_Calendar.GetMonth(d)
                Dim nDay As Integer = m_Calendar.GetDayOfMonth(d)
                ' In a leap year the 13 months are numbered in sequence, and this is the leap
                ' month's number. With 閏4月 it returns 5, so sequence 5 prints as 閏4月 and 6 prints
                ' as 5月.
                Dim nLeap As Integer = m_Calendar.GetLeapMonth(nYear)   '閏月の通し番号 (なければ 0)
                Dim bLeap As Boolean = (nLeap > 0 AndAlso nMonth = nLeap)

                '閏月以降は通し番号が 1 つずれる (閏月は前の月と同じ数字)
                If nLeap > 0 AndAlso nMonth >= nLeap Then nMonth -= 1

                strRokuyou = m_Rokuyou((nMonth + nDay) Mod 6)
                strQreki = IIf(bLeap, "閏", "") & nMonth & "月" & nDay & "日"
            Catch ex As ArgumentOutOfRangeException
                strRokuyou = ""
                strQreki = ""
            End Try
        End If

        '日の干支: 1900/1/1 が甲戌 (60 周期の 10 番目)
        Dim n As Integer = (d.Date - New Date(1900, 1, 1)).Days Mod 60
        ' Mod keeps the sign of the dividend, so adding 60 lifts pre-1900 dates into 0–59. For
        ' example, 1900/1/1 gives 10, which is 甲戌, and 1899/12/31 gives -1 and then 9, which is
        ' 癸酉.
        n = (n + 10 + 60) Mod 60

        ret.Add(strRokuyou, "六曜")
        ret.Add(m_Jikkan(n Mod 10) & m_Juunishi(n Mod 12), "十干十二支")
        ret.Add(strQreki, "旧暦")
        Return ret
    End Function

End Module
