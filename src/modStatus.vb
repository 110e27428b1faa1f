''' <summary>
''' Writes status text and timestamped log lines to the main form. OnFormThread first moves any call
''' from another thread onto the form's thread, and errors while updating the controls are ignored.
''' </summary>
Module modStatus

    Public Sub StatusInfo(ByVal s As String)
        Try
            If OnFormThread(AddressOf StatusInfo, s) Then Exit Sub
            g_MainForm.StatusBar1.Panels(0).Text = s
        Catch
        End Try
    End Sub

    Public Sub StatusSecondInfo(ByVal s As String)
        Try
            If OnFormThread(AddressOf StatusSecondInfo, s) Then Exit Sub
            g_MainForm.StatusBar1.Panels(1).Text = s
        Catch
        End Try
    End Sub

    Public Sub Info(ByVal s As String)
        Dim i As Integer
        Dim ss As String
        Try
            If OnFormThread(AddressOf Info, s) Then Exit Sub
            ' Each line of s gets its own "hh:mm:ss | " prefix and a CRLF, and all of them are
            ' appended in one call.
            Dim astr() = Split(s, vbCrLf)
            For i = 0 To astr.Length - 1
                Dim a(4) As String
                a(0) = ss
                a(1) = Format(Now, "hh:mm:ss")
                a(2) = " | "
                a(3) = astr(i)
                a(4) = vbCrLf
                ss = Join(a, "")
            Next

            If g_MainForm.RichTextBox1.Focus Then g_MainForm.RichTextBox1.SelectionStart = g_MainForm.RichTextBox1.Text.Length
            g_MainForm.RichTextBox1.AppendText(ss)
            If g_MainForm.RichTextBox1.Focus Then g_MainForm.RichTextBox1.Update()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' POP スレッドからの呼び出しはメインフォームのスレッドで行う（Mono は別スレッドからの描画で止まる）
    ''' </summary>
    Private Function OnFormThread(ByVal proc As Action(Of String), ByVal s As String) As Boolean
        ' False lets the caller update the controls itself; otherwise the same sub runs again on
        ' the form thread through Invoke, and the caller exits.
        If g_MainForm Is Nothing OrElse Not g_MainForm.InvokeRequired Then Return False
        g_MainForm.Invoke(proc, s)
        Return True
    End Function

    Public Sub InfoErr(ByVal s As String)
        Info("Error " + s)
    End Sub


End Module
