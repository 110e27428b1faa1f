''' <summary>
''' Wraps one file at a time behind Boolean-returning calls: Open picks a binary FileStream, a text
''' reader or a text writer by access mode, and the read and write methods use whichever of those
''' fields Open filled. Failures, including calling a method whose stream Open did not create, are
''' caught and reported as False. Close shuts and clears all three, so the instance can be opened
''' again. Two shared helpers call the main form's defdir and create the working folders.
''' </summary>
Public Class CFile

    Public Enum ENUM_ACCESS_MODE
        TEXT_READ = 0
        TEXT_WRITE = 1
        TEXT_APPEND = 2
        BINARY_READ = 3
        BINARY_WRITE = 4
    End Enum
    ''' <summary>
    ''' Values are Windows code page numbers, passed straight to Encoding.GetEncoding by Open.
    ''' </summary>
    Public Enum ENUM_ENCODING_NAME
        SHIFT_JIS = 932
        EUC_JP = 20932
        US_ASCII = 20127
        ISO2022JP_JIS = 50220
        UTF7 = 65000
        UTF8 = 65001
    End Enum

    Private m_StreamWriter As System.IO.StreamWriter
    Private m_StreamReader As System.IO.StreamReader
    Private m_Stream As System.IO.FileStream
    Private m_FileName As String

    ''' <summary>
    ''' Open sets only the field for the chosen mode and leaves the other two as they were;
    ''' TEXT_WRITE truncates, TEXT_APPEND adds to the end, and BINARY_WRITE creates or overwrites.
    ''' </summary>
    Public Function Open(ByVal strPath As String, ByVal nAccessMode As ENUM_ACCESS_MODE, Optional ByVal nTextEncode As ENUM_ENCODING_NAME = ENUM_ENCODING_NAME.SHIFT_JIS) As Boolean
        m_FileName = strPath
        Try
            Select Case nAccessMode
                Case ENUM_ACCESS_MODE.BINARY_READ
                    m_Stream = New System.IO.FileStream(strPath, IO.FileMode.Open, IO.FileAccess.Read)
                Case ENUM_ACCESS_MODE.TEXT_READ
                    m_StreamReader = New System.IO.StreamReader(strPath, System.Text.Encoding.GetEncoding(nTextEncode))
                Case ENUM_ACCESS_MODE.BINARY_WRITE
                    m_Stream = New System.IO.FileStream(strPath, IO.FileMode.Create, IO.FileAccess.Write)
                Case ENUM_ACCESS_MODE.TEXT_WRITE
                    m_StreamWriter = New System.IO.StreamWriter(strPath, False, System.Text.Encoding.GetEncoding(nTextEncode))
                Case ENUM_ACCESS_MODE.TEXT_APPEND
                    m_StreamWriter = New System.IO.StreamWriter(strPath, True, System.Text.Encoding.GetEncoding(nTextEncode))
                Case Else
                    Return False
            End Select
        Catch
            Return False
        End Try
        Return True
    End Function

    Public Function BinaryReadAll(ByRef ret_Binary() As Byte) As Boolean
        Try
            ' The upper bound is Length minus one, so the buffer holds exactly the file's bytes
            ' and a zero-length file gives an empty array.
            ReDim ret_Binary(m_Stream.Length - 1)
            m_Stream.Read(ret_Binary, 0, ret_Binary.Length)
        Catch
            Return False
        End Try
        Return True
    End Function
    Public Function BinaryWriteAll(ByRef bytBinary() As Byte) As Boolean
        Try
            m_Stream.Write(bytBinary, 0, bytBinary.Length)
        Catch
            Return False
        End Try
        Return True
    End Function

    Public Function TextWriteln(ByVal strText As String) As Boolean
        Return TextWrite(strText & vbCrLf)
    End Function
    Public Function TextWrite(ByVal strText As String) As Boolean
        Try
            m_StreamWriter.Write(strText)
        Catch
            Return False
        End Try
        Return True
    End Function
    Public Function TextReadAll(ByRef ret_Text As String) As Boolean
        Try
            ret_Text = m_StreamReader.ReadToEnd()
        Catch
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' False covers both end of file, where ReadLine returns Nothing, and a read error.
    ''' </summary>
    Public Function TextReadLine(ByRef ret_Text As String) As Boolean
        Try
            ret_Text = m_StreamReader.ReadLine()
        Catch
            Return False
        End Try
        If ret_Text Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Gathers lines up to the first one equal to strEnd, each followed by CRLF, leaving the
    ''' terminator out: lines "a", "b", "." with strEnd "." give "a" CRLF "b" CRLF. If the
    ''' terminator is the first line, ret_Text is Nothing yet the result is True; end of file before
    ''' a terminator sets it to Nothing and returns False.
    ''' </summary>
    Public Function TextReadTo(ByVal strEnd As String, ByRef ret_Text As String) As Boolean
        Dim strBuf, strLine As String
        ret_Text = ""
        Try
            While True
                strLine = m_StreamReader.ReadLine()
                If strLine Is Nothing Then
                    If ret_Text = "" Then
                        ret_Text = Nothing
                        Exit While
                    Else
                        'GO TO SUCCESSED
                        Return True
                    End If
                Else
                    If strLine = strEnd Then
                        ret_Text = strBuf
                        Return True
                    Else
                        strBuf = strBuf & strLine & vbCrLf
                    End If
                End If
            End While
        Catch
        End Try
        Return False
    End Function
    Public Function BinaryWriteAppend(ByRef bytAppend() As Byte) As Boolean
        Try
            m_Stream.Write(bytAppend, 0, bytAppend.Length)
        Catch
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Each Close has its own Try because usually only one field is set and the others are Nothing.
    ''' </summary>
    Public Sub Close()
        Try
            m_StreamWriter.Close()
        Catch : End Try
        Try
            m_StreamReader.Close()
        Catch : End Try
        Try
            m_Stream.Close()
        Catch : End Try
        m_StreamWriter = Nothing
        m_StreamReader = Nothing
        m_Stream = Nothing
    End Sub
    Public Shared Sub DefaultDirectory()
        g_MainForm.defdir()
    End Sub
    ''' <summary>
    ''' Folders are made relative to the current directory; MkDir raises an error when one already
    ''' exists, which is ignored so each folder is tried independently.
    ''' </summary>
    Public Shared Sub CreateSystemFolder()
        Try
            MkDir("Account")
        Catch : End Try
        Try
            MkDir("Cache")
        Catch : End Try
        Try
            MkDir("Temp")
        Catch : End Try
        Try
            MkDir("Log")
        Catch : End Try
    End Sub
End Class
