Imports System.Net.Sockets

''' <summary>
''' POP3 の行単位の送受信（TCP）
''' </summary>
Public Class CSocket
    ''' <summary>
    ''' The event reports the total number of bytes buffered so far, not the size of each chunk.
    ''' </summary>
    Event Progress(ByVal nBytes As Integer)

    ''' <summary>
    ''' Sends and receives wait 60 seconds, and connecting waits half of that (30 seconds).
    ''' </summary>
    Private Const TIMEOUT_MS As Integer = 60000
    Private m_Client As TcpClient
    Private m_Stream As NetworkStream
    ''' <summary>
    ''' One shared encoding converts outgoing commands, the terminator and the received reply.
    ''' </summary>
    Private Shared ReadOnly m_Encoding As System.Text.Encoding = System.Text.Encoding.GetEncoding(CFile.ENUM_ENCODING_NAME.SHIFT_JIS)

    Public Function Connect(ByVal strHost As String, ByVal nPort As Integer) As Boolean
        Try
            m_Client = New TcpClient
            Dim ar As IAsyncResult = m_Client.BeginConnect(strHost, nPort, Nothing, Nothing)
            ' BeginConnect with a wait keeps the connection attempt bounded in time. On timeout,
            ' Close discards the pending client.
            If Not ar.AsyncWaitHandle.WaitOne(TIMEOUT_MS / 2) Then
                Close()
                Return False
            End If
            ' EndConnect throws if the connection failed. The Catch then closes the client and
            ' returns False.
            m_Client.EndConnect(ar)
            m_Client.ReceiveTimeout = TIMEOUT_MS
            m_Client.SendTimeout = TIMEOUT_MS
            ' m_Stream is set only on success, so SendDataln and Client_Receive need a prior
            ' Connect that returned True.
            m_Stream = m_Client.GetStream()
            Return True
        Catch
            Close()
            Return False
        End Try
    End Function

    '接続していなくても、別のスレッドからでも呼べる
    Public Sub Close()
        ' The fields are copied to a local and cleared before closing, so a second call finds
        ' Nothing, and any error from Close is ignored.
        Dim c As TcpClient = m_Client
        m_Client = Nothing
        m_Stream = Nothing
        If Not c Is Nothing Then
            Try : c.Close() : Catch : End Try
        End If
    End Sub

    Public Sub SendDataln(ByVal strLine As String)
        Dim b() As Byte = m_Encoding.GetBytes(strLine & vbCrLf)
        m_Stream.Write(b, 0, b.Length)
    End Sub

    ''' <summary>
    ''' strEOF で終わるまで受信する。"-ERR" の行はそこで終わる。
    ''' strWriteFilePath を指定すると、応答行と終端の "." を除いたメッセージをそのファイルに書く
    ''' </summary>
    Public Sub Client_Receive(ByRef ret As String, ByVal strEOF As String, ByVal strWriteFilePath As String)
        Dim buf As New System.IO.MemoryStream
        Dim eof() As Byte = m_Encoding.GetBytes(strEOF)
        Dim chunk(8191) As Byte
        Dim n As Integer
        Do
            n = m_Stream.Read(chunk, 0, chunk.Length)
            ' A read of zero bytes means the server closed the connection, which is raised as an
            ' IOException instead of looping forever.
            If n <= 0 Then Throw New System.IO.IOException("connection closed")
            buf.Write(chunk, 0, n)
            RaiseEvent Progress(CInt(buf.Length))
        Loop Until EndsWith(buf, eof) OrElse IsErrLine(buf)

        Dim data() As Byte = buf.ToArray()
        ' ret gets the whole raw reply, including the status line and the terminator.
        ret = m_Encoding.GetString(data)
        If strWriteFilePath <> "" Then
            System.IO.File.WriteAllBytes(strWriteFilePath, MessageBytes(data, eof.Length))
        End If
    End Sub

    Private Shared Function EndsWith(ByVal buf As System.IO.MemoryStream, ByVal eof() As Byte) As Boolean
        If buf.Length < eof.Length Then Return False
        ' GetBuffer may return an array longer than the data, so the position is taken from
        ' Length, not from the array size.
        Dim b() As Byte = buf.GetBuffer()
        Dim start As Integer = CInt(buf.Length) - eof.Length
        For i As Integer = 0 To eof.Length - 1
            If b(start + i) <> eof(i) Then Return False
        Next
        Return True
    End Function

    Private Shared Function IsErrLine(ByVal buf As System.IO.MemoryStream) As Boolean
        Dim b() As Byte = buf.GetBuffer()
        ' A reply starting with "-" stops once the buffer ends in CRLF. Six bytes is "-ERR" plus
        ' CRLF, and an error reply never sends the terminator.
        Return buf.Length >= 6 AndAlso b(0) = AscW("-"c) AndAlso EndsWith(buf, New Byte() {13, 10})
    End Function

    '応答行・終端行を除き、行頭の ".." を "." に戻す
    Private Shared Function MessageBytes(ByVal data() As Byte, ByVal nEOF As Integer) As Byte()
        Dim out As New System.IO.MemoryStream
        Dim i As Integer = 0
        ' Example with the five-byte terminator CR LF . CR LF and 100 bytes of data: last is 97,
        ' so bytes 95 and 96 (the final CRLF) are kept and ".CRLF" is dropped.
        Dim last As Integer = data.Length - nEOF + 2   '最後の行の CRLF は残す
        Do While i < data.Length - 1 AndAlso Not (data(i) = 13 AndAlso data(i + 1) = 10)
            i += 1
        Loop
        ' The loop above leaves i on the first CRLF, so skipping two bytes starts at the first
        ' message line.
        i += 2
        Dim lineStart As Boolean = True
        Do While i < last
            ' At the start of a line, a doubled dot loses its first dot. The i + 1 < last check
            ' keeps the lookahead inside the message.
            If lineStart AndAlso data(i) = AscW("."c) AndAlso i + 1 < last AndAlso data(i + 1) = AscW("."c) Then i += 1
            out.WriteByte(data(i))
            lineStart = (data(i) = 10)
            i += 1
        Loop
        Return out.ToArray()
    End Function
End Class
