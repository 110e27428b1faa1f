Imports System.IO

'PATH の先頭に置く偽のプログラム（xdg-open とメーラー）。呼ばれると「名前 引数」を args.txt に書く
Public Class FakePrograms
    Implements IDisposable

    Public ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "always2-programs-" & Guid.NewGuid().ToString("N").Substring(0, 8))
    ''' <summary>
    ''' PATH as it was at construction, restored by Dispose.
    ''' </summary>
    Private ReadOnly m_PATH As String = Environment.GetEnvironmentVariable("PATH")

    Public Sub New()
        Directory.CreateDirectory(Dir)
        Add("xdg-open")
        ' Prepending makes the fakes shadow the real programs for processes started afterwards.
        Environment.SetEnvironmentVariable("PATH", Dir & ":" & m_PATH)
    End Sub

    Public Function Add(ByVal strName As String) As String
        Dim strPath As String = Path.Combine(Dir, strName)
        ' The script appends one "name args" line to args.txt in the same directory.
        File.WriteAllText(strPath, "#!/bin/sh" & vbLf & "echo """ & strName & " $*"" >> " & Dir & "/args.txt" & vbLf)
        ' Waits for chmod so the script is executable when the path is returned.
        Process.Start("chmod", "+x " & strPath).WaitForExit()
        Return strPath
    End Function

    'n 回呼ばれるまで待ち、それまでの呼び出し
    Public Function Calls(ByVal n As Integer) As String()
        Dim strArgs As String = Path.Combine(Dir, "args.txt")
        ' Waits until at least n lines exist or 5000 runs out; returns what is there, or an empty
        ' array if there were no calls.
        MainWindow.Pump(5000, Function() File.Exists(strArgs) AndAlso File.ReadAllLines(strArgs).Length >= n)
        Return If(File.Exists(strArgs), File.ReadAllLines(strArgs), New String() {})
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("PATH", m_PATH)
    End Sub
End Class
