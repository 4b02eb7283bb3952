Imports System.Reflection
Imports BraraVo.VBPowerPack

Public Class TaskPaneTests

    ' The pane TestTaskPanel makes in its Load, beside the designer's TaskPane1.
    Private Shared Function CodePane(ByVal f As TestControls.TestTaskPanel) As TaskPane
        ' Single requires exactly one TaskPane besides TaskPane1 on the form.
        Return f.Controls.OfType(Of TaskPane)().Single(Function(p) p IsNot f.TaskPane1)
    End Function

    <Fact>
    Public Sub ProgramShowsBothPanes()
        Using f As New TestControls.TestTaskPanel
            f.Show()
            Dim p As TaskPane = CodePane(f)
            Assert.True(f.TaskPane1.Visible AndAlso p.Visible)
            Assert.Equal(DockStyle.Left, f.TaskPane1.Dock)
            Assert.Equal(New Point(10, 10), p.Location)
            ' A lower child index puts a control in front in the z-order, so the fixed pane lies
            ' over the docked one.
            Assert.True(f.Controls.GetChildIndex(p) < f.Controls.GetChildIndex(f.TaskPane1))
            Dim t As TaskFrame = p.TaskFrames.Cast(Of TaskFrame)().Single()
            Assert.Same(p, t.Parent)
            Assert.Equal("测试", t.Text)
            ' The frame starts 8 pixels below the pane's top, spans the client width and keeps its
            ' 150 height.
            Assert.Equal(New Rectangle(0, 8, p.ClientSize.Width, 150), t.Bounds)
        End Using
    End Sub

    <Fact>
    Public Sub LaterFramesStackBelowAndScroll()
        Using f As New TestControls.TestTaskPanel
            f.Show()
            Dim p As TaskPane = CodePane(f)
            Dim first As TaskFrame = p.TaskFrames(0)
            Dim second As New TaskFrame With {.Text = "2", .Height = 100}
            p.TaskFrames.Add(second)
            ' Frames stack with an 8-pixel gap and share the first frame's width.
            Assert.Equal(first.Bottom + 8, second.Top)
            Assert.Equal(first.Width, second.Width)
            Assert.False(p.VerticalScroll.Visible)

            ' At 300 high, the frames overflow the pane and a vertical scrollbar appears. The
            ' frames narrow to make room for it, so no horizontal scrollbar is needed.
            first.Height = 300
            Assert.Equal(first.Bottom + 8, second.Top)
            Assert.True(p.VerticalScroll.Visible)
            Assert.True(second.Width < p.Width)
            Assert.False(p.HorizontalScroll.Visible)

            ' Once the pane is tall enough, the scrollbar goes away and the frames widen back to
            ' the full client width.
            p.Height = 600
            Assert.False(p.VerticalScroll.Visible)
            Assert.Equal(p.ClientSize.Width, second.Width)
        End Using
    End Sub

    <Fact>
    Public Sub RoundedAndSquareCornersPaintDifferently()
        Using f As New TestControls.TestTaskPanel
            f.Show()
            Dim p As TaskPane = CodePane(f)
            Dim t As TaskFrame = p.TaskFrames(0)
            Assert.Equal(TaskFrameCornerStyle.Rounded, p.CornerStyle)
            ' With rounded corners, the frame's corner pixel keeps the pane's back colour; a
            ' square corner paints over it.
            Assert.Equal(p.BackColor.ToArgb(), Corner(t).ToArgb())
            p.CornerStyle = TaskFrameCornerStyle.Square
            Assert.NotEqual(p.BackColor.ToArgb(), Corner(t).ToArgb())
        End Using
    End Sub

    ' Paints the frame as a paint message would (DrawToBitmap is blank under Mono); its top-left pixel.
    Private Shared Function Corner(ByVal t As TaskFrame) As Color
        Using b As New Bitmap(t.Width, t.Height), g As Graphics = Graphics.FromImage(b)
            ' The MethodInfo comes from Control, but invoking it dispatches virtually, so the
            ' frame's own painting runs.
            GetType(Control).GetMethod("OnPaint", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(t, {New PaintEventArgs(g, t.ClientRectangle)})
            Return b.GetPixel(0, 0)
        End Using
    End Function
End Class
