<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TestFlowChart
    Inherits System.Windows.Forms.Form

    '窗体重写 dispose 以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.fcp = New BraraVo.FlowChartPanel
        Me.SuspendLayout()
        '
        'fcp
        '
        Me.fcp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fcp.DrawNetRectangle = False
        Me.fcp.LinkMode = BraraVo.LinkMode.Undirected
        Me.fcp.Location = New System.Drawing.Point(63, 35)
        Me.fcp.Name = "fcp"
        Me.fcp.NetRectangle = New System.Drawing.Rectangle(0, 0, 0, 0)
        Me.fcp.ResizedObject = Nothing
        Me.fcp.ResizedObjectHandle = 0
        Me.fcp.SelectionMode = BraraVo.SelectionMode.Multiple
        Me.fcp.Size = New System.Drawing.Size(308, 246)
        Me.fcp.LayoutMode = BraraVo.LayoutMode.Static
        Me.fcp.TabIndex = 0
        Me.fcp.Text = "FlowChartPanel1"
        Me.fcp.Zoom = 0.0!
        '
        'TestFlowChart
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(428, 332)
        Me.Controls.Add(Me.fcp)
        Me.Name = "TestFlowChart"
        Me.Text = "TestFlowChart"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents fcp As BraraVo.FlowChartPanel
End Class
