Imports System.IO

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

'各テストを空の作業フォルダ（Account, Cache, Temp, Log がある）で動かす
Public Class WorkDir
    Implements IDisposable

    ''' <summary>
    ''' The field initializer runs before the constructor changes directories, so this holds the
    ''' directory to return to.
    ''' </summary>
    Private ReadOnly m_Old As String = Environment.CurrentDirectory
    ''' <summary>
    ''' Eight hex digits of a new GUID give each test its own folder under temp.
    ''' </summary>
    Public ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "always2-" & Guid.NewGuid().ToString("N").Substring(0, 8))

    Public Sub New()
        Directory.CreateDirectory(Dir)
        Environment.CurrentDirectory = Dir
        ' The system subfolders are created relative to the current directory, so they go inside
        ' Dir.
        CFile.CreateSystemFolder()
        ' New global managers keep settings and accounts from leaking between tests.
        g_AppSettings = New CAppSettings
        g_MailAccountManager = New CMailAccountManager
        g_IgnoreMailConditionalManager = New CIgnoreMailConditionalManager
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Only the directory is restored; the folder and its files stay on disk.
        Environment.CurrentDirectory = m_Old
    End Sub
End Class
