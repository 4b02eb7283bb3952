<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PropertyText
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.AllowWrapCB = New System.Windows.Forms.CheckBox
        Me.FormatCBX = New System.Windows.Forms.ComboBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.NameTB = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.ContentTB = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.BindCBX = New System.Windows.Forms.ComboBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Button2 = New System.Windows.Forms.Button
        Me.ForeColorTB = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.FontTB = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.HeightTB = New System.Windows.Forms.TextBox
        Me.WidthTB = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.LineAlignCBX = New System.Windows.Forms.ComboBox
        Me.AlignCBX = New System.Windows.Forms.ComboBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.AllowWrapCB)
        Me.GroupBox1.Controls.Add(Me.FormatCBX)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.NameTB)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.ContentTB)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.BindCBX)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(393, 138)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "文本属性"
        '
        'AllowWrapCB
        '
        Me.AllowWrapCB.AutoSize = True
        Me.AllowWrapCB.Location = New System.Drawing.Point(260, 49)
        Me.AllowWrapCB.Name = "AllowWrapCB"
        Me.AllowWrapCB.Size = New System.Drawing.Size(119, 16)
        Me.AllowWrapCB.TabIndex = 12
        Me.AllowWrapCB.Text = "是否充许自动换行"
        '
        'FormatCBX
        '
        Me.FormatCBX.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FormatCBX.DropDownWidth = 200
        Me.FormatCBX.FormattingEnabled = True
        Me.FormatCBX.Location = New System.Drawing.Point(81, 47)
        Me.FormatCBX.Name = "FormatCBX"
        Me.FormatCBX.Size = New System.Drawing.Size(105, 20)
        Me.FormatCBX.TabIndex = 7
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(9, 49)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(66, 16)
        Me.Label11.TabIndex = 6
        Me.Label11.Text = "显示格式："
        '
        'NameTB
        '
        Me.NameTB.Location = New System.Drawing.Point(81, 17)
        Me.NameTB.Name = "NameTB"
        Me.NameTB.Size = New System.Drawing.Size(106, 21)
        Me.NameTB.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(30, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 16)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "名称："
        '
        'ContentTB
        '
        Me.ContentTB.AcceptsReturn = True
        Me.ContentTB.AcceptsTab = True
        Me.ContentTB.AutoSize = False
        Me.ContentTB.HideSelection = False
        Me.ContentTB.Location = New System.Drawing.Point(81, 73)
        Me.ContentTB.Multiline = True
        Me.ContentTB.Name = "ContentTB"
        Me.ContentTB.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.ContentTB.Size = New System.Drawing.Size(298, 59)
        Me.ContentTB.TabIndex = 3
        Me.ContentTB.WordWrap = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 76)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(66, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "文本内容："
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(226, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(42, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "绑定："
        '
        'BindCBX
        '
        Me.BindCBX.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.BindCBX.FormattingEnabled = True
        Me.BindCBX.Location = New System.Drawing.Point(274, 18)
        Me.BindCBX.Name = "BindCBX"
        Me.BindCBX.Size = New System.Drawing.Size(105, 20)
        Me.BindCBX.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Button2)
        Me.GroupBox2.Controls.Add(Me.ForeColorTB)
        Me.GroupBox2.Controls.Add(Me.Button1)
        Me.GroupBox2.Controls.Add(Me.FontTB)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 156)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(393, 87)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "字体属性"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(274, 45)
        Me.Button2.Name = "Button2"
        Me.Button2.TabIndex = 8
        Me.Button2.Text = "选择颜色"
        '
        'ForeColorTB
        '
        Me.ForeColorTB.BackColor = System.Drawing.Color.Black
        Me.ForeColorTB.Location = New System.Drawing.Point(81, 45)
        Me.ForeColorTB.Name = "ForeColorTB"
        Me.ForeColorTB.Size = New System.Drawing.Size(187, 23)
        Me.ForeColorTB.TabIndex = 7
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(274, 17)
        Me.Button1.Name = "Button1"
        Me.Button1.TabIndex = 6
        Me.Button1.Text = "选择字体"
        '
        'FontTB
        '
        Me.FontTB.Location = New System.Drawing.Point(81, 17)
        Me.FontTB.Name = "FontTB"
        Me.FontTB.ReadOnly = True
        Me.FontTB.Size = New System.Drawing.Size(187, 21)
        Me.FontTB.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(30, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(42, 16)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "字体："
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(30, 52)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(42, 16)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "颜色："
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.HeightTB)
        Me.GroupBox3.Controls.Add(Me.WidthTB)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.LineAlignCBX)
        Me.GroupBox3.Controls.Add(Me.AlignCBX)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 249)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(393, 74)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "对齐属性"
        '
        'HeightTB
        '
        Me.HeightTB.Location = New System.Drawing.Point(273, 15)
        Me.HeightTB.Name = "HeightTB"
        Me.HeightTB.Size = New System.Drawing.Size(106, 21)
        Me.HeightTB.TabIndex = 11
        Me.HeightTB.Text = "0"
        Me.HeightTB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'WidthTB
        '
        Me.WidthTB.Location = New System.Drawing.Point(81, 15)
        Me.WidthTB.Name = "WidthTB"
        Me.WidthTB.Size = New System.Drawing.Size(106, 21)
        Me.WidthTB.TabIndex = 6
        Me.WidthTB.Text = "0"
        Me.WidthTB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(226, 20)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(42, 16)
        Me.Label10.TabIndex = 10
        Me.Label10.Text = "高度："
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(30, 20)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(42, 16)
        Me.Label9.TabIndex = 9
        Me.Label9.Text = "宽度："
        '
        'LineAlignCBX
        '
        Me.LineAlignCBX.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LineAlignCBX.FormattingEnabled = True
        Me.LineAlignCBX.Items.AddRange(New Object() {"居上", "居中", "居下"})
        Me.LineAlignCBX.Location = New System.Drawing.Point(274, 45)
        Me.LineAlignCBX.Name = "LineAlignCBX"
        Me.LineAlignCBX.Size = New System.Drawing.Size(105, 20)
        Me.LineAlignCBX.TabIndex = 8
        '
        'AlignCBX
        '
        Me.AlignCBX.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AlignCBX.FormattingEnabled = True
        Me.AlignCBX.Items.AddRange(New Object() {"居左", "居中", "居右"})
        Me.AlignCBX.Location = New System.Drawing.Point(81, 44)
        Me.AlignCBX.Name = "AlignCBX"
        Me.AlignCBX.Size = New System.Drawing.Size(105, 20)
        Me.AlignCBX.TabIndex = 7
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(202, 48)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(66, 16)
        Me.Label8.TabIndex = 6
        Me.Label8.Text = "上下对齐："
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(9, 48)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(66, 16)
        Me.Label7.TabIndex = 5
        Me.Label7.Text = "左右对齐："
        '
        'GroupBox4
        '
        Me.GroupBox4.Location = New System.Drawing.Point(12, 330)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(393, 3)
        Me.GroupBox4.TabIndex = 3
        Me.GroupBox4.TabStop = False
        '
        'Button3
        '
        Me.Button3.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Button3.Location = New System.Drawing.Point(249, 339)
        Me.Button3.Name = "Button3"
        Me.Button3.TabIndex = 4
        Me.Button3.Text = "确认"
        '
        'Button4
        '
        Me.Button4.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button4.Location = New System.Drawing.Point(330, 339)
        Me.Button4.Name = "Button4"
        Me.Button4.TabIndex = 5
        Me.Button4.Text = "取消"
        '
        'PropertyText
        '
        Me.ClientSize = New System.Drawing.Size(416, 374)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(13, 14)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PropertyText"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "文本框属性"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BindCBX As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ContentTB As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents NameTB As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents FontTB As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ForeColorTB As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents AlignCBX As System.Windows.Forms.ComboBox
    Friend WithEvents LineAlignCBX As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents WidthTB As System.Windows.Forms.TextBox
    Friend WithEvents HeightTB As System.Windows.Forms.TextBox
    Friend WithEvents AllowWrapCB As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents FormatCBX As System.Windows.Forms.ComboBox
End Class
