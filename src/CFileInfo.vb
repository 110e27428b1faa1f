''' <summary>
''' Adds a file to a list view with its shell small icon and a short label, caching icons by
''' extension so each extension is fetched through SHGetFileInfoW and added to an image list only
''' once. The cache is shared across all calls, so its indexes point into whichever image list each
''' icon was first added to.
''' </summary>
Public Class CFileInfo

    Private Declare Unicode Function SHGetFileInfoW Lib "shell32.dll" (ByVal pszPath As String, ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFOW, ByVal cbFileInfo As Integer, ByVal uFlags As Integer) As Integer

    Const SHGFI_ICON = &H100
    Const SHGFI_SMALLICON = &H1
    Const SHGFI_LARGEICON = &H0

    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Unicode)> _
    Structure SHFILEINFOW

        Public hIcon As IntPtr ' : icon
        Public iIcon As Integer ' : icoIndex
        Public dwAttributes As Integer ' : SFGAO_flags
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=260)> Public szDisplayName As String
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String
    End Structure


    ''' <summary>
    ''' Keys are extensions as FileInfo.Extension returns them; values are image list indexes.
    ''' </summary>
    Private Shared cleIcons As New Collection
    Public Shared Function AddIcon(ByVal oListView As ListView, ByVal oImageList As ImageList, ByVal strFilePath As String) As ListViewItem
        Dim strFile As String = strFilePath
        Dim strExt As String
        Try
            Dim udtFileInf As New SHFILEINFOW
            ' Pre-filling the strings to the SizeConst lengths matches the fixed buffers the
            ' structure marshals.
            udtFileInf.szDisplayName = New String(Chr(0), 260)
            udtFileInf.szTypeName = New String(Chr(0), 80)

            Dim inf As New System.IO.FileInfo(strFile)
            Dim ix As Integer = -1
            Try
                Dim ico As System.Drawing.Icon = Nothing
                strExt = inf.Extension
                inf = Nothing
                ' Collection.Item throws for a missing key; the catch leaves ix at -1, meaning not
                ' yet cached.
                ix = cleIcons.Item(strExt)
            Catch : End Try
            '登録されていない
            If ix = -1 Then
                Dim lngFiInfo As Integer
                lngFiInfo = SHGetFileInfoW(strFile, 0, udtFileInf, System.Runtime.InteropServices.Marshal.SizeOf(udtFileInf), SHGFI_ICON + SHGFI_SMALLICON)
                'アイコンが得られない（Mono の stand-in は hIcon 0）ときはアイコンなしで一覧に加える
                If udtFileInf.hIcon <> IntPtr.Zero Then
                    Dim iconFile As Icon = Icon.FromHandle(udtFileInf.hIcon)
                    oImageList.Images.Add(iconFile)
                    ix = oImageList.Images.Count - 1
                    cleIcons.Add(ix, strExt)
                End If
            End If
            Dim strPathParts() As String = Split(strFilePath, "\")
            ' The label is the text after the second underscore of the file name, since at most
            ' three parts are split off: "1_2_report.pdf" gives "report.pdf", "a_b_c_d.txt" gives
            ' "c_d.txt", and a name without underscores is used whole.
            Dim strNameParts() As String = Split(strPathParts(UBound(strPathParts)), "_", 3)
            ' FileLen throws for a missing file, which the outer catch turns into a Nothing
            ' result.
            Dim nFileSize As Integer = toKB(FileLen(strFilePath))
            Dim strFileName As String = strNameParts(UBound(strNameParts))
            Dim lvi As ListViewItem = oListView.Items.Add(strFileName & "(" & nFileSize & "KB)", ix)
            lvi.Tag = strFilePath
            Return lvi
        Catch
        End Try
        Return Nothing
    End Function
End Class
