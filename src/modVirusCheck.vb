''' <summary>
''' Checks files against byte-signature and extension lists read from text files in the
''' application's VirusPattern folder. LoadVirusPattern fills the two shared arrays with one entry
''' per CRLF-separated line, and it must run before the checks. Until a list loads, the check that
''' uses it reports no match. IsVirusFile reads each pattern line as a file offset followed by
''' expected byte values, parses them with GetInt, and compares them with the file's bytes.
''' IsVirusFileExtension compares the file's extension with wildcard entries and treats any internal
''' error as a match.
''' </summary>
Module modVirusCheck

    Public g_VirusPatterns() As String
    Public g_VirusExtensions() As String
    ''' <summary>
    ''' Each file is read in its own Try, so a missing or unreadable file leaves only that array
    ''' unchanged and nothing is thrown.
    ''' </summary>
    Public Sub LoadVirusPattern()
        Try
            Dim strFile As String = Application.StartupPath & "\VirusPattern\patterns.txt"

            Dim sr As New IO.StreamReader(strFile)
            Dim s As String = sr.ReadToEnd()
            g_VirusPatterns = Split(s, vbCrLf)
            sr.Close()
        Catch ex As Exception
        End Try

        Try
            Dim strFile As String = Application.StartupPath & "\VirusPattern\extensions.txt"

            Dim sr As New IO.StreamReader(strFile)
            Dim s As String = sr.ReadToEnd()
            g_VirusExtensions = Split(s, vbCrLf)
            sr.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Parses one pattern token: "H1F" gives 31 as hex, "'A" gives 65 from the character after the
    ''' quote, and "12" gives 12. Empty or unparsable text gives -1, which callers treat as a token
    ''' to skip.
    ''' </summary>
    Public Function GetInt(ByVal s As String) As Integer
        Try
            s = Trim(UCase(s))
            If s = "" Then Return -1

            Dim sc As String = Mid(s, 1, 1)
            Select Case sc
                Case "H"
                    sc = Mid(s, 2)
                    Return CInt("&H" & sc)
                Case "'"
                    sc = Mid(s, 2, 1)
                    Return Asc(sc)
                Case Else
                    Return CInt(s)
            End Select
        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Returns 1 when any pattern matches. Returns 0 when none match or no patterns are loaded.
    ''' Returns 2, after a message box, when the file cannot be opened.
    ''' </summary>
    Public Function IsVirusFile(ByVal strFile As String) As Integer
        Try
            Dim objSetting As CAppSettings = g_AppSettings
            If g_VirusPatterns Is Nothing Then Return 0


            Dim objFile As New IO.FileStream(strFile, IO.FileMode.Open, IO.FileAccess.Read)

            Dim blnVirus As Boolean
            Dim intPos As Integer, intValu As Integer
            Dim intPatt As Integer
            Dim j As Integer
            For i As Integer = 0 To g_VirusPatterns.Length - 1
                ' An error within one pattern, such as a bad offset, abandons only that pattern
                ' and scanning goes on with the next.
                Try
                    Dim strPattern As String = g_VirusPatterns(i)
                    ' Text after ";" is a comment, and a line that is empty after removing it is
                    ' skipped.
                    Dim nCommentPos As Integer = InStr(strPattern, ";", CompareMethod.Text)
                    If nCommentPos > 0 Then
                        strPattern = Mid(strPattern, 1, nCommentPos - 1)
                    End If
                    strPattern = Trim(strPattern)
                    If strPattern = "" Then Continue For

                    ' Rebuilds the line with single spaces and no tabs, so the next Split yields
                    ' one token per value and no blank entries.
                    Dim strScan As String = ""
                    Dim sp As String() = Split(strPattern, " ")

                    For j = 0 To sp.Length - 1
                        If sp(j) = "" Then Continue For
                        sp(j) = Replace(sp(j), vbTab, "")
                        strScan &= sp(j) & " "
                    Next
                    If strScan.Length > 0 Then
                        strScan = Mid(strScan, 1, strScan.Length - 1)
                    End If
                    sp = Split(strScan, " ")

                    ' The first token is the byte offset to seek to. For example, "H10 H4D 'Z"
                    ' seeks to 16 and expects bytes 77 and then 90 in sequence.
                    intPos = GetInt(sp(0))
                    If intPos < 0 Then Continue For
                    objFile.Position = intPos
                    blnVirus = False
                    j = 0
                    intPatt = 0
                    For j = 1 To sp.Length - 1
                        ' Reaching end of file stops the comparison, so intPatt falls short and
                        ' the pattern does not match.
                        If objFile.Position = objFile.Length Then Exit For
                        intValu = objFile.ReadByte()
                        intPos = GetInt(sp(j))
                        If intPos < 0 Then Continue For
                        If intValu <> intPos Then Exit For
                        intPatt += 1
                    Next
                    ' Every byte after the offset matched, so Exit For stops scanning further
                    ' patterns with blnVirus set.
                    If intPatt = sp.Length - 1 Then
                        blnVirus = True
                        Exit For
                    End If
                Catch
                End Try
            Next

            objFile.Close()
            If blnVirus Then Return 1
            objSetting = Nothing
        Catch
            ' Reached when a failure occurs outside the per-pattern handler, chiefly when opening
            ' the file.
            MsgBox("ファイルを開くことができないため" & vbCrLf & "ウィルスの可能性があるか確認できませんでした", MsgBoxStyle.Exclamation)
            Return 2
        End Try

        Return 0
    End Function

    ''' <summary>
    ''' Returns True when the extension matches an entry or when an error occurs. Returns False
    ''' otherwise, including when no list is loaded.
    ''' </summary>
    Public Function IsVirusFileExtension(ByVal strFile As String) As Boolean
        Try
            ' Dots, spaces and tabs are removed, so "file.exe" compares as "exe".
            Dim strExt As String = IO.Path.GetExtension(strFile)
            strExt = Replace(strExt, ".", "")
            strExt = Replace(strExt, " ", "")
            strExt = Replace(strExt, vbTab, "")

            Dim objSetting As CAppSettings = g_AppSettings
            If g_VirusExtensions Is Nothing Then Return False

            For i As Integer = 0 To g_VirusExtensions.Length - 1
                If g_VirusExtensions(i) = "" Then Continue For

                Dim strPattern As String = g_VirusExtensions(i)
                strPattern = Replace(strPattern, " ", "")
                strPattern = Replace(strPattern, vbTab, "")

                If InStr(strPattern, ";") > 0 Then _
                    strPattern = Mid(strPattern, 1, InStr(strPattern, ";") - 1)
                If strPattern = "" Then Continue For

                Try
                    ' A leading "*" compares the end of the extension: "*xe" takes Right("exe", 2)
                    ' = "xe", which matches, ignoring case.
                    If InStr(strPattern, "*") > 0 Then
                        If Mid(strPattern, 1, 1) = "*" Then
                            Dim s1 As String = Right(strExt, strPattern.Length - 1)
                            Dim s2 As String = Mid(strPattern, 2)
                            If UCase(s1) <> UCase(s2) Then Continue For
                            Return True
                        ElseIf Mid(strPattern, strPattern.Length, 1) = "*" Then
                            Dim s1 As String = Mid(strExt, 1, strPattern.Length - 1)
                            Dim s2 As String = Mid(strPattern, 1, strPattern.Length - 1)
                            If UCase(s1) <> UCase(s2) Then Continue For
                            Return True
                        Else
                            ' A "*" in the middle splits the entry into a prefix and a suffix,
                            ' which are compared with the extension's ends without case folding.
                            Dim sp As String() = Split(strPattern, "*", 2)
                            If sp(0) = Mid(strExt, 1, sp(0).Length) And sp(1) = Right(strExt, sp(1).Length) Then
                                Return True
                            End If
                        End If
                    Else
                        ' Without "*", the whole extension must equal the entry, ignoring case.
                        If UCase(strExt) = UCase(strPattern) Then Return True
                    End If
                Catch ex As Exception
                    Return True
                End Try
            Next

            objSetting = Nothing
        Catch ex As Exception
            Return True
        End Try

        Return False
    End Function

End Module
