<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TestCalendar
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
        Me.RG = New BraraVo.Calendars.ResourceGrid
        Me.dc = New BraraVo.Calendars.DailyCalendar
        Me.SuspendLayout()
        '
        'RG
        '
        Me.RG.Location = New System.Drawing.Point(32, 30)
        Me.RG.Name = "RG"
        Me.RG.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.RG.Size = New System.Drawing.Size(98, 319)
        Me.RG.TabIndex = 0
        '
        'dc
        '
        Me.dc.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dc.FreeDay = BraraVo.Calendars.FreeDays.Both
        Me.dc.HoursResolution = BraraVo.Calendars.HoursResolutions.Minutes30
        Me.dc.ImageAlign = BraraVo.Calendars.ImageTextAlign.HorizontalCenterAndTop
        Me.dc.Location = New System.Drawing.Point(190, 12)
        Me.dc.Name = "dc"
        Me.dc.ResourceImageAlign = BraraVo.Calendars.ImageHAlign.Center
        Me.dc.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.dc.ShowWeekNumbers = BraraVo.Calendars.FirstDayOfWeek.JanuaryFirst
        Me.dc.Size = New System.Drawing.Size(421, 420)
        Me.dc.TabIndex = 1
        Me.dc.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.dc.TextAllDayAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.dc.TextHeaderAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TestCalendar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(623, 444)
        Me.Controls.Add(Me.dc)
        Me.Controls.Add(Me.RG)
        Me.Name = "TestCalendar"
        Me.Text = "TestCalendar"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents RG As BraraVo.Calendars.ResourceGrid
    Friend WithEvents dc As BraraVo.Calendars.DailyCalendar
End Class
