Imports System.Globalization
Imports System.Text.RegularExpressions

''' <summary>
''' ListView の列で並べ替える比較子。ColumnIndex の SubItems(n).Text を CompareMode に従って比べる。
''' 解釈できない値は最小として扱う。
''' </summary>
Public Class CListViewColumnSorter
    Implements IComparer

    Public Enum ENUM_COMPARE_MODE
        DateTime
        [Integer]
        [String]
    End Enum

    ''' <summary>
    ''' An index outside the row's SubItems yields an empty string, which sorts as the smallest
    ''' value in every mode.
    ''' </summary>
    Public ColumnIndex As Integer
    Public CompareMode As ENUM_COMPARE_MODE = ENUM_COMPARE_MODE.String
    Public SortMode As SortOrder

    Public Sub New(ByVal nSortOrder As SortOrder)
        SortMode = nSortOrder
    End Sub

    ''' <summary>昇順と降順を入れ替え、新しい順序を返す</summary>
    Public Function SwitchingSortMode() As SortOrder
        ' Descending becomes Ascending and Ascending becomes Descending; a current value of None
        ' also becomes Ascending.
        If SortMode = SortOrder.Ascending Then
            SortMode = SortOrder.Descending
        Else
            SortMode = SortOrder.Ascending
        End If
        Return SortMode
    End Function

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        ' With SortOrder.None every pair compares equal, so the rows are not reordered.
        If SortMode = SortOrder.None Then Return 0

        Dim s1 As String = GetText(x)
        Dim s2 As String = GetText(y)
        Dim ret As Integer

        Select Case CompareMode
            Case ENUM_COMPARE_MODE.DateTime
                ret = CompareNullable(ParseDate(s1), ParseDate(s2))
            Case ENUM_COMPARE_MODE.Integer
                ret = CompareNullable(ParseSize(s1), ParseSize(s2))
            Case Else
                ret = String.Compare(s1, s2)
        End Select

        ' The result is negated after the comparison, so in descending order the values that could
        ' not be parsed move from first to last.
        If SortMode = SortOrder.Descending Then ret = -ret
        Return ret
    End Function

    Private Function GetText(ByVal o As Object) As String
        Dim item As ListViewItem = TryCast(o, ListViewItem)
        If item Is Nothing OrElse ColumnIndex < 0 OrElse ColumnIndex >= item.SubItems.Count Then Return ""
        Return item.SubItems(ColumnIndex).Text
    End Function

    '値のないもの (Nothing) が最小
    Private Shared Function CompareNullable(Of T As {Structure, IComparable})(ByVal a As Nullable(Of T), ByVal b As Nullable(Of T)) As Integer
        ' Two missing values are equal, and a missing value is below any present one.
        If Not a.HasValue Then Return IIf(b.HasValue, -1, 0)
        If Not b.HasValue Then Return 1
        Return a.Value.CompareTo(b.Value)
    End Function

    ''' <summary>MyFormatDateTime の書く日付 ("2024年1月2日 3:04:05" や "2024/01/02 3:04:05" など)</summary>
    Private Shared Function ParseDate(ByVal s As String) As Nullable(Of Date)
        Dim d As Date
        If s Is Nothing Then Return Nothing
        s = s.Trim()
        If s = "" Then Return Nothing
        ' The current culture is tried first, then Japanese formats, and only then the digit scan
        ' below.
        If Date.TryParse(s, CultureInfo.CurrentCulture, DateTimeStyles.AllowWhiteSpaces, d) Then Return d
        If Date.TryParse(s, CultureInfo.GetCultureInfo("ja-JP"), DateTimeStyles.AllowWhiteSpaces, d) Then Return d

        '年月日時分秒の数字を順に拾う (曜日などの文字は無視)
        Dim m As MatchCollection = Regex.Matches(s, "\d+")
        ' The first number must be a four-digit year. Example: "2024年1月2日(火) 午後3:04:05" yields
        ' 2024, 1, 2, 3, 4, 5, and 午後 makes the hour 15.
        If m.Count < 3 OrElse m(0).Value.Length <> 4 Then Return Nothing
        Dim n(5) As Integer
        ' Numbers past the sixth are ignored, and missing time parts stay 0, so "2024/1/2" gives
        ' midnight.
        For i As Integer = 0 To Math.Min(m.Count, 6) - 1
            n(i) = CInt(m(i).Value)
        Next
        ' 12 PM stays 12 and 12 AM becomes 0. An out-of-range part, such as month 13, makes the
        ' constructor throw and returns Nothing.
        If s.Contains("午後") OrElse s.ToUpperInvariant().Contains("PM") Then
            If n(3) < 12 Then n(3) += 12
        ElseIf s.Contains("午前") OrElse s.ToUpperInvariant().Contains("AM") Then
            If n(3) = 12 Then n(3) = 0
        End If
        Try
            Return New Date(n(0), n(1), n(2), n(3), n(4), n(5))
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>サイズ ("12KB", "1,234", "1.5 MB" など) をバイト数で返す</summary>
    Private Shared Function ParseSize(ByVal s As String) As Nullable(Of Double)
        If s Is Nothing Then Return Nothing
        ' Commas are removed first. The number must be at the start, and only the first unit
        ' letter counts. Examples: "12KB" gives 12288, "1.5 MB" gives 1572864, and "1,234" gives
        ' 1234.
        Dim m As Match = Regex.Match(s.Replace(",", ""), "^\s*(\d+(?:\.\d+)?)\s*([KMG]?)", RegexOptions.IgnoreCase)
        If Not m.Success Then Return Nothing
        ' The invariant culture makes "." the decimal point regardless of the user's locale.
        Dim v As Double = Double.Parse(m.Groups(1).Value, CultureInfo.InvariantCulture)
        Select Case m.Groups(2).Value.ToUpperInvariant()
            Case "K" : v *= 1024
            Case "M" : v *= 1024 * 1024
            Case "G" : v *= 1024 * 1024 * 1024
        End Select
        Return v
    End Function

End Class
