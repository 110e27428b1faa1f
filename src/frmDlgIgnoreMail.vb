''' <summary>
''' 無視メールの条件（FROM または SUBJECT と一致させる文字列）の一覧を編集するダイアログ。
''' OK で g_IgnoreMailConditionalManager に入れて保存する。キャンセルは何も変えない。
''' </summary>
Public Class frmDlgIgnoreMail
    Inherits System.Windows.Forms.Form

    Friend WithEvents lvwItems As System.Windows.Forms.ListView
    Friend WithEvents lblField As System.Windows.Forms.Label
    Friend WithEvents cbxField As System.Windows.Forms.ComboBox
    Friend WithEvents lblValue As System.Windows.Forms.Label
    Friend WithEvents txtValue As System.Windows.Forms.TextBox
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnChange As System.Windows.Forms.Button
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.lvwItems = New System.Windows.Forms.ListView
        Me.lblField = New System.Windows.Forms.Label
        Me.cbxField = New System.Windows.Forms.ComboBox
        Me.lblValue = New System.Windows.Forms.Label
        Me.txtValue = New System.Windows.Forms.TextBox
        Me.btnAdd = New System.Windows.Forms.Button
        Me.btnChange = New System.Windows.Forms.Button
        Me.btnRemove = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lvwItems
        '
        Me.lvwItems.FullRowSelect = True
        Me.lvwItems.HideSelection = False
        Me.lvwItems.Location = New System.Drawing.Point(12, 12)
        Me.lvwItems.MultiSelect = False
        Me.lvwItems.Name = "lvwItems"
        Me.lvwItems.Size = New System.Drawing.Size(336, 160)
        Me.lvwItems.TabIndex = 0
        Me.lvwItems.View = System.Windows.Forms.View.Details
        Me.lvwItems.Columns.Add("項目", 90, System.Windows.Forms.HorizontalAlignment.Left)
        Me.lvwItems.Columns.Add("文字列", 240, System.Windows.Forms.HorizontalAlignment.Left)
        '
        'lblField
        '
        Me.lblField.Location = New System.Drawing.Point(12, 184)
        Me.lblField.Name = "lblField"
        Me.lblField.Size = New System.Drawing.Size(90, 20)
        Me.lblField.TabIndex = 1
        Me.lblField.Text = "項目(&F):"
        '
        'cbxField
        '
        Me.cbxField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxField.Items.AddRange(New Object() {"FROM", "SUBJECT"})
        Me.cbxField.Location = New System.Drawing.Point(12, 204)
        Me.cbxField.Name = "cbxField"
        Me.cbxField.Size = New System.Drawing.Size(90, 20)
        Me.cbxField.TabIndex = 2
        '
        'lblValue
        '
        Me.lblValue.Location = New System.Drawing.Point(108, 184)
        Me.lblValue.Name = "lblValue"
        Me.lblValue.Size = New System.Drawing.Size(240, 20)
        Me.lblValue.TabIndex = 3
        Me.lblValue.Text = "含まれる文字列(&T):"
        '
        'txtValue
        '
        Me.txtValue.Location = New System.Drawing.Point(108, 204)
        Me.txtValue.Name = "txtValue"
        Me.txtValue.Size = New System.Drawing.Size(240, 19)
        Me.txtValue.TabIndex = 4
        '
        'btnAdd
        '
        Me.btnAdd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAdd.Location = New System.Drawing.Point(76, 232)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(88, 24)
        Me.btnAdd.TabIndex = 5
        Me.btnAdd.Text = "追加(&A)"
        '
        'btnChange
        '
        Me.btnChange.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnChange.Location = New System.Drawing.Point(168, 232)
        Me.btnChange.Name = "btnChange"
        Me.btnChange.Size = New System.Drawing.Size(88, 24)
        Me.btnChange.TabIndex = 6
        Me.btnChange.Text = "変更(&C)"
        '
        'btnRemove
        '
        Me.btnRemove.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRemove.Location = New System.Drawing.Point(260, 232)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(88, 24)
        Me.btnRemove.TabIndex = 7
        Me.btnRemove.Text = "削除(&D)"
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(168, 272)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(88, 24)
        Me.btnOK.TabIndex = 8
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(260, 272)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(88, 24)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "キャンセル"
        '
        'frmDlgIgnoreMail
        '
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(360, 308)
        Me.Controls.Add(Me.lvwItems)
        Me.Controls.Add(Me.lblField)
        Me.Controls.Add(Me.cbxField)
        Me.Controls.Add(Me.lblValue)
        Me.Controls.Add(Me.txtValue)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.btnChange)
        Me.Controls.Add(Me.btnRemove)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDlgIgnoreMail"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "無視メール"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    '全グループの条件を一覧に
    Private Sub frmDlgIgnoreMail_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Groups or item arrays that are Nothing are skipped, and each condition becomes one row
        ' of field name and value.
        If Not g_IgnoreMailConditionalManager.Items Is Nothing Then
            For Each group As CIgnoreMailConditionalManager.ItemGroup In g_IgnoreMailConditionalManager.Items
                If group Is Nothing OrElse group.Items Is Nothing Then Continue For
                For Each item As CIgnoreMailConditionalManager.ItemGroup.Item In group.Items
                    lvwItems.Items.Add(New ListViewItem(New String() {item.Name, item.Value}))
                Next
            Next
        End If
        ' FROM is preselected so that Add always has a field. Change and Remove stay off until a
        ' row is selected.
        cbxField.SelectedIndex = 0
        btnChange.Enabled = False
        btnRemove.Enabled = False
    End Sub

    Private Sub lvwItems_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwItems.SelectedIndexChanged
        ' MultiSelect is off, so only SelectedItems(0) matters, and the buttons follow whether
        ' anything is selected.
        Dim b As Boolean = lvwItems.SelectedItems.Count > 0
        btnChange.Enabled = b
        btnRemove.Enabled = b
        If b Then
            ' UCase lets a stored lowercase name select the matching upper-case combo entry. The
            ' selected row is copied into the editor fields.
            cbxField.SelectedItem = UCase(lvwItems.SelectedItems(0).Text)
            txtValue.Text = lvwItems.SelectedItems(0).SubItems(1).Text
        End If
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ' A new row is appended from the editor exactly as typed, even if an identical row already
        ' exists.
        lvwItems.Items.Add(New ListViewItem(New String() {cbxField.Text, txtValue.Text}))
    End Sub

    Private Sub btnChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChange.Click
        ' This is only reachable while a row is selected, because the button is enabled solely by
        ' the selection handler.
        lvwItems.SelectedItems(0).Text = cbxField.Text
        lvwItems.SelectedItems(0).SubItems(1).Text = txtValue.Text
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        lvwItems.SelectedItems(0).Remove()
    End Sub

    '一覧を一つのグループにして保存する（保存ファイルにグループの区切りはない）
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' The global Items array is replaced entirely, and the new group's Name is left unset.
        Dim group As New CIgnoreMailConditionalManager.ItemGroup
        Dim items As New List(Of CIgnoreMailConditionalManager.ItemGroup.Item)
        For Each row As ListViewItem In lvwItems.Items
            items.Add(New CIgnoreMailConditionalManager.ItemGroup.Item With {.Name = row.Text, .Value = row.SubItems(1).Text})
        Next
        group.Items = items.ToArray()
        g_IgnoreMailConditionalManager.Items = New CIgnoreMailConditionalManager.ItemGroup() {group}
        ' Saving happens after the assignment, so the file written contains the edited list.
        SaveIgnoreMailConditional()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' The rows live only in the ListView until OK, so cancelling leaves the global conditions
        ' unchanged.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
