Imports System.IO

''' <summary>
''' Windows の stand-in（libalways2win32.so）が stderr に書く行を読む。テストの間 stderr はファイルに向ける
''' </summary>
Public Module StandIn
    Private Declare Function open Lib "libc" (ByVal path As String, ByVal flags As Integer, ByVal mode As Integer) As Integer
    Private Declare Function dup2 Lib "libc" (ByVal oldfd As Integer, ByVal newfd As Integer) As Integer
    ''' <summary>
    ''' The process id keeps each run's log separate in the temp folder.
    ''' </summary>
    Private ReadOnly m_Path As String = Path.Combine(Path.GetTempPath(), "always2-standin-" & Process.GetCurrentProcess().Id & ".log")

    Public Sub Capture()
        ' After dup2, file descriptor 2 points at the log, so native writes to stderr append
        ' there. The log is truncated on each Capture.
        dup2(open(m_Path, &H241, &H1A4), 2)     'O_WRONLY|O_CREAT|O_TRUNC, 0644
    End Sub

    'action の間に stand-in が書いた行
    Public Function Lines(ByVal action As Action) As String
        ' Only bytes written after this length is taken are returned. For example, with a 120-byte
        ' log and an action that writes 30 bytes, the seek skips 120 and returns those 30 as one
        ' string.
        Dim n As Long = New FileInfo(m_Path).Length
        action()
        ' Read-write sharing is needed because descriptor 2 still holds the file open for writing.
        Using f As New FileStream(m_Path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            f.Seek(n, SeekOrigin.Begin)
            Return New StreamReader(f).ReadToEnd()
        End Using
    End Function
End Module
