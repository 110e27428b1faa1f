Imports System.IO

''' <summary>
''' ライセンス (制限の解除) の確認。キーはカレント ディレクトリの "Lisence.dat" に平文で保存する。
''' </summary>
Module modLisence

    Private Const LISENCE_FILE As String = "Lisence.dat"

    ''' <summary>制限が解除されているか。True にできるのは正しいキーだけ (テストは自分で設定する)</summary>
    Public HasLisence As Boolean

    ''' <summary>ダイアログで入力されたキー (LisenceRegWrite が保存する)</summary>
    Public LisenceKey As String = ""

    ''' <summary>
    ''' 起動時の確認: 保存されたキーがあれば確かめる。HasLisence を返す。
    ''' </summary>
    Public Function Lisence() As Boolean
        Try
            If File.Exists(LISENCE_FILE) Then
                If IsValidLisenceKey(File.ReadAllText(LISENCE_FILE).Trim()) Then HasLisence = True
            End If
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
            '読めないキー ファイルは、ないものとして扱う (HasLisence はそのまま)
            Return HasLisence
        End Try
        Return HasLisence
    End Function

    ''' <summary>受け付けたキーを保存する</summary>
    Public Sub LisenceRegWrite()
        Try
            File.WriteAllText(LISENCE_FILE, LisenceKey)
        Catch ex As Exception
            MsgBox("ライセンス キーを保存できませんでした。" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' キーの確認。本来のキーの方式はここでは手に入らないので、どのキーも受け付けない
    ''' (常に False)。キーを作ることも、試用や日付による解除もしない。
    ''' </summary>
    Public Function IsValidLisenceKey(ByVal strKey As String) As Boolean
        Return False
    End Function

End Module
