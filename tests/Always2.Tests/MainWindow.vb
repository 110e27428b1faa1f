Imports System.IO

'ライセンスの後ろで（テスト自身が HasLisence を立てて）frmMain を開く
Public Class MainWindow
    Implements IDisposable

    Public ReadOnly Work As WorkDir
    Public Form As frmMain

    'work を渡すと、その作業フォルダに前回保存されたもので起動する
    Public Sub New(Optional ByVal server As Dovecot = Nothing, Optional ByVal strSettings As String = "", Optional ByVal work As WorkDir = Nothing, Optional ByVal bLisence As Boolean = True, Optional ByVal accounts() As CMailAccountManager.CMailAccount = Nothing)
        ' The flag is set before frmMain is constructed, so the licence check in the form sees the
        ' value this test chose.
        modLisence.HasLisence = bLisence
        '初回起動の manifest コピーと再起動は済んだものとする
        File.WriteAllText(Application.StartupPath & "\always" & Replace(Application.ProductVersion, ".", "") & ".exe.manifest", "")
        If work Is Nothing Then
            ' A new WorkDir makes an empty folder, moves the current directory into it and resets
            ' the global managers, so the relative paths below land inside that folder.
            Me.Work = New WorkDir
            ' If a server is given without an account list, the server's single account is used.
            If accounts Is Nothing AndAlso Not server Is Nothing Then accounts = {server.Account()}
            ' The upper bound of -1 makes the loop run zero times when there are no accounts, so
            ' the app starts with an empty Account folder.
            For i As Integer = 0 To If(accounts Is Nothing, -1, accounts.Length - 1)
                ' The password is encrypted in place on the caller's account object before saving.
                ' The form's load path decrypts it again, which StartTests checks against
                ' Dovecot.Password.
                accounts(i).Password = EncryptString(accounts(i).Password, "ENCRYPTION_KEY_PLACEHOLDER")
                ' Files are numbered from 1, so the first account goes to MailAccount_1.dat.
                SaveMailAccount_Version2("Account\MailAccount_" & (i + 1) & ".dat", accounts(i))
            Next
            'ショートカット作成の確認は済み、起動時は最小化しない
            File.WriteAllText("app-settings.dat", "CreatedShortcutFileVersion=99" & vbCrLf & "Startup_Minimized=False" & vbCrLf & strSettings)
        Else
            Me.Work = work
            ' The WorkDir constructor does not run again here, so the global managers keep
            ' whatever the caller left in them. StartTests resets the account manager itself
            ' before reusing a folder.
            Environment.CurrentDirectory = work.Dir
        End If
        Form = New frmMain
        Form.Show()
        ' This gives the form's load and shown handlers about 300 ms to run before the test
        ' continues.
        Pump(300)
    End Sub

    'メッセージを処理しながら待つ（until が True になるか ms が過ぎるまで）
    Public Shared Function Pump(ByVal ms As Integer, Optional ByVal until As Func(Of Boolean) = Nothing) As Boolean
        ' Polls about every 20 ms while pumping messages. With no condition it always returns True
        ' after the wait, so Pump(300) is a plain pumped delay.
        Dim t As Integer = Environment.TickCount
        Do While Environment.TickCount - t < ms
            Application.DoEvents()
            If Not until Is Nothing AndAlso until() Then Return True
            Threading.Thread.Sleep(20)
        Loop
        ' After a timeout, the result is the condition's final value, so a condition that turns
        ' true during the last sleep still counts.
        Return until Is Nothing OrElse until()
    End Function

    'メニューを選び、POP スレッドのコマンドが終わるまで待つ
    Public Sub Run(ByVal menu As MenuItem, Optional ByVal ms As Integer = 20000)
        ' Clearing the panel first means only a status text written by this command can satisfy
        ' the wait below.
        Form.StatusBar1.Panels(0).Text = ""
        menu.PerformClick()
        Assert.True(Pump(ms, Function() Form.StatusBar1.Panels(0).Text.Contains("メール")), "the command did not end: " & Form.RichTextBox1.Text)
        'POP スレッドが次のコマンドを待つ（Suspend する）まで
        Dim th As Threading.Thread = CType(GetType(frmMain).GetField("m_Thread_POP", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Form), Threading.Thread)
        Pump(ms, Function() (th.ThreadState And Threading.ThreadState.Suspended) <> 0)
    End Sub

    '一覧の列（キー）の値
    Public Shared Function Column(ByVal lvw As ListView, ByVal strKey As String) As String()
        ' The last column whose key matches wins. A key that matches no column leaves n at -1, and
        ' any row then makes the SubItems indexer throw.
        Dim n As Integer = -1
        For i As Integer = 0 To lvw.Columns.Count - 1
            If ConvColumn_NameToKey(lvw.Columns(i).Text) = strKey Then n = i
        Next
        Dim ret As New List(Of String)
        For Each item As ListViewItem In lvw.Items
            ret.Add(item.SubItems(n).Text)
        Next
        Return ret.ToArray()
    End Function

    'タスクトレイのアイコン（stand-in に渡る内容）
    Public ReadOnly Property NotifyIcon As CNotifyIcon
        Get
            ' NotifyIcon1 is a non-public instance property of frmMain, read by reflection.
            Return CType(GetType(frmMain).GetProperty("NotifyIcon1", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Form), CNotifyIcon)
        End Get
    End Property

    '終了（ファイル -> 終了）
    Public Sub Dispose() Implements IDisposable.Dispose
        ' A form that has already closed itself, such as after a refused licence, is not sent the
        ' Exit menu click.
        If Not Form.IsDisposed Then Form.mnuFileExit.PerformClick()
        Pump(2000, Function() Form.IsDisposed)
        ' WorkDir.Dispose only restores the previous current directory, so the folder survives and
        ' can be passed to a later MainWindow.
        Work.Dispose()
    End Sub
End Class
