''' <summary>
''' フォルダの選択ダイアログ。
''' </summary>
Public Class CFolderBrowserDialog

    ''' <summary>
    ''' hWnd のウィンドウを親にしてダイアログを出し、選ばれたフォルダを返す。キャンセルなら ""。
    ''' </summary>
    Public Shared Function Show(ByVal hWnd As IntPtr, ByVal strTitle As String) As String
        ' Control.FromHandle finds a window only if it belongs to a WinForms control. For any
        ' other handle, NativeWindow.FromHandle is tried. If both return Nothing, the dialog opens
        ' without an owner.
        Dim owner As IWin32Window = Control.FromHandle(hWnd)
        If owner Is Nothing Then owner = NativeWindow.FromHandle(hWnd)

        Using dlg As New FolderBrowserDialog()
            dlg.Description = strTitle
            Dim ret As DialogResult
            If owner Is Nothing Then
                ret = dlg.ShowDialog()
            Else
                ret = dlg.ShowDialog(owner)
            End If
            ' Only OK returns the chosen path. Every other result, not just Cancel, falls through
            ' to the empty string.
            If ret = DialogResult.OK Then Return dlg.SelectedPath
        End Using
        Return ""
    End Function

End Class
