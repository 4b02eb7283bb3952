' Design surface for a report page: it paints a white page with millimeter rulers along its top
' and left edges, then the report objects, then an optional selection rectangle. Initialize must
' run first, since it takes the page size from the report's page settings, sizes the control,
' adopts the report's object collection and fills the tool table. Left-button mouse events and
' buttonless moves go to the tool chosen by ActiveTool, while a right click does its own
' selection. Other classes raise the selection and add events through the Friend Raise methods.
Imports System.Drawing.Drawing2D
Imports BraraVo.ReportObjects

Public Class DrawArea
#Region "自定义事件声明"
    Public Event SelectedItem(ByVal Item As ReportObject)
    ''' <summary>
    ''' VB allows RaiseEvent only inside the declaring class, so each event has a Friend method
    ''' through which other classes of the assembly can raise it.
    ''' </summary>
    Friend Sub RaiseSelectedItemEvent(ByVal Item As ReportObject)
        RaiseEvent SelectedItem(Item)
    End Sub
    Public Event UnSelectAll()
    Friend Sub RaiseUnSelectAllEvent()
        RaiseEvent UnSelectAll()
    End Sub
    Public Event AddedItem(ByVal Item As ReportObject)
    Friend Sub RaiseAddedItemEvent(ByVal Item As ReportObject)
        RaiseEvent AddedItem(Item)
    End Sub
#End Region
#Region "自定义选择区域属性"
    Private _graphicsList As ReportObjectCollection
    Private _activeTool As DrawToolType = DrawToolType.Pointer
    ''' <summary>
    ''' Each value indexes the tools array; NumberOfDrawTools (3) is one past the last tool and
    ''' serves as the array's upper bound in Initialize.
    ''' </summary>
    Public Enum DrawToolType
        Pointer
        Text
        Table
        NumberOfDrawTools
    End Enum
    ''' <summary>
    ''' Filled only by Initialize, and the mouse handlers index it with _activeTool, so a mouse
    ''' event before Initialize finds it Nothing.
    ''' </summary>
    Private tools() As ReportObjects.Tool
    ''' <summary>
    ''' Drawn by DrawNetSelection in the Graphics' current unit, and only while DrawNetRectangle is
    ''' True.
    ''' </summary>
    Private _netRectangle As RectangleF
    Private _drawNetRectangle As Boolean = False
    Public Property NetRectangle() As RectangleF
        Get
            Return _netRectangle
        End Get
        Set(ByVal Value As RectangleF)
            _netRectangle = Value
        End Set
    End Property
    Public Property DrawNetRectangle() As Boolean
        Get
            Return _drawNetRectangle
        End Get
        Set(ByVal Value As Boolean)
            _drawNetRectangle = Value
        End Set
    End Property
    Public Property ActiveTool() As DrawToolType
        Get
            Return _activeTool
        End Get
        Set(ByVal Value As DrawToolType)
            _activeTool = Value
        End Set
    End Property
    Public Property GraphicsList() As ReportObjectCollection
        Get
            Return _graphicsList
        End Get
        Set(ByVal Value As ReportObjectCollection)
            _graphicsList = Value
        End Set
    End Property
    Private _report As MelleLio
    ''' <summary>
    ''' Page size in pixels, computed from the paper size; it sets the control size and bounds the
    ''' ruler loops in Paint.
    ''' </summary>
    Dim pagewidth, pageheight As Integer
    Private _newTableMapName As String
    Public Property NewTableMapName() As String
        Get
            Return _newTableMapName
        End Get
        Set(ByVal Value As String)
            _newTableMapName = Value
        End Set
    End Property
#End Region

#Region "绘制主要方法"
    Private Sub DrawArea_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' 改变默认的绘图单位
        e.Graphics.PageUnit = GraphicsUnit.Millimeter

        '画背景
        Dim Brush As New SolidBrush(Color.FromArgb(255, 255, 255))
        e.Graphics.FillRectangle(Brush, Me.ClientRectangle)
        '画刻度
        Brush.Color = Color.Gray
        ' All coordinates from here on are millimeters, as the page unit was set above; the brush
        ' that filled the background is reused in gray for the ruler labels.
        Dim VFont As New Font("宋体", 9, FontStyle.Regular, GraphicsUnit.Point)
        Dim VPen As New Pen(Color.Gray, 0.2)
        Dim h As Single
        Dim I As Integer
        ' Top ruler: every 5 units gets a 1.5 mm tick, every 10 a 3 mm tick with a centimeter
        ' label, e.g. I = 20 draws "2" centered on x = 20 at y = 3. I = 0 gets only a short tick,
        ' as 0 Mod 5 is 0.
        For I = 0 To pagewidth
            If I Mod 10 = 0 AndAlso I <> 0 Then
                Dim str As String = (I / 10).ToString
                h = 3
                Dim vSize As SizeF = e.Graphics.MeasureString(str, VFont, New PointF(I, h), StringFormat.GenericDefault)
                e.Graphics.DrawString(str, VFont, Brush, I - vSize.Width / 2, 3)
                e.Graphics.DrawLine(VPen, I, 0, I, h)
            ElseIf I Mod 5 = 0 Then
                h = 1.5
                e.Graphics.DrawLine(VPen, I, 0, I, h)
            End If
        Next I

        Dim w As Single
        ' Left ruler, the same scheme turned: labels sit at x = 3, centered vertically on their
        ' tick.
        For I = 0 To pageheight
            If I Mod 10 = 0 AndAlso I <> 0 Then
                Dim str As String = (I / 10).ToString
                w = 3
                Dim vSize As SizeF = e.Graphics.MeasureString(str, VFont, New PointF(w, I), StringFormat.GenericDefault)
                e.Graphics.DrawString(str, VFont, Brush, 3, I - vSize.Height / 2)
                e.Graphics.DrawLine(VPen, 0, I, w, I)
            ElseIf I Mod 5 = 0 Then
                w = 1.5
                e.Graphics.DrawLine(VPen, 0, I, w, I)
            End If
        Next I

        ' 用加入的矩阵绘制表
        If Not _graphicsList Is Nothing Then _graphicsList.DesignDraw(e.Graphics)

        ' Drawn last, so the selection rectangle lies over the report objects.
        DrawNetSelection(e.Graphics)

        VFont.Dispose()
        Brush.Dispose()
        VPen.Dispose()
    End Sub
    Private Sub DrawArea_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Dispatch goes by ActiveTool at each event, so changing it between press and release
            ' sends the release to another tool.
            tools(_activeTool).OnMouseDown(Me, e)
        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
            ' The context menu acts on the selected object, so the topmost object under the
            ' pointer is selected first, as a left click would.
            Dim p As New PointF(UnitConvert.PixelToMM(e.X), UnitConvert.PixelToMM(e.Y))
            ' The hit test takes millimeters; the first object in list order with a non-negative
            ' result is selected, and a click that hits nothing leaves the selection as it was.
            For i As Integer = 0 To _graphicsList.Count - 1
                If _graphicsList(i).HitTest(p) >= 0 Then
                    _graphicsList.UnselectAll()
                    _graphicsList(i).Selected = True
                    RaiseSelectedItemEvent(_graphicsList(i))
                    Refresh()
                    Exit For
                End If
            Next
        End If
    End Sub
    Private Sub DrawArea_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ' Moves with no button pressed also reach the tool; moves with other buttons only reset
        ' the cursor.
        If e.Button = Windows.Forms.MouseButtons.Left OrElse _
                e.Button = Windows.Forms.MouseButtons.None Then
            tools(_activeTool).OnMouseMove(Me, e)
        Else
            Cursor = Cursors.Default
        End If
    End Sub
    Private Sub DrawArea_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            tools(_activeTool).OnMouseUp(Me, e)
        End If
    End Sub
    Private Sub DrawArea_Keydown(ByVal s As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

    End Sub
    ''' <summary>
    ''' PageSettings gives paper sizes in hundredths of an inch, converted to millimeters and then
    ''' pixels, with width and height swapped for landscape. E.g. a width of 827 gives 827 / 100 *
    ''' 25.4 = 210.058 mm before MMToPixel.
    ''' </summary>
    Public Sub Initialize(ByRef Report As MelleLio)
        _report = Report
        If _report.PageSetting.Landscape Then
            pagewidth = UnitConvert.MMToPixel(_report.PageSetting.PaperSize.Height / 100 * 25.4)
            pageheight = UnitConvert.MMToPixel(_report.PageSetting.PaperSize.Width / 100 * 25.4)
        Else
            pagewidth = UnitConvert.MMToPixel(_report.PageSetting.PaperSize.Width / 100 * 25.4)
            pageheight = UnitConvert.MMToPixel(_report.PageSetting.PaperSize.Height / 100 * 25.4)
        End If
        Me.Width = pagewidth
        Me.Height = pageheight
        ' The full repaint in Paint goes through an off-screen buffer, which avoids flicker.
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
        ActiveTool = DrawToolType.Pointer
        ' The surface shares the report's own collection, so changes made through GraphicsList are
        ' what the report prints and saves.
        GraphicsList = _report.ReportObjects
        ' ReDim to NumberOfDrawTools gives indexes 0 to 3; the last slot stays Nothing.
        ReDim tools(DrawToolType.NumberOfDrawTools)
        tools(DrawToolType.Pointer) = New ToolPointer()
        tools(DrawToolType.Text) = New ToolText()
        tools(DrawToolType.Table) = New ToolTable()
    End Sub
    ''' <summary>
    ''' Resizes the control after the report's page settings change; it reads _report, so Initialize
    ''' must have run.
    ''' </summary>
    Public Sub ResetPage()
        If _report.PageSetting.Landscape Then
            pagewidth = UnitConvert.MMToPixel(_report.PageSetting.PaperSize.Height / 100 * 25.4)
            pageheight = UnitConvert.MMToPixel(_report.PageSetting.PaperSize.Width / 100 * 25.4)
        Else
            pagewidth = UnitConvert.MMToPixel(_report.PageSetting.PaperSize.Width / 100 * 25.4)
            pageheight = UnitConvert.MMToPixel(_report.PageSetting.PaperSize.Height / 100 * 25.4)
        End If
        Me.Width = pagewidth
        Me.Height = pageheight
    End Sub

#End Region
#Region "其他绘制辅助方法"
    ''' <summary>
    ''' Draws in whatever page unit g has, which is millimeters when called from Paint.
    ''' </summary>
    Public Sub DrawNetSelection(ByVal g As Graphics)
        If Not _drawNetRectangle Then Exit Sub
        g.DrawRectangle(Pens.Gray, _netRectangle.X, NetRectangle.Y, _
            _netRectangle.Width, _netRectangle.Height)
    End Sub
#End Region
End Class
