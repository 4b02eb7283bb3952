' Places a new text item at the clicked point, named from the current item count, and lets a
' left-button drag resize an item afterward. Mouse-down adds the item, then raises the added and
' selected events.
Imports System
Imports System.Drawing
Imports System.Runtime

Imports BraraVo.ReportObjects


Namespace ReportObjects
    Public Class ToolText
        Inherits ToolObject

        Public Sub New()
            Cursor = New Cursor("Rectangle.cur")
        End Sub
        Public Overrides Sub OnMouseDown(ByVal drawArea As DrawArea, ByVal e As System.Windows.Forms.MouseEventArgs)
            Dim t As Text
            ' The count is read before the add, so with three items already listed both name
            ' arguments get the suffix 3.
            t = New Text("文本框" & drawArea.GraphicsList.Count.ToString(), "文本框" & drawArea.GraphicsList.Count.ToString(), UnitConvert.PixelToMM(e.X), UnitConvert.PixelToMM(e.Y), 10, 5)

            AddNewObject(drawArea, t)
            drawArea.RaiseAddedItemEvent(t)
            drawArea.RaiseSelectedItemEvent(t)
        End Sub
        Public Overrides Sub OnMouseMove(ByVal drawArea As DrawArea, ByVal e As System.Windows.Forms.MouseEventArgs)
            Dim ptMM As PointF

            drawArea.Cursor = Cursor
            If e.Button = Windows.Forms.MouseButtons.Left Then
                ptMM = New PointF(UnitConvert.PixelToMM(e.X), UnitConvert.PixelToMM(e.Y))
                ' Only the first GraphicsList entry is moved, by its bottom-right handle.
                drawArea.GraphicsList(0).MoveHandleTo(ptMM, [Handles].eHandleBR)
                drawArea.Refresh()
            End If
        End Sub
    End Class
End Namespace
