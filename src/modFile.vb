''' <summary>
''' Appends a line through CFile in TEXT_APPEND mode, returning False when opening fails, otherwise
''' the result of TextWriteln.
''' </summary>
Module modFile
    ''' <summary>
    ''' テキストをファイルの末尾に追記する（無ければ作成する）
    ''' </summary>
    Public Function FileAppend(ByVal strFilePath As String, ByVal strText As String) As Boolean
        Dim f As New CFile
        If f.Open(strFilePath, CFile.ENUM_ACCESS_MODE.TEXT_APPEND) = False Then Return False
        FileAppend = f.TextWriteln(strText)
        f.Close()
    End Function
End Module
