''' <summary>
''' Grid with a right-click menu on the row headers. The menu's first item removes the selected row.
''' </summary>
Public Class FlyingGridView
    Inherits Windows.Forms.DataGridView
    Dim rowHeaderMenu As New ContextMenuStrip
    Protected Overrides Sub OnCreateControl()
        MyBase.OnCreateControl()
        Dim item As New ToolStripMenuItem
        item.Text = "删除"
        AddHandler item.Click, AddressOf DeleteRow
        rowHeaderMenu.Items.Add(item)
        item = New ToolStripMenuItem
        item.Text = "复制"
        AddHandler item.Click, AddressOf CopyCells
        rowHeaderMenu.Items.Add(item)
    End Sub

    Private Sub DeleteRow(ByVal s As Object, ByVal e As EventArgs)
        ' Acts only when exactly one row is selected, it is not the uncommitted new row, and users
        ' are allowed to delete rows.
        If SelectedRows.Count <> 1 OrElse SelectedRows(0).IsNewRow Then
            Exit Sub
        End If
        If Not AllowUserToDeleteRows Then
            Exit Sub
        End If
        Dim ev As New DataGridViewRowCancelEventArgs(SelectedRows(0))
        ' Raises UserDeletingRow as a user delete would, so handlers can cancel the removal.
        MyBase.OnUserDeletingRow(ev)
        If Not ev.Cancel Then
            Me.Rows.Remove(SelectedRows.Item(0))
        End If
    End Sub

    Private Sub CopyCells(ByVal s As Object, ByVal e As EventArgs)
        ' Copies the selected cells to the clipboard as the grid formats them.
        If SelectedCells.Count > 0 Then Clipboard.SetDataObject(GetClipboardContent())
    End Sub

    Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        ' Mono raises no RowHeaderMouseClick: a click on a row header is handed on here.
        Dim hit As HitTestInfo = HitTest(e.X, e.Y)
        If Type.GetType("Mono.Runtime") IsNot Nothing AndAlso hit.Type = DataGridViewHitTestType.RowHeader Then
            Dim r As Rectangle = GetCellDisplayRectangle(-1, hit.RowIndex, False)
            OnRowHeaderMouseClick(New DataGridViewCellMouseEventArgs(-1, hit.RowIndex, e.X - r.X, e.Y - r.Y, e))
        End If
    End Sub

    Protected Overrides Sub OnRowHeaderMouseClick(ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
        MyBase.OnRowHeaderMouseClick(e)
        If e.Button = MouseButtons.Right Then
            ' e.Location is relative to the header cell.
            rowHeaderMenu.Show(Me, GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, False).Location + New Size(e.Location))
        End If
        If e.Button = MouseButtons.Left Then
            ' A left click on a row header commits any pending edit.
            EndEdit()
        End If
    End Sub

End Class
