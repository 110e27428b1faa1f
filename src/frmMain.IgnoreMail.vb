Partial Public Class frmMain

#Region "無視メール"
    ''' <summary>
    ''' Handles the ignore-mail item on the View menu, which is also bound to Ctrl+G.
    ''' </summary>
    Private Sub mnuViewIgnoreMailConditional_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewIgnoreMailConditional.Click
        'Mono はファイナライザで破棄すると落ちるので、閉じたら破棄する
        Using dlg As New frmDlgIgnoreMail
            ' ShowDialog blocks until the dialog closes, and its DialogResult is ignored here.
            dlg.ShowDialog()
        End Using
    End Sub
#End Region
End Class
