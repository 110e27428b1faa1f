Imports System.IO

''' <summary>
''' ListView の背景画像 (並べて表示) を設定する。
''' </summary>
Public Class CListViewBackgroundImage

    ''' <summary>
    ''' strPath の画像を背景にする。"" や読めないファイルなら背景画像を外す。
    ''' ファイルはメモリに読んでから開くので、ロックしたままにならない。
    ''' </summary>
    Public Shared Sub SetBackgroundImage(ByVal lvw As ListView, ByVal strPath As String)
        Dim img As Image = Nothing

        If strPath <> "" Then
            Try
                ' Reading all the bytes first closes the file at once. The Bitmap copy is needed
                ' because an Image from a stream depends on that stream, while the copy does not.
                Using ms As New MemoryStream(File.ReadAllBytes(strPath))
                    Using tmp As Image = Image.FromStream(ms)
                        img = New Bitmap(tmp)
                    End Using
                End Using
            Catch
                ' A missing, unreadable or non-image file ends up as Nothing, which clears the
                ' background below.
                img = Nothing
            End Try
        End If

        ' The old image is disposed only after the new one is assigned, so the ListView never
        ' holds a disposed image, and it is not disposed if it is the same object.
        Dim old As Image = lvw.BackgroundImage
        lvw.BackgroundImageTiled = True
        lvw.BackgroundImage = img
        If old IsNot Nothing AndAlso old IsNot img Then old.Dispose()
    End Sub

End Class
