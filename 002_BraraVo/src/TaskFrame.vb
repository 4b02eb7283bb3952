Imports System.Drawing.Drawing2D

Namespace VBPowerPack

    ''' <summary>
    ''' A frame of a TaskPane: a caption band with its Text over its body. Its top corners are
    ''' rounded when the pane's CornerStyle is Rounded; the pane's colour shows around them.
    ''' </summary>
    Public Class TaskFrame
        Inherits Panel

        ''' <summary>
        ''' Height of the caption band in pixels; the constructor also reserves it as top Padding,
        ''' so child controls lay out below the caption.
        ''' </summary>
        Private Const CaptionHeight As Integer = 25
        ''' <summary>
        ''' Size of the square each top-corner arc is cut from, so the corners round with an 8-pixel
        ''' radius.
        ''' </summary>
        Private Const CornerSize As Integer = 16

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            BackColor = Color.FromArgb(214, 223, 247)
            ForeColor = Color.FromArgb(33, 93, 198)
            Padding = New Padding(0, CaptionHeight, 0, 0)
        End Sub

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            ' The caption text is drawn only in OnPaint, so a new Text needs a repaint to show.
            Invalidate()
            MyBase.OnTextChanged(e)
        End Sub

        Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
            ' OnPaint paints the whole frame.
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            Dim pane As TaskPane = TryCast(Parent, TaskPane)
            Dim r As New Rectangle(0, 0, Width - 1, Height - 1)
            ' Clearing to the parent's colour first leaves that colour outside the rounded
            ' corners; without a parent the frame's own BackColor is used.
            g.Clear(If(Parent Is Nothing, BackColor, Parent.BackColor))
            g.SmoothingMode = SmoothingMode.AntiAlias
            Using path As New GraphicsPath
                If pane IsNot Nothing AndAlso pane.CornerStyle = TaskFrameCornerStyle.Rounded Then
                    ' The arcs sweep 180 to 270 and 270 to 360 degrees; the path joins them to the
                    ' bottom line, forming the sides.
                    path.AddArc(r.Left, r.Top, CornerSize, CornerSize, 180, 90)
                    path.AddArc(r.Right - CornerSize, r.Top, CornerSize, CornerSize, 270, 90)
                    path.AddLine(r.Right, r.Bottom, r.Left, r.Bottom)
                    path.CloseFigure()
                Else
                    path.AddRectangle(r)
                End If
                Using body As New SolidBrush(BackColor)
                    g.FillPath(body, path)
                End Using
                Dim band As New Rectangle(0, 0, Width, CaptionHeight)
                ' Clipping to the band repaints the same path white over the top 25 pixels only,
                ' so the caption keeps the rounded outline.
                g.SetClip(band)
                g.FillPath(Brushes.White, path)
                g.ResetClip()
                Using f As New Font(Font, FontStyle.Bold), sf As New StringFormat, fore As New SolidBrush(ForeColor)
                    sf.LineAlignment = StringAlignment.Center
                    sf.Trimming = StringTrimming.EllipsisCharacter
                    sf.FormatFlags = StringFormatFlags.NoWrap
                    ' Inset 6 pixels each side, centred vertically, kept to one line and cut with
                    ' an ellipsis when too wide.
                    g.DrawString(Text, f, fore, New RectangleF(6, 0, Width - 12, CaptionHeight), sf)
                End Using
            End Using
            MyBase.OnPaint(e)
        End Sub
    End Class

End Namespace
