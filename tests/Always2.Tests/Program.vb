Imports Xunit.Runners

''' <summary>
''' テストを動かす exe。Application.StartupPath がこのフォルダ（Resource\ があるところ）になるように、
''' プログラム本体と同じく exe として起動する。引数はテストクラス名（省略するとすべて）
''' </summary>
Module Program
    ''' <summary>
    ''' libc's _exit ends the process at once without running finalizers or other shutdown code.
    ''' </summary>
    Private Declare Sub _exit Lib "libc" (ByVal status As Integer)
    Private ReadOnly m_Done As New Threading.ManualResetEvent(False)
    ''' <summary>
    ''' The runner callbacks update these counts with Interlocked, so they are not assumed to run on
    ''' the main thread.
    ''' </summary>
    Private m_Passed, m_Failed As Integer

    Function Main(ByVal args() As String) As Integer
        ' stderr is redirected before any test runs, so everything the native library writes
        ' during the run goes to the log.
        StandIn.Capture()
        ' Running without an AppDomain keeps the tests in this exe, so Application.StartupPath is
        ' this folder.
        Using runner As AssemblyRunner = AssemblyRunner.WithoutAppDomain(GetType(Program).Assembly.Location)
            runner.OnTestStarting = Sub(i) Console.WriteLine("TEST " & i.TestDisplayName)
            runner.OnTestPassed = Sub(i) Threading.Interlocked.Increment(m_Passed)
            runner.OnTestFailed = Sub(i)
                                      Threading.Interlocked.Increment(m_Failed)
                                      Console.WriteLine("FAIL " & i.TestDisplayName & vbLf & i.ExceptionMessage & vbLf & i.ExceptionStackTrace)
                                  End Sub
            runner.OnExecutionComplete = Sub(i) m_Done.Set()
            ' An argument runs only the named class inside the Always2.Tests namespace; no
            ' argument runs all classes. Tests run one at a time because they share the current
            ' directory and the global managers.
            runner.Start(If(args.Length > 0, "Always2.Tests." & args(0), Nothing), parallel:=False)
            m_Done.WaitOne()
            ' The runner is disposed only after it reports Idle, not just after the completion
            ' event.
            Do While runner.Status <> AssemblyRunnerStatus.Idle
                Threading.Thread.Sleep(50)
            Loop
        End Using
        Console.WriteLine(m_Passed & " passed, " & m_Failed & " failed")
        Console.Out.Flush()
        '終了時のファイナライザ（Mono で閉じたプレビューを破棄すると落ちる）を待たずに終える
        _exit(If(m_Failed = 0 AndAlso m_Passed > 0, 0, 1))
        Return 1
    End Function
End Module
