Imports System.Text
Friend Class CQuotedPrintable
    ''' <summary>
    ''' Copies each byte in the allowed ranges as its character and writes every other byte as "="
    ''' plus two uppercase hex digits. For example, byte 10 gives Hex "A", which is padded to "=0A".
    ''' The result is then cut into lines.
    ''' </summary>
    Public Shared Function Encode(ByVal byt() As Byte) As String
        Dim ss As String = ""
        Dim i As Integer
        For i = 0 To byt.Length - 1
            Dim b As Byte = byt(i)
            Dim ss2 As String
            ' "=" (61) starts an escape, so it is always encoded itself.
            If b <> 61 AndAlso ((b >= 33 AndAlso b <= 62) OrElse _
                (b >= 64 AndAlso b <= 94) OrElse _
                (b >= 96 AndAlso b <= 126) OrElse _
                b = 61 OrElse _
                b = 16 OrElse _
                b = 19 OrElse _
                b = 32) Then
                ss2 = Chr(byt(i))
            Else
                ss2 = Hex(byt(i))
                If ss2.Length = 1 Then ss2 = "0" & ss2

                ss2 = "=" & ss2
            End If
            ss &= ss2
        Next
        Dim lines() As String
        ' Each cut keeps an escape whole. If character 72 is "=", the cut is at 71, so "=XX" moves
        ' to the next line. If character 73 is "=", the cut is at 72. An escape starting at 71
        ' ends at 73 and stays on the line.
        Do While ss.Length >= 73
            If lines Is Nothing Then
                ReDim lines(0)
            Else
                ReDim Preserve lines(lines.Length)
            End If
            ' A line never ends inside a three-character escape.
            Dim nCut As Integer = 73
            If Mid(ss, 72, 1) = "=" Then nCut = 71
            If Mid(ss, 73, 1) = "=" Then nCut = 72
            ' Every cut line ends with "=" as a soft break, and the lines are later joined with
            ' CRLF.
            lines(lines.Length - 1) = Mid(ss, 1, nCut) & "="
            ss = Mid(ss, nCut + 1)
        Loop
        ' Text shorter than 73 characters still becomes a one-element array, so Join returns it
        ' unchanged.
        If lines Is Nothing Then
            ReDim lines(0)
        Else
            ReDim Preserve lines(lines.Length)
        End If
        lines(lines.Length - 1) = ss
        ss = Join(lines, vbCrLf)
        Return ss
    End Function
    ''' <summary>
    ''' Soft breaks are removed first, then the text is split on "=". For example, "ab=41c" splits
    ''' into "ab" and "41c". This gives bytes 97 and 98, then 65 from the hex 41, then 99 for "c".
    ''' </summary>
    Public Shared Function Decode(ByVal s As String) As Byte()
        s = Replace(s, "=" & vbCrLf, "")
        Dim parts() As String = Split(s, "=")
        Dim byteArray() As Byte
        Dim i As Integer
        For i = 0 To parts.Length - 1
            ' Empty pieces, which come from a leading "=" or from two "=" in a row, add nothing.
            If parts(i) = "" Then GoTo L1_NextLoop
            Dim nextvalue As Byte
            Dim hexPart As String = ""
            Dim asciiPart As String = ""
            Dim partString As String
            Dim j As Integer
            Dim lastPos As Integer
            partString = parts(i)
            ' The first piece comes before any "=", so all of it is plain text.
            If i = 0 Then
                asciiPart = partString
                lastPos = 1
            Else
                Try : hexPart = Mid(partString, 1, 2) : Catch : End Try
                Try : asciiPart = Mid(partString, 3) : Catch : End Try
                Try
                    nextvalue = CByte("&H" & hexPart)
                    If byteArray Is Nothing Then
                        ReDim byteArray(0)
                    Else
                        ReDim Preserve byteArray(byteArray.Length)
                    End If
                    byteArray(byteArray.Length - 1) = nextvalue
                    lastPos = 3
                Catch
                    ' Not an escape: the "=" and what follows are kept as they are.
                    partString = "=" & partString
                    asciiPart = partString
                    lastPos = 1
                End Try
            End If
            If asciiPart <> "" Then
                For j = lastPos To partString.Length
                    If byteArray Is Nothing Then
                        ReDim byteArray(0)
                    Else
                        ReDim Preserve byteArray(byteArray.Length)
                    End If
                    byteArray(byteArray.Length - 1) = Asc(Mid(partString, j, 1))
                Next
            End If
L1_NextLoop:
        Next
        ' Returns Nothing when no byte was produced, as for empty input.
        Return byteArray
    End Function
    Public Shared Function toJIS(ByVal s As String) As Byte()
        Return Encoding.GetEncoding(CFile.ENUM_ENCODING_NAME.ISO2022JP_JIS).GetBytes(s)
    End Function
    ''' <summary>
    ''' Decodes with the same encoding value that toJIS uses.
    ''' </summary>
    Public Shared Function fromJIS(ByVal byt() As Byte) As String
        Return Encoding.GetEncoding(CFile.ENUM_ENCODING_NAME.ISO2022JP_JIS).GetString(byt)
    End Function
End Class
