''' <summary>
''' Lets the user build the main window's toolbar by copying entries from a list of every known
''' button name into an ordered list of chosen buttons. Both lists share the main form's image list,
''' and each item's image index doubles as its button index, so the chosen order is carried in
''' ImageIndex alone. On load the chosen list is filled from the saved settings array. Add, Remove,
''' Up and Down edit that list around its focused item, OK writes the indexes back into the array,
''' and Cancel leaves the array untouched.
''' </summary>
Public Class frmDlgEditToolbarButton

    Private Sub frmDlgEditToolbarButton_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        lvwSrc.SmallImageList = g_MainForm.ImageList1
        lvwSrc.View = View.Details
        lvwSrc.Columns.Add("", 140, HorizontalAlignment.Left)
        lvwSrc.LabelEdit = False
        lvwSrc.FullRowSelect = True
        lvwSrc.HeaderStyle = ColumnHeaderStyle.None
        lvwSrc.HideSelection = False

        lvwDest.SmallImageList = g_MainForm.ImageList1
        lvwDest.View = View.Details
        lvwDest.Columns.Add("", 140, HorizontalAlignment.Left)
        lvwDest.LabelEdit = False
        lvwDest.FullRowSelect = True
        lvwDest.HeaderStyle = ColumnHeaderStyle.None
        lvwDest.HideSelection = False

        Dim lngIndex As Integer
        Dim intImage As Integer
        Dim strText As String
        For lngIndex = 0 To g_MainForm.g_ToolbarButtonNames.Length - 1
            intImage = lngIndex
            strText = g_MainForm.g_ToolbarButtonNames(lngIndex)
            ' An empty name marks a separator, added with no image, so its ImageIndex stays -1.
            If strText = "" Then
                strText = "(区切り)"
                lvwSrc.Items.Add(strText)
            Else
                lvwSrc.Items.Add(strText, intImage)
            End If
        Next

        ' Each saved entry is a button index that is mapped back to its name.
        For lngIndex = 0 To g_AppSettings.MainWindow_Toolbar_Buttons.Length - 1

            Try
                intImage = g_AppSettings.MainWindow_Toolbar_Buttons(lngIndex)
                strText = g_MainForm.g_ToolbarButtonNames(intImage)
            Catch
                ' A saved index with no button name is left out.
                Continue For
            End Try
            If strText = "" Then
                strText = "(区切り)"
                lvwDest.Items.Add(strText)
            Else
                lvwDest.Items.Add(strText, intImage)
            End If

        Next

        btnRemove.Enabled = (lvwDest.Items.Count <> 0)
        ' Add, Up and Down stay off until a mouse click lets UpdateButtonStates() see a selected item.
        btnAdd.Enabled = False
        btnUp.Enabled = False
        btnDown.Enabled = False

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim lngIndex As Integer
        Dim intValue As Integer

        ' The saved array is rebuilt to match the list's length, so an empty list gives an empty
        ' array.
        ReDim g_AppSettings.MainWindow_Toolbar_Buttons(lvwDest.Items.Count - 1)
        For lngIndex = 0 To lvwDest.Items.Count - 1
            intValue = lvwDest.Items(lngIndex).ImageIndex
            ' Separators carry no image (ImageIndex -1), so they are stored as 0.
            If intValue <= 0 Then
                intValue = 0
            End If
            g_AppSettings.MainWindow_Toolbar_Buttons(lngIndex) = intValue
        Next

        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        If lvwSrc.FocusedItem Is Nothing Then
            Exit Sub
        End If

        Try
            Dim Index As Integer
            Dim intImage As Integer
            Dim itm As ListViewItem
            Index = lvwSrc.FocusedItem.Index
            intImage = lvwSrc.FocusedItem.ImageIndex

            ' An empty destination list just receives the item at its end. If it has items but
            ' none is focused, FocusedItem.Index below throws, the error is swallowed, and nothing
            ' is added.
            If lvwDest.FocusedItem Is Nothing AndAlso lvwDest.Items.Count = 0 Then
                lvwDest.Items.Add(lvwSrc.FocusedItem.Text, intImage)
                Exit Sub
            End If

            ' The new item goes right after the focused one: with the focus on item 2, it lands at
            ' index 3.
            itm = lvwDest.Items.Insert(lvwDest.FocusedItem.Index + 1, lvwSrc.FocusedItem.Text, intImage)
        Catch

        End Try

    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        If lvwDest.FocusedItem Is Nothing Then
            Exit Sub
        End If
        Try
            ' After the removal the list may move the focus to a neighbouring item. If it has
            ' nothing focused, the next lines throw inside the Try and are ignored.
            lvwDest.FocusedItem.Remove()
            btnRemove.Enabled = (lvwDest.Items.Count <> 0)
            If btnRemove.Enabled Then
                lvwDest.FocusedItem.Selected = True
            End If
        Catch

        End Try
    End Sub

    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        If lvwDest.FocusedItem Is Nothing Then
            Exit Sub
        End If
        If lvwDest.Items.Count <= 1 Then
            Exit Sub
        End If
        If lvwDest.FocusedItem.Index = 0 Then
            Exit Sub
        End If

        Try
            Dim Index As Integer
            Dim intImage As Integer
            Index = lvwDest.FocusedItem.Index
            intImage = lvwDest.FocusedItem.ImageIndex
            ' The move works by copy and delete. With the focus on index 3, a copy goes in at 2,
            ' the original shifts to 4 and is removed at Index + 1, and the focus follows the copy
            ' at 2.
            lvwDest.Items.Insert(Index - 1, lvwDest.FocusedItem.Text, intImage)
            lvwDest.Items.RemoveAt(Index + 1)
            lvwDest.Items(Index - 1).Focused = True
        Catch

        End Try

    End Sub

    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click
        If lvwDest.FocusedItem Is Nothing Then
            Exit Sub
        End If
        If lvwDest.Items.Count <= 1 Then
            Exit Sub
        End If
        If lvwDest.FocusedItem.Index = lvwDest.Items.Count - 1 Then
            Exit Sub
        End If

        Try
            Dim Index As Integer
            Dim intImage As Integer
            Index = lvwDest.FocusedItem.Index
            intImage = lvwDest.FocusedItem.ImageIndex
            ' With the focus on index 3, a copy goes in at 5. Removing the original at 3 shifts
            ' the copy to 4, which is Index + 1.
            lvwDest.Items.Insert(Index + 2, lvwDest.FocusedItem.Text, intImage)
            lvwDest.Items.RemoveAt(Index)
            lvwDest.Items(Index + 1).Focused = True
        Catch

        End Try
    End Sub

    Public Sub UpdateButtonStates()
        Dim destEnabled As Boolean, srcEnabled As Boolean
        ' An item only counts if it is both focused and still selected.
        destEnabled = (Not lvwDest.FocusedItem Is Nothing) AndAlso lvwDest.FocusedItem.Selected
        srcEnabled = (Not lvwSrc.FocusedItem Is Nothing) AndAlso lvwSrc.FocusedItem.Selected

        Dim Enbl As Boolean
        Enbl = (lvwDest.Items.Count <> 0) AndAlso destEnabled

        btnUp.Enabled = Enbl
        btnDown.Enabled = Enbl
        btnRemove.Enabled = Enbl
        ' Add matches btnAdd_Click's two paths: it inserts after a selected destination item, or
        ' appends when the destination list is empty.
        btnAdd.Enabled = (destEnabled Or lvwDest.Items.Count = 0) And srcEnabled

    End Sub

    ''' <summary>
    ''' Button states are re-evaluated after each mouse release in either list.
    ''' </summary>
    Private Sub lvwDest_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwDest.MouseUp
        UpdateButtonStates()
    End Sub

    Private Sub lvwSrc_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwSrc.MouseUp
        UpdateButtonStates()
    End Sub

End Class
