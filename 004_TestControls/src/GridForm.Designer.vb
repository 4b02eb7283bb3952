<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GridForm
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
        Me.Button1 = New System.Windows.Forms.Button
        Me.NumericTextBox1 = New BraraVo.NumericTextBox
        Me.fgv = New BraraVo.FlyingGridView
        Me.DropDownList1 = New BraraVo.DropDownList
        CType(Me.fgv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(357, 342)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "Button1"
        '
        'NumericTextBox1
        '
        Me.NumericTextBox1.Location = New System.Drawing.Point(251, 344)
        Me.NumericTextBox1.Name = "NumericTextBox1"
        Me.NumericTextBox1.Nullable = True
        Me.NumericTextBox1.Size = New System.Drawing.Size(100, 21)
        Me.NumericTextBox1.TabIndex = 2
        Me.NumericTextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'fgv
        '
        Me.fgv.Location = New System.Drawing.Point(30, 81)
        Me.fgv.Name = "fgv"
        Me.fgv.RowTemplate.Height = 23
        Me.fgv.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.fgv.Size = New System.Drawing.Size(402, 255)
        Me.fgv.TabIndex = 0
        '
        'DropDownList1
        '
        Me.DropDownList1.AllowDroppedDown = True
        Me.DropDownList1.IsDroppedDown = False
        Me.DropDownList1.Location = New System.Drawing.Point(30, 27)
        Me.DropDownList1.Name = "DropDownList1"
        Me.DropDownList1.Size = New System.Drawing.Size(149, 21)
        Me.DropDownList1.TabIndex = 3
        '
        'GridForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(470, 377)
        Me.Controls.Add(Me.DropDownList1)
        Me.Controls.Add(Me.NumericTextBox1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.fgv)
        Me.Name = "GridForm"
        Me.Text = "GridForm"
        CType(Me.fgv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents fgv As BraraVo.FlyingGridView
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents NumericTextBox1 As BraraVo.NumericTextBox
    Friend WithEvents DropDownList1 As BraraVo.DropDownList
End Class
