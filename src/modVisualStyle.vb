''' <summary>
''' Gives tab pages the light control color when a visual theme is active, then focuses the selected
''' page. IsVisualStyle reports False when the theme check throws.
''' </summary>
Module modVisualStyle
    Private Declare Function IsThemeActive Lib "uxtheme" () As Boolean

    ''' <summary>
    ''' タブコントロールにXPスタイルを与える
    ''' </summary>
    Public Sub VisualStyleTabControl(ByVal tbc As TabControl)
        ' XPスタイルが有効になっている場合にコントロールの色を与えます。
        If (IsVisualStyle()) Then
            For i As Integer = 0 To tbc.TabPages.Count - 1
                tbc.TabPages.Item(i).BackColor = _
                    System.Drawing.SystemColors.ControlLightLight
            Next i
        End If

        tbc.TabPages.Item(tbc.SelectedIndex).Focus()
    End Sub

    ' 関数の目的：ビジュアルスタイルが有効になっているかどうか調べます。 
    Public Function IsVisualStyle() As Boolean
        ' The function's value stays False if the uxtheme call fails.
        Try
            IsVisualStyle = IsThemeActive()
        Catch ex As Exception
        End Try
    End Function

End Module
