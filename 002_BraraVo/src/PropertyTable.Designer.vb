Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PropertyTable
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.AllowFillBlankRowCB = New System.Windows.Forms.CheckBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.BorderColorTB = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.BorderWidthTB = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.RowHeightTB = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.HeadHeightTB = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.HeightTB = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.WidthTB = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.MapCBX = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.NameTB = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.SColumnsLB1 = New System.Windows.Forms.ListBox()
        Me.ColumnsLB = New System.Windows.Forms.ListBox()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.HeadGroupFormatCBX = New System.Windows.Forms.ComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.HeadGroupNameTB = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.ColumnFontBT = New System.Windows.Forms.Button()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.HeadFontBT = New System.Windows.Forms.Button()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.ColumnWrapCB = New System.Windows.Forms.CheckBox()
        Me.HeadWrapCB = New System.Windows.Forms.CheckBox()
        Me.ColumnLineAlignCBX = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.ColumnAlignCBX = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.HeadLineAlignCBX = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.HeadAlignCBX = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.ColumnWidthTB = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.HeadTextTB = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.SColumnsLB3 = New System.Windows.Forms.ListBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.ComboBox5 = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.StatLB = New System.Windows.Forms.ListBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.CheckBox7 = New System.Windows.Forms.CheckBox()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.ComboBox4 = New System.Windows.Forms.ComboBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.SColumnsLB2 = New System.Windows.Forms.ListBox()
        Me.GroupLB = New System.Windows.Forms.ListBox()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.Button14 = New System.Windows.Forms.Button()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.Button16 = New System.Windows.Forms.Button()
        Me.Button17 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(414, 377)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.AllowFillBlankRowCB)
        Me.TabPage1.Controls.Add(Me.Button2)
        Me.TabPage1.Controls.Add(Me.BorderColorTB)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.BorderWidthTB)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.RowHeightTB)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.HeadHeightTB)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.HeightTB)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.WidthTB)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.MapCBX)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.NameTB)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Location = New System.Drawing.Point(4, 21)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(406, 352)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "表属性"
        '
        'AllowFillBlankRowCB
        '
        Me.AllowFillBlankRowCB.AutoSize = True
        Me.AllowFillBlankRowCB.Location = New System.Drawing.Point(74, 236)
        Me.AllowFillBlankRowCB.Name = "AllowFillBlankRowCB"
        Me.AllowFillBlankRowCB.Size = New System.Drawing.Size(143, 16)
        Me.AllowFillBlankRowCB.TabIndex = 22
        Me.AllowFillBlankRowCB.Text = "是否充许自动填充空行"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(317, 164)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(65, 23)
        Me.Button2.TabIndex = 21
        Me.Button2.Text = "选择颜色"
        '
        'BorderColorTB
        '
        Me.BorderColorTB.BackColor = System.Drawing.Color.Black
        Me.BorderColorTB.Location = New System.Drawing.Point(268, 164)
        Me.BorderColorTB.Name = "BorderColorTB"
        Me.BorderColorTB.Size = New System.Drawing.Size(43, 23)
        Me.BorderColorTB.TabIndex = 20
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(205, 169)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(66, 16)
        Me.Label8.TabIndex = 19
        Me.Label8.Text = "边框颜色："
        '
        'BorderWidthTB
        '
        Me.BorderWidthTB.Location = New System.Drawing.Point(74, 166)
        Me.BorderWidthTB.Name = "BorderWidthTB"
        Me.BorderWidthTB.Size = New System.Drawing.Size(106, 21)
        Me.BorderWidthTB.TabIndex = 18
        Me.BorderWidthTB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(8, 169)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(66, 16)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "边框线粗："
        '
        'RowHeightTB
        '
        Me.RowHeightTB.Location = New System.Drawing.Point(267, 114)
        Me.RowHeightTB.Name = "RowHeightTB"
        Me.RowHeightTB.Size = New System.Drawing.Size(106, 21)
        Me.RowHeightTB.TabIndex = 16
        Me.RowHeightTB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(205, 119)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(66, 16)
        Me.Label6.TabIndex = 15
        Me.Label6.Text = "表行高度："
        '
        'HeadHeightTB
        '
        Me.HeadHeightTB.Location = New System.Drawing.Point(74, 114)
        Me.HeadHeightTB.Name = "HeadHeightTB"
        Me.HeadHeightTB.Size = New System.Drawing.Size(106, 21)
        Me.HeadHeightTB.TabIndex = 14
        Me.HeadHeightTB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 117)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(66, 16)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "表头高度："
        '
        'HeightTB
        '
        Me.HeightTB.Location = New System.Drawing.Point(268, 68)
        Me.HeightTB.Name = "HeightTB"
        Me.HeightTB.Size = New System.Drawing.Size(106, 21)
        Me.HeightTB.TabIndex = 12
        Me.HeightTB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(229, 73)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(42, 16)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "高度："
        '
        'WidthTB
        '
        Me.WidthTB.Location = New System.Drawing.Point(74, 68)
        Me.WidthTB.Name = "WidthTB"
        Me.WidthTB.Size = New System.Drawing.Size(106, 21)
        Me.WidthTB.TabIndex = 10
        Me.WidthTB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(26, 71)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(42, 16)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "宽度："
        '
        'MapCBX
        '
        Me.MapCBX.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MapCBX.FormattingEnabled = True
        Me.MapCBX.Location = New System.Drawing.Point(268, 20)
        Me.MapCBX.Name = "MapCBX"
        Me.MapCBX.Size = New System.Drawing.Size(105, 20)
        Me.MapCBX.TabIndex = 8
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(205, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(66, 16)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "映射表名："
        '
        'NameTB
        '
        Me.NameTB.Location = New System.Drawing.Point(74, 21)
        Me.NameTB.Name = "NameTB"
        Me.NameTB.Size = New System.Drawing.Size(106, 21)
        Me.NameTB.TabIndex = 6
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(26, 26)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 16)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "名称："
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.SColumnsLB1)
        Me.TabPage2.Controls.Add(Me.ColumnsLB)
        Me.TabPage2.Controls.Add(Me.Button9)
        Me.TabPage2.Controls.Add(Me.Button8)
        Me.TabPage2.Controls.Add(Me.Button7)
        Me.TabPage2.Controls.Add(Me.Button6)
        Me.TabPage2.Controls.Add(Me.Button5)
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage2.Controls.Add(Me.Button1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 21)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(406, 352)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "表格列"
        '
        'SColumnsLB1
        '
        Me.SColumnsLB1.FormattingEnabled = True
        Me.SColumnsLB1.ItemHeight = 12
        Me.SColumnsLB1.Location = New System.Drawing.Point(8, 6)
        Me.SColumnsLB1.Name = "SColumnsLB1"
        Me.SColumnsLB1.Size = New System.Drawing.Size(168, 172)
        Me.SColumnsLB1.TabIndex = 15
        '
        'ColumnsLB
        '
        Me.ColumnsLB.FormattingEnabled = True
        Me.ColumnsLB.ItemHeight = 12
        Me.ColumnsLB.Location = New System.Drawing.Point(229, 6)
        Me.ColumnsLB.Name = "ColumnsLB"
        Me.ColumnsLB.Size = New System.Drawing.Size(168, 172)
        Me.ColumnsLB.TabIndex = 14
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(182, 152)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(41, 23)
        Me.Button9.TabIndex = 13
        Me.Button9.Text = "∨"
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(182, 123)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(41, 23)
        Me.Button8.TabIndex = 12
        Me.Button8.Text = "∧"
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(182, 94)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(41, 23)
        Me.Button7.TabIndex = 11
        Me.Button7.Text = "<<"
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(182, 65)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(41, 23)
        Me.Button6.TabIndex = 10
        Me.Button6.Text = "<"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(182, 36)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(41, 23)
        Me.Button5.TabIndex = 9
        Me.Button5.Text = ">>"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.HeadGroupFormatCBX)
        Me.GroupBox1.Controls.Add(Me.Label20)
        Me.GroupBox1.Controls.Add(Me.HeadGroupNameTB)
        Me.GroupBox1.Controls.Add(Me.Label19)
        Me.GroupBox1.Controls.Add(Me.ColumnFontBT)
        Me.GroupBox1.Controls.Add(Me.Label16)
        Me.GroupBox1.Controls.Add(Me.HeadFontBT)
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Controls.Add(Me.ColumnWrapCB)
        Me.GroupBox1.Controls.Add(Me.HeadWrapCB)
        Me.GroupBox1.Controls.Add(Me.ColumnLineAlignCBX)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.ColumnAlignCBX)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.HeadLineAlignCBX)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.HeadAlignCBX)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.ColumnWidthTB)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.HeadTextTB)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 185)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(389, 158)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "表格列属性"
        '
        'HeadGroupFormatCBX
        '
        Me.HeadGroupFormatCBX.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HeadGroupFormatCBX.FormattingEnabled = True
        Me.HeadGroupFormatCBX.Items.AddRange(New Object() {"合并"})
        Me.HeadGroupFormatCBX.Location = New System.Drawing.Point(278, 132)
        Me.HeadGroupFormatCBX.Name = "HeadGroupFormatCBX"
        Me.HeadGroupFormatCBX.Size = New System.Drawing.Size(96, 20)
        Me.HeadGroupFormatCBX.TabIndex = 32
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(202, 137)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(79, 16)
        Me.Label20.TabIndex = 31
        Me.Label20.Text = "表头组形式："
        '
        'HeadGroupNameTB
        '
        Me.HeadGroupNameTB.Location = New System.Drawing.Point(93, 134)
        Me.HeadGroupNameTB.Name = "HeadGroupNameTB"
        Me.HeadGroupNameTB.Size = New System.Drawing.Size(91, 21)
        Me.HeadGroupNameTB.TabIndex = 30
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(18, 136)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(79, 16)
        Me.Label19.TabIndex = 29
        Me.Label19.Text = "表头组名称："
        '
        'ColumnFontBT
        '
        Me.ColumnFontBT.Location = New System.Drawing.Point(278, 105)
        Me.ColumnFontBT.Name = "ColumnFontBT"
        Me.ColumnFontBT.Size = New System.Drawing.Size(91, 23)
        Me.ColumnFontBT.TabIndex = 28
        Me.ColumnFontBT.Text = "选择字体"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(215, 112)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(66, 16)
        Me.Label16.TabIndex = 27
        Me.Label16.Text = "表列字体："
        '
        'HeadFontBT
        '
        Me.HeadFontBT.Location = New System.Drawing.Point(93, 105)
        Me.HeadFontBT.Name = "HeadFontBT"
        Me.HeadFontBT.Size = New System.Drawing.Size(91, 23)
        Me.HeadFontBT.TabIndex = 26
        Me.HeadFontBT.Text = "选择字体"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(31, 112)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(66, 16)
        Me.Label15.TabIndex = 25
        Me.Label15.Text = "表头字体："
        '
        'ColumnWrapCB
        '
        Me.ColumnWrapCB.AutoSize = True
        Me.ColumnWrapCB.Location = New System.Drawing.Point(231, 88)
        Me.ColumnWrapCB.Name = "ColumnWrapCB"
        Me.ColumnWrapCB.Size = New System.Drawing.Size(143, 16)
        Me.ColumnWrapCB.TabIndex = 24
        Me.ColumnWrapCB.Text = "是否充许表行自动换行"
        '
        'HeadWrapCB
        '
        Me.HeadWrapCB.AutoSize = True
        Me.HeadWrapCB.Location = New System.Drawing.Point(41, 88)
        Me.HeadWrapCB.Name = "HeadWrapCB"
        Me.HeadWrapCB.Size = New System.Drawing.Size(143, 16)
        Me.HeadWrapCB.TabIndex = 23
        Me.HeadWrapCB.Text = "是否充许表头自动换行"
        '
        'ColumnLineAlignCBX
        '
        Me.ColumnLineAlignCBX.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ColumnLineAlignCBX.FormattingEnabled = True
        Me.ColumnLineAlignCBX.Items.AddRange(New Object() {"居上", "居中", "居下"})
        Me.ColumnLineAlignCBX.Location = New System.Drawing.Point(278, 64)
        Me.ColumnLineAlignCBX.Name = "ColumnLineAlignCBX"
        Me.ColumnLineAlignCBX.Size = New System.Drawing.Size(96, 20)
        Me.ColumnLineAlignCBX.TabIndex = 18
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(190, 66)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(91, 16)
        Me.Label13.TabIndex = 17
        Me.Label13.Text = "表列上下对齐："
        '
        'ColumnAlignCBX
        '
        Me.ColumnAlignCBX.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ColumnAlignCBX.FormattingEnabled = True
        Me.ColumnAlignCBX.Items.AddRange(New Object() {"居左", "居中", "居右"})
        Me.ColumnAlignCBX.Location = New System.Drawing.Point(91, 64)
        Me.ColumnAlignCBX.Name = "ColumnAlignCBX"
        Me.ColumnAlignCBX.Size = New System.Drawing.Size(93, 20)
        Me.ColumnAlignCBX.TabIndex = 16
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(6, 66)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(91, 16)
        Me.Label14.TabIndex = 15
        Me.Label14.Text = "表列左右对齐："
        '
        'HeadLineAlignCBX
        '
        Me.HeadLineAlignCBX.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HeadLineAlignCBX.FormattingEnabled = True
        Me.HeadLineAlignCBX.Items.AddRange(New Object() {"居上", "居中", "居下"})
        Me.HeadLineAlignCBX.Location = New System.Drawing.Point(278, 42)
        Me.HeadLineAlignCBX.Name = "HeadLineAlignCBX"
        Me.HeadLineAlignCBX.Size = New System.Drawing.Size(96, 20)
        Me.HeadLineAlignCBX.TabIndex = 14
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(190, 44)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(91, 16)
        Me.Label12.TabIndex = 13
        Me.Label12.Text = "表头上下对齐："
        '
        'HeadAlignCBX
        '
        Me.HeadAlignCBX.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HeadAlignCBX.FormattingEnabled = True
        Me.HeadAlignCBX.Items.AddRange(New Object() {"居左", "居中", "居右"})
        Me.HeadAlignCBX.Location = New System.Drawing.Point(91, 42)
        Me.HeadAlignCBX.Name = "HeadAlignCBX"
        Me.HeadAlignCBX.Size = New System.Drawing.Size(93, 20)
        Me.HeadAlignCBX.TabIndex = 12
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(6, 44)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(91, 16)
        Me.Label11.TabIndex = 11
        Me.Label11.Text = "表头左右对齐："
        '
        'ColumnWidthTB
        '
        Me.ColumnWidthTB.Location = New System.Drawing.Point(279, 17)
        Me.ColumnWidthTB.Name = "ColumnWidthTB"
        Me.ColumnWidthTB.Size = New System.Drawing.Size(96, 21)
        Me.ColumnWidthTB.TabIndex = 10
        Me.ColumnWidthTB.Text = "20"
        Me.ColumnWidthTB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(239, 20)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(42, 16)
        Me.Label10.TabIndex = 9
        Me.Label10.Text = "宽度："
        '
        'HeadTextTB
        '
        Me.HeadTextTB.Location = New System.Drawing.Point(91, 17)
        Me.HeadTextTB.Name = "HeadTextTB"
        Me.HeadTextTB.Size = New System.Drawing.Size(93, 21)
        Me.HeadTextTB.TabIndex = 8
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(31, 20)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(66, 16)
        Me.Label9.TabIndex = 7
        Me.Label9.Text = "表头名称："
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("SimSun", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(182, 7)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(41, 23)
        Me.Button1.TabIndex = 7
        Me.Button1.Text = ">"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.SColumnsLB3)
        Me.TabPage3.Controls.Add(Me.GroupBox3)
        Me.TabPage3.Controls.Add(Me.StatLB)
        Me.TabPage3.Controls.Add(Me.GroupBox2)
        Me.TabPage3.Controls.Add(Me.SColumnsLB2)
        Me.TabPage3.Controls.Add(Me.GroupLB)
        Me.TabPage3.Controls.Add(Me.Button12)
        Me.TabPage3.Controls.Add(Me.Button13)
        Me.TabPage3.Controls.Add(Me.Button14)
        Me.TabPage3.Controls.Add(Me.Button15)
        Me.TabPage3.Controls.Add(Me.Button16)
        Me.TabPage3.Controls.Add(Me.Button17)
        Me.TabPage3.Location = New System.Drawing.Point(4, 21)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(406, 352)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "表格组"
        '
        'SColumnsLB3
        '
        Me.SColumnsLB3.FormattingEnabled = True
        Me.SColumnsLB3.ItemHeight = 12
        Me.SColumnsLB3.Location = New System.Drawing.Point(8, 115)
        Me.SColumnsLB3.Name = "SColumnsLB3"
        Me.SColumnsLB3.Size = New System.Drawing.Size(168, 64)
        Me.SColumnsLB3.TabIndex = 27
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.ComboBox5)
        Me.GroupBox3.Controls.Add(Me.Label17)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 300)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(389, 46)
        Me.GroupBox3.TabIndex = 26
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "组汇总属性"
        '
        'ComboBox5
        '
        Me.ComboBox5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox5.FormattingEnabled = True
        Me.ComboBox5.Items.AddRange(New Object() {"合计", "平均", "百分比", "数量"})
        Me.ComboBox5.Location = New System.Drawing.Point(94, 17)
        Me.ComboBox5.Name = "ComboBox5"
        Me.ComboBox5.Size = New System.Drawing.Size(93, 20)
        Me.ComboBox5.TabIndex = 13
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(31, 20)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(66, 16)
        Me.Label17.TabIndex = 7
        Me.Label17.Text = "汇总方式："
        '
        'StatLB
        '
        Me.StatLB.FormattingEnabled = True
        Me.StatLB.ItemHeight = 12
        Me.StatLB.Location = New System.Drawing.Point(229, 115)
        Me.StatLB.Name = "StatLB"
        Me.StatLB.Size = New System.Drawing.Size(168, 64)
        Me.StatLB.TabIndex = 25
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.CheckBox7)
        Me.GroupBox2.Controls.Add(Me.CheckBox4)
        Me.GroupBox2.Controls.Add(Me.CheckBox3)
        Me.GroupBox2.Controls.Add(Me.ComboBox4)
        Me.GroupBox2.Controls.Add(Me.Label28)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 185)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(389, 109)
        Me.GroupBox2.TabIndex = 24
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "表格组属性"
        '
        'CheckBox7
        '
        Me.CheckBox7.AutoSize = True
        Me.CheckBox7.Location = New System.Drawing.Point(221, 16)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.Size = New System.Drawing.Size(119, 16)
        Me.CheckBox7.TabIndex = 25
        Me.CheckBox7.Text = "是否统计记录数量"
        '
        'CheckBox4
        '
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.Checked = True
        Me.CheckBox4.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox4.Location = New System.Drawing.Point(221, 42)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(95, 16)
        Me.CheckBox4.TabIndex = 24
        Me.CheckBox4.Text = "是否显示组尾"
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Checked = True
        Me.CheckBox3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox3.Location = New System.Drawing.Point(31, 42)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(95, 16)
        Me.CheckBox3.TabIndex = 23
        Me.CheckBox3.Text = "是否显示组头"
        '
        'ComboBox4
        '
        Me.ComboBox4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox4.FormattingEnabled = True
        Me.ComboBox4.Items.AddRange(New Object() {"升序", "降序"})
        Me.ComboBox4.Location = New System.Drawing.Point(94, 16)
        Me.ComboBox4.Name = "ComboBox4"
        Me.ComboBox4.Size = New System.Drawing.Size(93, 20)
        Me.ComboBox4.TabIndex = 13
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(31, 20)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(66, 16)
        Me.Label28.TabIndex = 7
        Me.Label28.Text = "排序方式："
        '
        'SColumnsLB2
        '
        Me.SColumnsLB2.FormattingEnabled = True
        Me.SColumnsLB2.ItemHeight = 12
        Me.SColumnsLB2.Location = New System.Drawing.Point(8, 6)
        Me.SColumnsLB2.Name = "SColumnsLB2"
        Me.SColumnsLB2.Size = New System.Drawing.Size(168, 100)
        Me.SColumnsLB2.TabIndex = 23
        '
        'GroupLB
        '
        Me.GroupLB.FormattingEnabled = True
        Me.GroupLB.ItemHeight = 12
        Me.GroupLB.Location = New System.Drawing.Point(229, 6)
        Me.GroupLB.Name = "GroupLB"
        Me.GroupLB.Size = New System.Drawing.Size(168, 100)
        Me.GroupLB.TabIndex = 22
        '
        'Button12
        '
        Me.Button12.Location = New System.Drawing.Point(182, 76)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(41, 23)
        Me.Button12.TabIndex = 21
        Me.Button12.Text = "∨"
        '
        'Button13
        '
        Me.Button13.Location = New System.Drawing.Point(182, 53)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(41, 23)
        Me.Button13.TabIndex = 20
        Me.Button13.Text = "∧"
        '
        'Button14
        '
        Me.Button14.Location = New System.Drawing.Point(182, 148)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(41, 23)
        Me.Button14.TabIndex = 19
        Me.Button14.Text = "<"
        '
        'Button15
        '
        Me.Button15.Location = New System.Drawing.Point(182, 30)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(41, 23)
        Me.Button15.TabIndex = 18
        Me.Button15.Text = "<"
        '
        'Button16
        '
        Me.Button16.Location = New System.Drawing.Point(182, 121)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(41, 23)
        Me.Button16.TabIndex = 17
        Me.Button16.Text = ">"
        '
        'Button17
        '
        Me.Button17.Font = New System.Drawing.Font("SimSun", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button17.Location = New System.Drawing.Point(182, 7)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(41, 23)
        Me.Button17.TabIndex = 16
        Me.Button17.Text = ">"
        '
        'Button4
        '
        Me.Button4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button4.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button4.Location = New System.Drawing.Point(311, 379)
        Me.Button4.Name = "Button4"
        Me.Button4.TabIndex = 7
        Me.Button4.Text = "取消"
        '
        'Button3
        '
        Me.Button3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button3.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Button3.Location = New System.Drawing.Point(230, 379)
        Me.Button3.Name = "Button3"
        Me.Button3.TabIndex = 6
        Me.Button3.Text = "确认"
        '
        'PropertyTable
        '
        Me.ClientSize = New System.Drawing.Size(413, 410)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PropertyTable"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "表格属性"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents NameTB As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents MapCBX As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents WidthTB As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents HeightTB As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents HeadHeightTB As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents RowHeightTB As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents BorderWidthTB As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents BorderColorTB As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents AllowFillBlankRowCB As System.Windows.Forms.CheckBox
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents ColumnsLB As System.Windows.Forms.ListBox
    Friend WithEvents SColumnsLB1 As System.Windows.Forms.ListBox
    Friend WithEvents HeadTextTB As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents ColumnWidthTB As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents HeadAlignCBX As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents HeadLineAlignCBX As System.Windows.Forms.ComboBox
    Friend WithEvents ColumnLineAlignCBX As System.Windows.Forms.ComboBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents ColumnAlignCBX As System.Windows.Forms.ComboBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents HeadWrapCB As System.Windows.Forms.CheckBox
    Friend WithEvents ColumnWrapCB As System.Windows.Forms.CheckBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents HeadFontBT As System.Windows.Forms.Button
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents ColumnFontBT As System.Windows.Forms.Button
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents HeadGroupNameTB As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents HeadGroupFormatCBX As System.Windows.Forms.ComboBox
    Friend WithEvents SColumnsLB2 As System.Windows.Forms.ListBox
    Friend WithEvents GroupLB As System.Windows.Forms.ListBox
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents Button16 As System.Windows.Forms.Button
    Friend WithEvents Button17 As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents StatLB As System.Windows.Forms.ListBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents CheckBox7 As System.Windows.Forms.CheckBox
    Friend WithEvents SColumnsLB3 As System.Windows.Forms.ListBox
End Class
