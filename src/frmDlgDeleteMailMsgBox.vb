''' <summary>
''' Confirmation box: the caller sets a short label and a longer text body through SetShortText and
''' SetLongText before showing it. The first button closes it with Yes and the second with Cancel,
''' which the caller reads from DialogResult.
''' </summary>
Public Class frmDlgDeleteMailMsgBox

    Private Sub frmDlgDeleteMailMsgBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Public Sub SetLongText(ByVal strText As String)
        txtLongText.Text = strText
    End Sub

    Public Sub SetShortText(ByVal strText As String)
        lblShortText.Text = strText
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
