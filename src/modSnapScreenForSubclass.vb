Module modSnapScreenForSubclass
    ''' <summary>
    ''' Snap distance in pixels on each axis.
    ''' </summary>
    Private Const SNAPSCREEN_WIDTH As Integer = 15

    ''' <summary>
    ''' This is module-level, so every form that uses SnapScreen shares it. It adds up movement
    ''' while the form is held at an edge.
    ''' </summary>
    Private offset As Point

    Public Declare Unicode Sub CopyMemory Lib "kernel32" Alias "RtlMoveMemory" _
        (ByVal Destination As IntPtr, ByVal Source As IntPtr, ByVal Length As Integer)

    ''' <summary>
    ''' メッセージ WM_MOVING 用のプロシジャ
    ''' </summary>
    ''' <param name="m">メッセージ</param>
    ''' <remarks>
    ''' このプロシジャは、コントロールからサブクラス化により呼ばれます。
    ''' このプロシジャは、mには変更を加えません。
    ''' </remarks>
    Public Sub SnapScreen(ByVal o As Object, ByVal m As System.Windows.Forms.Message)
        Dim fW As Integer
        Dim fH As Integer
        fW = CType(o, System.Windows.Forms.Form).Width
        fH = CType(o, System.Windows.Forms.Form).Height


        ' フォームの座標と大きさのデータを得ます。
        Dim nSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf( _
            GetType(CAppSettings.RECT))
        Dim ptr As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(nSize)
        ' During WM_MOVING, LParam points to the proposed window RECT. It is copied out here and
        ' written back at the end.
        CopyMemory(ptr, m.LParam, nSize)
        Dim frmRect As CAppSettings.RECT = CType( _
            System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, GetType(CAppSettings.RECT)), _
            CAppSettings.RECT)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)

        ' モニタの作業領域の座標と大きさを得ます。
        Dim scnRect As Rectangle = Screen.PrimaryScreen.WorkingArea

        ' Only the primary screen's working area is used. Like the window RECT, its Width and
        ' Height hold the right and bottom edges.
        Dim scnRect2 As CAppSettings.RECT
        scnRect2.Left = scnRect.Left
        scnRect2.Top = scnRect.Top
        scnRect2.Width = scnRect.Right
        scnRect2.Height = scnRect.Bottom

        ' フォームの座標と大きさを変更します。
        ' (1)左端が近づいていた場合は左端にくっつけます。
        If frmRect.Left <= scnRect2.Left + SNAPSCREEN_WIDTH And frmRect.Left >= scnRect2.Left - SNAPSCREEN_WIDTH Then
            ' While Left stays within 15 of the edge, each move adds its distance from the edge to
            ' offset.X and the form is held at the edge. Once the total reaches 15, the form is
            ' released 15 from the edge.
            offset.X += frmRect.Left - scnRect2.Left
            frmRect.Left = scnRect2.Left
            If offset.X >= SNAPSCREEN_WIDTH Then
                offset.X = 0
                frmRect.Left = scnRect2.Left + SNAPSCREEN_WIDTH
            End If
        ElseIf frmRect.Width >= scnRect2.Width - SNAPSCREEN_WIDTH And frmRect.Width <= scnRect2.Width + SNAPSCREEN_WIDTH Then
            ' (2)右端が近づいていた場合は右端にくっつけます。
            offset.X += scnRect2.Width - frmRect.Width

            ' The form's current width fW positions it, not the width in the proposed rectangle.
            frmRect.Left = scnRect2.Width - fW

            If offset.X >= SNAPSCREEN_WIDTH Then
                offset.X = 0
                frmRect.Left = scnRect2.Width - fW - SNAPSCREEN_WIDTH
            End If
        End If
        ' (3)上端が近づいていた場合は上端にくっつけます。
        If frmRect.Top <= scnRect2.Top + SNAPSCREEN_WIDTH And frmRect.Top >= scnRect2.Top - SNAPSCREEN_WIDTH Then
            offset.Y += (frmRect.Top - scnRect2.Top)
            frmRect.Top = scnRect2.Top
            If offset.Y >= SNAPSCREEN_WIDTH Then
                offset.Y = 0
                frmRect.Top = scnRect2.Top + SNAPSCREEN_WIDTH
            End If
        ElseIf frmRect.Height >= scnRect2.Height - SNAPSCREEN_WIDTH And frmRect.Height <= scnRect2.Height + SNAPSCREEN_WIDTH Then
            ' (4)下端が近づいていた場合は下端にくっつけます。
            offset.Y += scnRect2.Height - frmRect.Height
            frmRect.Top = scnRect2.Height - fH
            If offset.Y >= SNAPSCREEN_WIDTH Then
                offset.Y = 0
                frmRect.Top = scnRect2.Height - fH - SNAPSCREEN_WIDTH
            End If
        End If

        ' フォームの幅と高さを変更できるようにします。
        '(5)右サイズ変更は常に行います。
        frmRect.Width = frmRect.Left + fW
        '(6)下サイズ変更は常に行います。
        frmRect.Height = frmRect.Top + fH

        ' Windows reads the adjusted rectangle back from LParam.
        System.Runtime.InteropServices.Marshal.StructureToPtr(frmRect, m.LParam, True)
    End Sub
End Module
