<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TestHTMLEditor
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TestHTMLEditor))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.OutlookBar1 = New BraraVo.OutlookBar()
        Me.MshtmlEditor1 = New BraraVo.MshtmlEditor()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.Images.SetKeyName(0, "print.gif")
        Me.ImageList1.Images.SetKeyName(1, "copy.gif")
        Me.ImageList1.Images.SetKeyName(2, "createlink.gif")
        Me.ImageList1.Images.SetKeyName(3, "inserttable.gif")
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(41, 28)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(119, 116)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 2
        Me.PictureBox1.TabStop = False
        '
        'OutlookBar1
        '
        Me.OutlookBar1.AnimationSpeed = 50
        Me.OutlookBar1.ImageList = Nothing
        Me.OutlookBar1.Location = New System.Drawing.Point(30, 188)
        Me.OutlookBar1.Name = "OutlookBar1"
        Me.OutlookBar1.SelectedCategory = Nothing
        Me.OutlookBar1.Size = New System.Drawing.Size(145, 261)
        Me.OutlookBar1.TabIndex = 1
        '
        'MshtmlEditor1
        '
        Me.MshtmlEditor1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MshtmlEditor1.Location = New System.Drawing.Point(205, 51)
        Me.MshtmlEditor1.Name = "MshtmlEditor1"
        Me.MshtmlEditor1.Size = New System.Drawing.Size(424, 418)
        Me.MshtmlEditor1.TabIndex = 0
        '
        'TestHTMLEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(659, 517)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.OutlookBar1)
        Me.Controls.Add(Me.MshtmlEditor1)
        Me.Name = "TestHTMLEditor"
        Me.Text = "TestHTMLEditor"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MshtmlEditor1 As BraraVo.MshtmlEditor
    Friend WithEvents OutlookBar1 As BraraVo.OutlookBar
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
End Class
