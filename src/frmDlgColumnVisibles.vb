''' <summary>
''' Lets the user choose which list columns are shown, in what order, and how wide each one is.
''' List_Reset fills a two-column checked list. It first adds the configured visible columns,
''' checked, with their widths, then adds each g_Columns entry that is not among them, unchecked,
''' with width 100. The move buttons reorder rows, Show and Hide toggle the checks, and a label edit
''' opens TextBox1 over the width cell, which EditEnter commits. OK rebuilds
''' g_AppSettings.MainWindow_Column_Visibles from the checked rows in list order, while Cancel and
''' Reset leave the settings untouched.
''' </summary>
Public Class frmDlgColumnVisibles
    Private Sub frmDlgColumnVisibles_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.ListView1.View = View.Details
        Me.ListView1.CheckBoxes = True
        Me.ListView1.FullRowSelect = True
        Me.ListView1.MultiSelect = False
        Me.ListView1.HideSelection = False
        Me.ListView1.LabelEdit = True
        Me.ListView1.HeaderStyle = ColumnHeaderStyle.Nonclickable
        Me.ListView1.Columns.Clear()
        Me.ListView1.Columns.Add("項目", 150, HorizontalAlignment.Left)
        Me.ListView1.Columns.Add("幅", 50, HorizontalAlignment.Right)

        ' The buttons start disabled, and SelectedIndexChanged enables them once a row is
        ' selected.
        Me.btnMoveUp.Enabled = False
        Me.btnMoveDown.Enabled = False
        Me.btnShow.Enabled = False
        Me.btnHide.Enabled = False
        List_Reset()
    End Sub
    Public Sub List_Reset()
        Dim Index As Integer
        Dim bFound As Boolean
        Dim Item As ListViewItem
        ' Keeps the selected row position so the same position is reselected after the rebuild.
        ' With no selection Index stays 0, so the first row ends up selected.
        If Me.ListView1.SelectedItems.Count > 0 Then
            Index = Me.ListView1.SelectedItems(0).Index
        End If
        Me.ListView1.Items.Clear()
        For i As Integer = 0 To g_AppSettings.MainWindow_Column_Visibles.Length - 1
            Dim ColumnContents As String() = {g_AppSettings.MainWindow_Column_Visibles(i).Name, CStr(g_AppSettings.MainWindow_Column_Visibles(i).Width)}
            Item = Me.ListView1.Items.Add(New ListViewItem(ColumnContents))
            Item.Checked = True
        Next
        ' Columns are matched by name only. For example, if g_Columns holds A, B, C and the
        ' visible settings hold C, A, the list becomes C and A checked, then B unchecked at 100.
        For i As Integer = 0 To g_Columns.Length - 1
            bFound = False
            For j As Integer = 0 To g_AppSettings.MainWindow_Column_Visibles.Length - 1
                If g_Columns(i).Name = g_AppSettings.MainWindow_Column_Visibles(j).Name Then
                    bFound = True
                    Exit For
                End If
            Next
            If bFound = False Then
                Dim ColumnContents As String() = {g_Columns(i).Name, CStr(100)}
                Item = Me.ListView1.Items.Add(New ListViewItem(ColumnContents))
                Item.Checked = False
            End If
        Next
        Me.ListView1.Items(Index).Selected = True
    End Sub
    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        Dim bSelected As Boolean = (Me.ListView1.SelectedItems.Count > 0)
        Me.btnMoveUp.Enabled = bSelected
        Me.btnMoveDown.Enabled = bSelected
        Me.btnShow.Enabled = bSelected
        Me.btnHide.Enabled = bSelected
        If bSelected Then
            ' Up is disabled on the first row and Down on the last. With 5 rows and row 4
            ' selected, only Up stays enabled.
            Me.btnMoveUp.Enabled = Not ((Me.ListView1.SelectedItems(0).Index = 0))
            Me.btnMoveDown.Enabled = Not ((Me.ListView1.SelectedItems(0).Index = (Me.ListView1.Items.Count - 1)))
        End If
    End Sub
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim i As Integer
        Dim Index As Integer
        For i = 0 To Me.ListView1.Items.Count - 1
            If Me.ListView1.Items(i).Checked Then
                ' Index counts the checked rows copied so far. The first checked row replaces the
                ' old array with a one-element array, and each later checked row grows it by one
                ' while keeping earlier entries. Unchecked rows are skipped entirely.
                If Index = 0 Then
                    g_AppSettings.MainWindow_Column_Visibles = New CAppSettings.COLUMN_HEADER(0) {}
                Else
                    ReDim Preserve g_AppSettings.MainWindow_Column_Visibles(Index)
                End If
                With g_AppSettings.MainWindow_Column_Visibles(Index)
                    .Name = Me.ListView1.Items(i).Text
                    ' The width text comes from List_Reset integers or from EditEnter, which only
                    ' writes integers from 0 to 2000.
                    .Width = CInt(Me.ListView1.Items(i).SubItems(1).Text)
                    ' Only the entry whose name matches ConvColumn_KeyToName("SIZE", ...) is given
                    ' right alignment here. Align is not assigned for the other entries.
                    If ConvColumn_KeyToName("SIZE", HorizontalAlignment.Left) = .Name Then .Align = HorizontalAlignment.Right
                End With
                Index = Index + 1
            End If
        Next
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub btnReset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReset.Click
        List_Reset()
    End Sub
    Private Sub btnShow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnShow.Click
        Me.ListView1.SelectedItems(0).Checked = True
    End Sub
    Private Sub btnHide_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHide.Click
        Me.ListView1.SelectedItems(0).Checked = False
    End Sub
    Private Sub btnMoveUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMoveUp.Click
        If Me.ListView1.SelectedItems.Count <= 0 Then Exit Sub
        Dim oItem As ListViewItem
        Dim oItemClone As ListViewItem

        With Me.ListView1.SelectedItems(0)
            If (.Index <= 0) Then Exit Sub
            Dim iIndex As Integer = .Index
            oItem = Me.ListView1.Items(iIndex)
            oItemClone = CType(oItem.Clone, ListViewItem)
            ' The clone is inserted one slot above, and then the original is removed. For a row at
            ' 3, the clone lands at 2 and the original, pushed to 4, is removed.
            Me.ListView1.Items.Insert(iIndex - 1, oItemClone)
            oItem.Remove()
            ' Reselecting the clone keeps the selection on the moved row and refreshes the button
            ' states through SelectedIndexChanged.
            oItemClone.Selected = True
        End With
    End Sub
    Private Sub btnMoveDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMoveDown.Click
        If Me.ListView1.SelectedItems.Count <= 0 Then Exit Sub
        Dim oItem As ListViewItem
        Dim oItemClone As ListViewItem

        With Me.ListView1.SelectedItems(0)
            If (.Index >= (Me.ListView1.Items.Count - 1)) Then Exit Sub
            Dim iIndex As Integer = .Index
            oItem = Me.ListView1.Items(iIndex)
            oItemClone = CType(oItem.Clone, ListViewItem)
            ' The index is +2 because the original still occupies iIndex when the clone is
            ' inserted. For row 1, the clone goes to 3, and after the original at 1 is removed it
            ' sits at 2.
            Me.ListView1.Items.Insert(iIndex + 2, oItemClone)
            oItem.Remove()
            oItemClone.Selected = True
        End With
    End Sub
    Private Sub ListView1_BeforeLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles ListView1.BeforeLabelEdit
        ' The built-in edit of the name is cancelled. Instead, TextBox1 is laid over the width
        ' cell, so only the width can be edited.
        e.CancelEdit = True
        Dim Rect As Rectangle
        Rect = Me.ListView1.Items(e.Item).Bounds
        ' Item bounds are relative to the list view, so the list's own Top and Left are added. The
        ' box starts right after the first column.
        Me.TextBox1.Top = Me.ListView1.Top + Rect.Top
        Me.TextBox1.Height = Rect.Height
        Me.TextBox1.Left = Me.ListView1.Left + Me.ListView1.Columns(0).Width
        Me.TextBox1.Width = Me.ListView1.Columns(1).Width
        Me.TextBox1.Text = Me.ListView1.Items(e.Item).SubItems(1).Text
        ' AcceptButton is cleared so Return in the box does not press OK, and EditEnter restores
        ' it.
        Me.AcceptButton = Nothing
        Me.TextBox1.Visible = True
        Me.TextBox1.Focus()
    End Sub
    Private Sub TextBox1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TextBox1.Validating
        ' Leaving the box commits the edit just as Return does.
        EditEnter()
    End Sub
    Public Sub EditEnter()
        Dim bInvalid As Boolean
        Dim Data As Integer
        Try
            ' Non-numeric text makes CInt throw. The catch marks the input invalid, and Data stays
            ' 0.
            Data = CInt(Me.TextBox1.Text)
        Catch : bInvalid = True
        End Try
        ' The accepted range is 0 to 2000 inclusive. "2500" or "abc" leaves the cell unchanged,
        ' while "80" is written as "80". The box is hidden in every case.
        If Data < 0 Or 2000 < Data Then bInvalid = True
        If bInvalid = False Then
            Me.ListView1.Items(Me.ListView1.SelectedItems(0).Index).SubItems(1).Text = CStr(Data)
        End If
        Me.TextBox1.Visible = False
        Me.AcceptButton = Me.btnOK
    End Sub
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        ' Only Return commits, and other keys reach the text box normally.
        If e.KeyValue = Keys.Return Then
            e.Handled = False
            EditEnter()
        End If
    End Sub
End Class
