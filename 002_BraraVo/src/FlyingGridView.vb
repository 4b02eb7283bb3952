''' <summary>
''' Grid with a right-click menu on the row headers. The menu's first item removes the selected row.
''' </summary>
Public Class FlyingGridView
    Inherits Windows.Forms.DataGridView
    Dim sm As New ContextMenuStrip
    Protected Overrides Sub OnCreateControl()
        MyBase.OnCreateControl()
        Dim item As New ToolStripMenuItem
        item.Text = "删除"
        AddHandler item.Click, AddressOf DeleteRow
        sm.Items.Add(item)
        item = New ToolStripMenuItem
        item.Text = "复制"
        sm.Items.Add(item)
    End Sub

    Private Sub DeleteRow(ByVal s As Object, ByVal e As EventArgs)
        ' Acts only when exactly one row is selected and users are allowed to delete rows.
        If SelectedRows.Count <> 1 Then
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

    Protected Overrides Sub OnRowHeaderMouseClick(ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
        MyBase.OnRowHeaderMouseClick(e)
        If e.Button = MouseButtons.Right Then
            sm.Show(PointToScreen(e.Location))
        End If
        If e.Button = MouseButtons.Left Then
            ' A left click on a row header commits any pending edit.
            EndEdit()
        End If
    End Sub

End Class
