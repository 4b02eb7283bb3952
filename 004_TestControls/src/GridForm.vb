''' <summary>
''' Builds the grid's columns by hand when the form loads: two text columns, then two different
''' list-style columns that both bind the same "sex" field; a button flips whether DropDownList1 may
''' drop down.
''' </summary>
Public Class GridForm

    Private Sub GridForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        fgv.AutoGenerateColumns = False

        Dim dtc1 As New BraraVo.DataGridViewTextBoxColumn
        dtc1.DataPropertyName = "id"
        dtc1.HeaderText = "ID"
        fgv.Columns.Add(dtc1)

        ' Reusing dtc1 is harmless because the first column was already added to the grid.
        dtc1 = New BraraVo.DataGridViewTextBoxColumn
        dtc1.DataPropertyName = "name"
        dtc1.HeaderText = "Name"
        fgv.Columns.Add(dtc1)

        Dim dtc As New BraraVo.DataGridViewComboBoxColumn
        dtc.DataPropertyName = "sex"
        dtc.HeaderText = "性别"
        dtc.Items.Add("男")
        dtc.Items.Add("女")
        ' DropDownList style limits edits to the two listed items.
        dtc.DropDownStyle = ComboBoxStyle.DropDownList
        fgv.Columns.Add(dtc)

        Dim dlc As New BraraVo.DataGridViewDropListColumn
        dlc.DataPropertyName = "sex"
        dlc.HeaderText = "性别"
        fgv.Columns.Add(dlc)

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Toggles the flag on each click.
        If DropDownList1.AllowDroppedDown Then
            DropDownList1.AllowDroppedDown = False
        Else
            DropDownList1.AllowDroppedDown = True
        End If
    End Sub
End Class
