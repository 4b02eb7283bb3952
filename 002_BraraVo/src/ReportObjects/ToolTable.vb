' Places a new table at the clicked point and lets a left-button drag resize an item afterward. On
' mouse-down it takes the pending map name from the draw area and converts the click from pixels
' to millimeters. It then adds the table and raises the added and selected events in that order.
Imports System
Imports System.Drawing
Imports System.Runtime

Imports BraraVo.ReportObjects


Namespace ReportObjects
    Public Class ToolTable
        Inherits ToolObject

        Public Sub New()
            Cursor = New Cursor("Rectangle.cur")
        End Sub
        Public Overrides Sub OnMouseDown(ByVal drawArea As DrawArea, ByVal e As System.Windows.Forms.MouseEventArgs)
            Dim t As Table
            Dim TableName As String
            TableName = drawArea.NewTableMapName
            t = New Table(TableName, TableName, UnitConvert.PixelToMM(e.X), UnitConvert.PixelToMM(e.Y), 10, 5)

            ' Clearing the pending name after use keeps a later click from reusing it.
            drawArea.NewTableMapName = Nothing
            AddNewObject(drawArea, t)
            drawArea.RaiseAddedItemEvent(t)
            drawArea.RaiseSelectedItemEvent(t)
        End Sub
        Public Overrides Sub OnMouseMove(ByVal drawArea As DrawArea, ByVal e As System.Windows.Forms.MouseEventArgs)
            Dim ptMM As PointF

            drawArea.Cursor = Cursor
            If e.Button = Windows.Forms.MouseButtons.Left Then
                ptMM = New PointF(UnitConvert.PixelToMM(e.X), UnitConvert.PixelToMM(e.Y))
                ' While the left button is held, the bottom-right handle of the first GraphicsList
                ' entry follows the pointer.
                drawArea.GraphicsList(0).MoveHandleTo(ptMM, [Handles].eHandleBR)
                drawArea.Refresh()
            End If
        End Sub
    End Class
End Namespace
