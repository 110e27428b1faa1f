Partial Public Class frmMain

#Region "無視メール"
    Private Sub mnuViewIgnoreMailConditional_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewIgnoreMailConditional.Click
        Dim dlg As New frmDlgIgnoreMail
        dlg.ShowDialog()
    End Sub
#End Region
End Class
