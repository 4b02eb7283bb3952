' Edits a report table's properties in a form: on load it copies the table's settings and its data
' source's table and column names into the controls, and picking a column in ColumnsLB fills the
' column boxes from that column. Edits to the head text, group name and width boxes go straight
' back into the selected column. The colour and font buttons keep their picks only in the
' controls. Table must be set before the form loads.
Imports System.Drawing.Drawing2D
Imports Microsoft.Win32
Imports System.Drawing.Printing

Public Class PropertyTable
    Public Table As ReportObjects.Table
    Private Sub ColumnsLB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColumnsLB.SelectedIndexChanged
        Dim i As Integer
        Dim C As ReportObjects.TableColumn = Nothing
        ' The column is found by matching MapName with the selected item's text, and the first
        ' match wins.
        For i = 0 To Me.Table.Columns.Count - 1
            If Me.Table.Columns(i).MapName = ColumnsLB.GetItemText(Me.ColumnsLB.SelectedItem) Then
                C = Me.Table.Columns(i)
                Exit For
            End If
        Next
        ' Setting these boxes raises TextChanged, which writes the same values back into C through
        ' ColumnPropertyChanged.
        HeadTextTB.Text = C.HeadText
        ColumnWidthTB.Text = C.Width

        ' Each StringAlignment value maps to a fixed label; any other value leaves the box's
        ' earlier text in place.
        Select Case C.HeadAlignment
            Case StringAlignment.Near
                HeadAlignCBX.Text = "居左"
            Case StringAlignment.Center
                HeadAlignCBX.Text = "居中"
            Case StringAlignment.Far
                HeadAlignCBX.Text = "居右"
        End Select

        Select Case C.HeadLineAlignment
            Case StringAlignment.Near
                HeadLineAlignCBX.Text = "居上"
            Case StringAlignment.Center
                HeadLineAlignCBX.Text = "居中"
            Case StringAlignment.Far
                HeadLineAlignCBX.Text = "居下"
        End Select

        Select Case C.RowAlignment
            Case StringAlignment.Near
                ColumnAlignCBX.Text = "居左"
            Case StringAlignment.Center
                ColumnAlignCBX.Text = "居中"
            Case StringAlignment.Far
                ColumnAlignCBX.Text = "居右"
        End Select

        Select Case C.RowLineAlignment
            Case StringAlignment.Near
                ColumnLineAlignCBX.Text = "居上"
            Case StringAlignment.Center
                ColumnLineAlignCBX.Text = "居中"
            Case StringAlignment.Far
                ColumnLineAlignCBX.Text = "居下"
        End Select

        HeadGroupNameTB.Text = C.HeadGroupName
        ' The group format is not read from the column; it resets to the first entry on each
        ' selection.
        HeadGroupFormatCBX.SelectedIndex = 0

    End Sub
    Private Sub PropertyTable_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim j As Integer
        '_____________Table________________
        Me.NameTB.Text = Me.Table.Name
        For i = 0 To Table.Report.DataSource.Tables.Count - 1
            Me.MapCBX.Items.Add(Me.Table.Report.DataSource.Tables(i).TableName)
        Next
        Me.MapCBX.Text = Me.Table.MapName
        Me.WidthTB.Text = Me.Table.Width
        Me.HeightTB.Text = Me.Table.Height
        Me.HeadHeightTB.Text = Me.Table.HeadHeight
        Me.RowHeightTB.Text = Me.Table.RowHeight
        Me.BorderWidthTB.Text = Me.Table.BorderWidth
        Me.BorderColorTB.BackColor = Me.Table.BorderColor
        Me.AllowFillBlankRowCB.Checked = Me.Table.AutoFillBlankRow
        For i = 0 To Table.Report.DataSource.Tables(Table.MapName).Columns.Count - 1
            SColumnsLB1.Items.Add(Table.Report.DataSource.Tables(Table.MapName).Columns(i).ColumnName)
            SColumnsLB2.Items.Add(Table.Report.DataSource.Tables(Table.MapName).Columns(i).ColumnName)
            SColumnsLB3.Items.Add(Table.Report.DataSource.Tables(Table.MapName).Columns(i).ColumnName)
        Next
        For j = 0 To Me.Table.Columns.Count - 1
            Me.ColumnsLB.Items.Add(Me.Table.Columns(j).MapName)
            ' Columns already in the table are dropped from the first source list only, so source
            ' columns A, B, C with table column B leave A and C there.
            Me.SColumnsLB1.Items.RemoveAt(Me.SColumnsLB1.Items.IndexOf(Me.Table.Columns(j).MapName))
        Next


    End Sub


    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim CDialog As New System.Windows.Forms.ColorDialog
        ' The dialog starts from the swatch's colour, and the choice is kept only as the swatch's
        ' BackColor.
        CDialog.Color = Me.BorderColorTB.BackColor
        If CDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.BorderColorTB.BackColor = CDialog.Color
        End If
    End Sub

    Private Sub HeadFontBT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HeadFontBT.Click, ColumnFontBT.Click
        Dim FDialog As New System.Windows.Forms.FontDialog
        If FDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Both font buttons share this handler, so the font lands in the Tag of whichever was
            ' clicked; cancelling keeps the earlier Tag.
            CType(sender, Button).Tag = FDialog.Font
        End If
    End Sub

    ''' <summary>
    ''' Writes the box that changed into the column selected in ColumnsLB. Only that box is
    ''' written, so filling the boxes for a newly selected column leaves the column as it is.
    ''' </summary>
    Private Sub ColumnPropertyChanged(ByVal Box As TextBox)
        ' For the width box, CInt rounds to even, so "12.5" stores 12 and "13.5" stores 14, and
        ' non-numeric text leaves the width as it is.
        If ColumnsLB.SelectedIndex < 0 Then Exit Sub
        ' The index can be used directly because Load filled ColumnsLB in Table.Columns order.
        Dim C As ReportObjects.TableColumn = Me.Table.Columns(ColumnsLB.SelectedIndex)
        If Box Is HeadTextTB Then C.HeadText = Box.Text
        If Box Is HeadGroupNameTB Then C.HeadGroupName = Box.Text
        ' A width is taken once the box holds a number.
        If Box Is ColumnWidthTB AndAlso IsNumeric(Box.Text) Then C.Width = CInt(Box.Text)
    End Sub

    Private Sub TextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles HeadTextTB.TextChanged, HeadGroupNameTB.TextChanged, ColumnWidthTB.TextChanged
        ' Sender tells ColumnPropertyChanged which of the three boxes changed.
        ColumnPropertyChanged(CType(sender, TextBox))
    End Sub
End Class
