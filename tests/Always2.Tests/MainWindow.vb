Imports System.IO

'ライセンスの後ろで（テスト自身が HasLisence を立てて）frmMain を開く
Public Class MainWindow
    Implements IDisposable

    Public ReadOnly Work As WorkDir
    Public Form As frmMain

    'work を渡すと、その作業フォルダに前回保存されたもので起動する
    Public Sub New(Optional ByVal server As Dovecot = Nothing, Optional ByVal strSettings As String = "", Optional ByVal work As WorkDir = Nothing, Optional ByVal bLisence As Boolean = True)
        modLisence.HasLisence = bLisence
        '初回起動の manifest コピーと再起動は済んだものとする
        File.WriteAllText(Application.StartupPath & "\always" & Replace(Application.ProductVersion, ".", "") & ".exe.manifest", "")
        If work Is Nothing Then
            Me.Work = New WorkDir
            If Not server Is Nothing Then
                Dim acc As CMailAccountManager.CMailAccount = server.Account()
                acc.Password = EncryptString(acc.Password, "ENCRYPTION_KEY_PLACEHOLDER")
                SaveMailAccount_Version2("Account\MailAccount_1.dat", acc)
            End If
            'ショートカット作成の確認は済み、起動時は最小化しない
            File.WriteAllText("app-settings.dat", "CreatedShortcutFileVersion=99" & vbCrLf & "Startup_Minimized=False" & vbCrLf & strSettings)
        Else
            Me.Work = work
            Environment.CurrentDirectory = work.Dir
        End If
        Form = New frmMain
        Form.Show()
        Pump(300)
    End Sub

    'メッセージを処理しながら待つ（until が True になるか ms が過ぎるまで）
    Public Shared Function Pump(ByVal ms As Integer, Optional ByVal until As Func(Of Boolean) = Nothing) As Boolean
        Dim t As Integer = Environment.TickCount
        Do While Environment.TickCount - t < ms
            Application.DoEvents()
            If Not until Is Nothing AndAlso until() Then Return True
            Threading.Thread.Sleep(20)
        Loop
        Return until Is Nothing OrElse until()
    End Function

    '終了（ファイル -> 終了）
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Form.IsDisposed Then Form.mnuFileExit.PerformClick()
        Pump(2000, Function() Form.IsDisposed)
        Work.Dispose()
    End Sub
End Class
