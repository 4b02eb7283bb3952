<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImageGallery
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
        Me.components = New System.ComponentModel.Container
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.BiTB = New BraraVo.NumericTextBox
        Me.RadioButton3 = New System.Windows.Forms.RadioButton
        Me.CuHeightTB = New BraraVo.NumericTextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.CuWidthTB = New BraraVo.NumericTextBox
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.OrHeightTB = New BraraVo.NumericTextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.OrWidthTB = New BraraVo.NumericTextBox
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.NumericTextBox6 = New BraraVo.NumericTextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.BrowserBT = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.ImagePanel = New System.Windows.Forms.FlowLayoutPanel
        Me.PictureBox5 = New System.Windows.Forms.PictureBox
        Me.PictureBox4 = New System.Windows.Forms.PictureBox
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.BackWorker = New System.ComponentModel.BackgroundWorker
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.Info = New System.Windows.Forms.ToolStripStatusLabel
        Me.LoadBar = New System.Windows.Forms.ToolStripProgressBar
        Me.Label5 = New System.Windows.Forms.Label
        Me.SelectedPicTB = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.NumericTextBox1 = New BraraVo.NumericTextBox
        Me.NumericTextBox2 = New BraraVo.NumericTextBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.ImagePanel.SuspendLayout()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "图片浏览："
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.BiTB)
        Me.GroupBox1.Controls.Add(Me.RadioButton3)
        Me.GroupBox1.Controls.Add(Me.CuHeightTB)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.CuWidthTB)
        Me.GroupBox1.Controls.Add(Me.RadioButton2)
        Me.GroupBox1.Controls.Add(Me.OrHeightTB)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.OrWidthTB)
        Me.GroupBox1.Controls.Add(Me.RadioButton1)
        Me.GroupBox1.Location = New System.Drawing.Point(438, 24)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(161, 166)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "图片尺寸"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(77, 142)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(10, 12)
        Me.Label9.TabIndex = 12
        Me.Label9.Text = "%"
        '
        'BiTB
        '
        Me.BiTB.Location = New System.Drawing.Point(23, 138)
        Me.BiTB.Name = "BiTB"
        Me.BiTB.Nullable = False
        Me.BiTB.Size = New System.Drawing.Size(52, 21)
        Me.BiTB.TabIndex = 11
        Me.BiTB.Text = "100"
        Me.BiTB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(8, 116)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(70, 16)
        Me.RadioButton3.TabIndex = 10
        Me.RadioButton3.TabStop = False
        Me.RadioButton3.Text = "按比例："
        '
        'CuHeightTB
        '
        Me.CuHeightTB.Location = New System.Drawing.Point(87, 89)
        Me.CuHeightTB.Name = "CuHeightTB"
        Me.CuHeightTB.Nullable = False
        Me.CuHeightTB.Size = New System.Drawing.Size(52, 21)
        Me.CuHeightTB.TabIndex = 9
        Me.CuHeightTB.Text = "0"
        Me.CuHeightTB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(76, 93)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(10, 12)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "X"
        '
        'CuWidthTB
        '
        Me.CuWidthTB.Location = New System.Drawing.Point(22, 89)
        Me.CuWidthTB.Name = "CuWidthTB"
        Me.CuWidthTB.Nullable = False
        Me.CuWidthTB.Size = New System.Drawing.Size(52, 21)
        Me.CuWidthTB.TabIndex = 7
        Me.CuWidthTB.Text = "0"
        Me.CuWidthTB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(8, 69)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(94, 16)
        Me.RadioButton2.TabIndex = 6
        Me.RadioButton2.TabStop = False
        Me.RadioButton2.Text = "自定义尺寸："
        '
        'OrHeightTB
        '
        Me.OrHeightTB.Location = New System.Drawing.Point(88, 42)
        Me.OrHeightTB.Name = "OrHeightTB"
        Me.OrHeightTB.Nullable = False
        Me.OrHeightTB.Size = New System.Drawing.Size(52, 21)
        Me.OrHeightTB.TabIndex = 5
        Me.OrHeightTB.Text = "0"
        Me.OrHeightTB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(77, 46)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(10, 12)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "X"
        '
        'OrWidthTB
        '
        Me.OrWidthTB.Location = New System.Drawing.Point(23, 42)
        Me.OrWidthTB.Name = "OrWidthTB"
        Me.OrWidthTB.Nullable = False
        Me.OrWidthTB.Size = New System.Drawing.Size(52, 21)
        Me.OrWidthTB.TabIndex = 3
        Me.OrWidthTB.Text = "0"
        Me.OrWidthTB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(8, 20)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(82, 16)
        Me.RadioButton1.TabIndex = 2
        Me.RadioButton1.Text = "原始尺寸："
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.NumericTextBox2)
        Me.GroupBox2.Controls.Add(Me.NumericTextBox1)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.TextBox3)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.NumericTextBox6)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.ComboBox1)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Location = New System.Drawing.Point(438, 196)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(161, 147)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "图片属性"
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(43, 118)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(113, 21)
        Me.TextBox3.TabIndex = 14
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 122)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(40, 12)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "提示："
        '
        'NumericTextBox6
        '
        Me.NumericTextBox6.Location = New System.Drawing.Point(44, 46)
        Me.NumericTextBox6.Name = "NumericTextBox6"
        Me.NumericTextBox6.Nullable = False
        Me.NumericTextBox6.Size = New System.Drawing.Size(46, 21)
        Me.NumericTextBox6.TabIndex = 12
        Me.NumericTextBox6.Text = "0"
        Me.NumericTextBox6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 50)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(40, 12)
        Me.Label7.TabIndex = 11
        Me.Label7.Text = "边框："
        '
        'ComboBox1
        '
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {"未设置", "左对齐", "右对齐", "文本上方", "正中央", "基线", "正下方", "下方", "中央", "上方"})
        Me.ComboBox1.Location = New System.Drawing.Point(44, 23)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(111, 20)
        Me.ComboBox1.TabIndex = 10
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 27)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(40, 12)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "对齐："
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(82, 380)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(203, 21)
        Me.TextBox1.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(12, 383)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 12)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "上传图片："
        '
        'BrowserBT
        '
        Me.BrowserBT.Location = New System.Drawing.Point(291, 378)
        Me.BrowserBT.Name = "BrowserBT"
        Me.BrowserBT.Size = New System.Drawing.Size(58, 23)
        Me.BrowserBT.TabIndex = 6
        Me.BrowserBT.Text = "浏览..."
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(354, 378)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 7
        Me.Button1.Text = "上传图片"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(354, 354)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 8
        Me.Button2.Text = "删除图片"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(482, 378)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(75, 23)
        Me.Button3.TabIndex = 9
        Me.Button3.Text = "关闭浏览"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(482, 351)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(75, 23)
        Me.Button4.TabIndex = 10
        Me.Button4.Text = "插入图片"
        '
        'ImagePanel
        '
        Me.ImagePanel.AutoScroll = True
        Me.ImagePanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ImagePanel.Controls.Add(Me.PictureBox5)
        Me.ImagePanel.Controls.Add(Me.PictureBox4)
        Me.ImagePanel.Controls.Add(Me.PictureBox3)
        Me.ImagePanel.Controls.Add(Me.PictureBox1)
        Me.ImagePanel.Location = New System.Drawing.Point(14, 24)
        Me.ImagePanel.Name = "ImagePanel"
        Me.ImagePanel.Size = New System.Drawing.Size(415, 319)
        Me.ImagePanel.TabIndex = 11
        '
        'PictureBox5
        '
        Me.PictureBox5.Location = New System.Drawing.Point(3, 3)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(90, 90)
        Me.PictureBox5.TabIndex = 32
        Me.PictureBox5.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox5, "aa")
        '
        'PictureBox4
        '
        Me.PictureBox4.Location = New System.Drawing.Point(99, 3)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(90, 90)
        Me.PictureBox4.TabIndex = 31
        Me.PictureBox4.TabStop = False
        '
        'PictureBox3
        '
        Me.PictureBox3.Location = New System.Drawing.Point(195, 3)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(90, 90)
        Me.PictureBox3.TabIndex = 30
        Me.PictureBox3.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(291, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(90, 90)
        Me.PictureBox1.TabIndex = 29
        Me.PictureBox1.TabStop = False
        '
        'BackWorker
        '
        Me.BackWorker.WorkerReportsProgress = True
        Me.BackWorker.WorkerSupportsCancellation = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.AllowMerge = False
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.Info, Me.LoadBar})
        Me.StatusStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Table
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 411)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(613, 23)
        Me.StatusStrip1.TabIndex = 12
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Text = "提示："
        '
        'Info
        '
        Me.Info.Name = "Info"
        Me.Info.Spring = True
        Me.Info.Text = "提示信息"
        Me.Info.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LoadBar
        '
        Me.LoadBar.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.LoadBar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
        Me.LoadBar.Name = "LoadBar"
        Me.LoadBar.Size = New System.Drawing.Size(100, 16)
        Me.LoadBar.Text = "ToolStripProgressBar1"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(12, 362)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 12)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "选中图片："
        '
        'SelectedPicTB
        '
        Me.SelectedPicTB.Location = New System.Drawing.Point(82, 356)
        Me.SelectedPicTB.Name = "SelectedPicTB"
        Me.SelectedPicTB.ReadOnly = True
        Me.SelectedPicTB.Size = New System.Drawing.Size(266, 21)
        Me.SelectedPicTB.TabIndex = 14
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(6, 74)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(64, 12)
        Me.Label10.TabIndex = 15
        Me.Label10.Text = "水平间隔："
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(6, 98)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(64, 12)
        Me.Label11.TabIndex = 16
        Me.Label11.Text = "垂直间隔："
        '
        'NumericTextBox1
        '
        Me.NumericTextBox1.Location = New System.Drawing.Point(73, 70)
        Me.NumericTextBox1.Name = "NumericTextBox1"
        Me.NumericTextBox1.Nullable = False
        Me.NumericTextBox1.Size = New System.Drawing.Size(82, 21)
        Me.NumericTextBox1.TabIndex = 17
        Me.NumericTextBox1.Text = "0"
        Me.NumericTextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'NumericTextBox2
        '
        Me.NumericTextBox2.Location = New System.Drawing.Point(73, 94)
        Me.NumericTextBox2.Name = "NumericTextBox2"
        Me.NumericTextBox2.Nullable = False
        Me.NumericTextBox2.Size = New System.Drawing.Size(82, 21)
        Me.NumericTextBox2.TabIndex = 18
        Me.NumericTextBox2.Text = "0"
        Me.NumericTextBox2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ImageGallery
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = My.Resources.Resources.BackgroundImage
        Me.ClientSize = New System.Drawing.Size(613, 434)
        Me.Controls.Add(Me.SelectedPicTB)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ImagePanel)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.BrowserBT)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Name = "ImageGallery"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ImageGallery"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ImagePanel.ResumeLayout(False)
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents BrowserBT As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents ImagePanel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents BackWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Info As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents LoadBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents BiTB As BraraVo.NumericTextBox
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents CuHeightTB As BraraVo.NumericTextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents CuWidthTB As BraraVo.NumericTextBox
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents OrHeightTB As BraraVo.NumericTextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents OrWidthTB As BraraVo.NumericTextBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents SelectedPicTB As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents NumericTextBox6 As BraraVo.NumericTextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents NumericTextBox2 As BraraVo.NumericTextBox
    Friend WithEvents NumericTextBox1 As BraraVo.NumericTextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
End Class
