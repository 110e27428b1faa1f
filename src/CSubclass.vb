''' <summary>
''' ウィンドウをサブクラス化し、元のウィンドウ プロシージャが処理した後の各メッセージを
''' WindowProcedure イベントで知らせる。
''' </summary>
Public Class CSubclass
    Inherits NativeWindow

    Public Event WindowProcedure(ByRef m As Message)

    Public Sub New(ByVal hWnd As IntPtr)
        ' After AssignHandle, messages for hWnd pass through WndProc below.
        Me.AssignHandle(hWnd)
        'Mono は破棄された窓からサブクラスを外さず、Control.FromHandle がこれを返して落ちるので、自分で外す
        AddHandler Control.FromHandle(hWnd).HandleDestroyed, Sub() Me.ReleaseHandle()
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        ' The original procedure runs first, so handlers see its m.Result and, through ByRef, can
        ' replace it.
        MyBase.WndProc(m)
        RaiseEvent WindowProcedure(m)
    End Sub

End Class
