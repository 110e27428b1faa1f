Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Drawing

Module modPopupMenu

    Const WM_SYSCOMMAND As Int32 = &H112

    Const TPM_LEFTBUTTON As Int32 = &H0
    Const TPM_RIGHTBUTTON As Int32 = &H2
    Const TPM_LEFTALIGN As Int32 = &H0
    Const TPM_CENTERALIGN As Int32 = &H4
    Const TPM_RIGHTALIGN As Int32 = &H8
    Const TPM_RETURNCMD As Int32 = &H100

    Private Declare Unicode Function TrackPopupMenu Lib "user32" ( _
ByVal hMenu As IntPtr, ByVal wFlags As Int32, ByVal x As Int32, _
ByVal y As Int32, ByVal nReserved As Int32, _
ByVal hWnd As IntPtr, ByVal lprc As Int32) As Int32

    Private Declare Unicode Function PostMessage Lib "user32" Alias _
"PostMessageA" (ByVal hWnd As IntPtr, ByVal wMsg As Int32, _
ByVal wParam As Int32, ByVal lParam As Int32) As Int32

    Private Declare Unicode Function GetCursorPos Lib "user32" _
        (ByRef lpPoint As Point) As Int32


    Public Sub PopupMenu(ByVal Item As ContextMenu, ByVal hWnd As IntPtr)
        Dim Point As New Point
        Dim ret As Int32

        ' Under Mono a ContextMenu has no handle and its items no IDs, so TrackPopupMenu cannot reach
        ' them: Mono shows the menu at the pointer itself and raises the chosen item's Click.
        If Not Type.GetType("Mono.Runtime") Is Nothing Then
            Dim ctl As Control = Control.FromHandle(hWnd)
            ' While a modal dialog has disabled the window, Mono's menu would take no click and never close.
            If ctl.Enabled Then Item.Show(ctl, ctl.PointToClient(Cursor.Position))
            Exit Sub
        End If

        ' GetCursorPos gives screen coordinates, which TrackPopupMenu expects.
        GetCursorPos(Point)

        ' TPM_RETURNCMD makes the call return the chosen item's ID, or 0 if the menu is dismissed,
        ' instead of sending WM_COMMAND.
        ret = TrackPopupMenu(Item.Handle, TPM_LEFTALIGN Or _
            TPM_RIGHTBUTTON Or TPM_RETURNCMD, Point.X, Point.Y, 0, hWnd, 0)

        ' The result is posted even when it is 0. The window receives it as the wParam of
        ' WM_SYSCOMMAND.
        PostMessage(hWnd, WM_SYSCOMMAND, ret, 0)

    End Sub
End Module
