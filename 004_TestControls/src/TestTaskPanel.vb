' Builds a 150 by 400 TaskPane at (10,10) in code, adds it to the form, and then gives it a single
' TaskFrame 150 high.
Imports BraraVo.VBPowerPack
Public Class TestTaskPanel

    Private Sub TestTaskPanel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim taskPanel1 As New TaskPane
        taskPanel1.BackColor = Color.SlateBlue
        taskPanel1.Left = 10
        taskPanel1.Top = 10
        taskPanel1.Width = 150
        taskPanel1.Height = 400
        Me.Controls.Add(taskPanel1)
        ' Over the left-docked TaskPane1, which would otherwise cover it.
        taskPanel1.BringToFront()

        Dim tTaskFrame1 As New TaskFrame
        tTaskFrame1.Text = "测试"
        tTaskFrame1.Height = 150
        ' The frame goes into the pane's TaskFrames collection, not the form's Controls.
        taskPanel1.TaskFrames.Add(tTaskFrame1)

    End Sub
End Class
