''' <summary>Whether a link from a node to its child ends in an arrow head.</summary>
Public Enum LinkMode
    Undirected
    Directed
End Enum

''' <summary>Multiple lets Ctrl+click add to the selection and a drag on empty space net-select.</summary>
Public Enum SelectionMode
    [Single]
    Multiple
End Enum

''' <summary>Static places each node once; after that it stays where placed or dragged.</summary>
Public Enum LayoutMode
    [Static]
End Enum

''' <summary>
''' Draws FlowChartNodes as boxes, each node's ChildNodes in a row below it, linked to it. Nodes
''' are selected, moved and resized with the mouse as in the report designer's DrawArea and its
''' ToolPointer. Node places are in the panel's unscaled pixels; Zoom scales the drawing.
''' </summary>
Public Class FlowChartPanel
    Inherits Control

#Region "Properties"
    Private _flowChartNodes As FlowChartNodeCollection
    Private _netRectangle As Rectangle
    Private _drawNetRectangle As Boolean = False
    Private _linkMode As LinkMode = LinkMode.Undirected
    Private _selectionMode As SelectionMode = SelectionMode.Multiple
    Private _layoutMode As LayoutMode = LayoutMode.Static
    Private _zoom As Single = 1
    Private _resizedObject As FlowChartNode
    Private _resizedObjectHandle As Integer

    Public ReadOnly Property FlowChartNodes() As FlowChartNodeCollection
        Get
            Return _flowChartNodes
        End Get
    End Property
    Public Property NetRectangle() As Rectangle
        Get
            Return _netRectangle
        End Get
        Set(ByVal Value As Rectangle)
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
    Public Property LinkMode() As LinkMode
        Get
            Return _linkMode
        End Get
        Set(ByVal Value As LinkMode)
            _linkMode = Value
            Invalidate()
        End Set
    End Property
    Public Property SelectionMode() As SelectionMode
        Get
            Return _selectionMode
        End Get
        Set(ByVal Value As SelectionMode)
            _selectionMode = Value
        End Set
    End Property
    Public Property LayoutMode() As LayoutMode
        Get
            Return _layoutMode
        End Get
        Set(ByVal Value As LayoutMode)
            _layoutMode = Value
        End Set
    End Property
    ''' <summary>The drawing scale; 0 (the designer's value) draws unscaled.</summary>
    Public Property Zoom() As Single
        Get
            Return _zoom
        End Get
        Set(ByVal Value As Single)
            _zoom = Value
            Invalidate()
        End Set
    End Property
    ''' <summary>The node whose handle ResizedObjectHandle is being dragged, else Nothing.</summary>
    Public Property ResizedObject() As FlowChartNode
        Get
            Return _resizedObject
        End Get
        Set(ByVal Value As FlowChartNode)
            _resizedObject = Value
        End Set
    End Property
    Public Property ResizedObjectHandle() As Integer
        Get
            Return _resizedObjectHandle
        End Get
        Set(ByVal Value As Integer)
            _resizedObjectHandle = Value
        End Set
    End Property
#End Region

    Private Const NodeWidth As Integer = 80, NodeHeight As Integer = 30
    Private Const NodeGap As Integer = 20, LevelGap As Integer = 40

    Public Sub New()
        _flowChartNodes = New FlowChartNodeCollection(Me, Nothing)
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
    End Sub

#Region "Drawing"
    Private ReadOnly Property DrawScale() As Single
        Get
            If _zoom = 0 Then Return 1
            Return _zoom
        End Get
    End Property

    Private Sub FlowChartPanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        e.Graphics.FillRectangle(Brushes.White, Me.ClientRectangle)
        e.Graphics.ScaleTransform(DrawScale, DrawScale)
        ' Static layout: nodes not yet placed (new ones too) get their place; placed ones stay.
        PlaceNodes(_flowChartNodes, Nothing)
        DrawNodes(e.Graphics, _flowChartNodes)
        If _drawNetRectangle Then e.Graphics.DrawRectangle(Pens.Gray, _netRectangle)
    End Sub

    ''' <summary>
    ''' Places the unplaced nodes of a row: the top row centred across the panel, children centred
    ''' under their parent; a node added later goes right of the placed nodes before it in its row.
    ''' </summary>
    Private Sub PlaceNodes(ByVal nodes As FlowChartNodeCollection, ByVal parent As FlowChartNode)
        Dim rowWidth As Integer = nodes.Count * (NodeWidth + NodeGap) - NodeGap
        Dim x As Integer = CInt(ClientSize.Width / DrawScale - rowWidth) \ 2, y As Integer = NodeGap
        If parent IsNot Nothing Then
            x = parent.Bounds.X + (parent.Bounds.Width - rowWidth) \ 2
            y = parent.Bounds.Bottom + LevelGap
        End If
        For Each node As FlowChartNode In nodes
            If node.Bounds.IsEmpty Then node.Bounds = New Rectangle(x, y, NodeWidth, NodeHeight)
            x = Math.Max(x, node.Bounds.Right) + NodeGap
            PlaceNodes(node.ChildNodes, node)
        Next
    End Sub

    ''' <summary>Links are drawn before boxes, so each box covers the ends of its links.</summary>
    Private Sub DrawNodes(ByVal g As Graphics, ByVal nodes As FlowChartNodeCollection)
        For Each node As FlowChartNode In nodes
            For Each child As FlowChartNode In node.ChildNodes
                DrawLink(g, GetLink(node, child))
            Next
            g.FillRectangle(Brushes.White, node.Bounds)
            g.DrawRectangle(Pens.Black, node.Bounds)
            If node.Selected Then
                For i As Integer = 1 To 8
                    g.FillRectangle(Brushes.SteelBlue, node.GetHandleRectangle(i))
                Next i
            End If
            DrawNodes(g, node.ChildNodes)
        Next
    End Sub

    ''' <summary>A link runs from the middle of the parent's bottom to the middle of the child's top.</summary>
    Friend Function GetLink(ByVal parent As FlowChartNode, ByVal child As FlowChartNode) As Point()
        Return {New Point(parent.Bounds.X + parent.Bounds.Width \ 2, parent.Bounds.Bottom), _
                New Point(child.Bounds.X + child.Bounds.Width \ 2, child.Bounds.Top)}
    End Function

    Private Sub DrawLink(ByVal g As Graphics, ByVal link() As Point)
        g.DrawLine(Pens.Black, link(0), link(1))
        Dim dx As Single = link(1).X - link(0).X, dy As Single = link(1).Y - link(0).Y
        Dim length As Single = CSng(Math.Sqrt(dx * dx + dy * dy))
        If _linkMode <> LinkMode.Directed OrElse length = 0 Then Exit Sub
        ' The arrow head is 8 long and 8 wide, its point on the child's top.
        dx = dx / length * 8 : dy = dy / length * 8
        g.FillPolygon(Brushes.Black, New PointF() {link(1), _
            New PointF(link(1).X - dx - dy / 2, link(1).Y - dy + dx / 2), _
            New PointF(link(1).X - dx + dy / 2, link(1).Y - dy - dx / 2)})
    End Sub

    ''' <summary>Every node, each before its children, so later ones are drawn on top.</summary>
    Private Function AllNodes(ByVal nodes As FlowChartNodeCollection, Optional ByVal result As List(Of FlowChartNode) = Nothing) As List(Of FlowChartNode)
        If result Is Nothing Then result = New List(Of FlowChartNode)
        For Each node As FlowChartNode In nodes
            result.Add(node)
            AllNodes(node.ChildNodes, result)
        Next
        Return result
    End Function

    Friend Shared Function GetNormalizedRectangle(ByVal p1 As Point, ByVal p2 As Point) As Rectangle
        Return Rectangle.FromLTRB(Math.Min(p1.X, p2.X), Math.Min(p1.Y, p2.Y), Math.Max(p1.X, p2.X), Math.Max(p1.Y, p2.Y))
    End Function
#End Region

#Region "Mouse (as ReportObjects.ToolPointer)"
    Private Enum DragMode
        None
        NetSelection
        Move
        Size
    End Enum
    Private dragging As DragMode
    Private lastPoint, startPoint As Point

    Private Function ToChart(ByVal e As MouseEventArgs) As Point
        Return New Point(CInt(e.X / DrawScale), CInt(e.Y / DrawScale))
    End Function

    Private Sub UnselectAll()
        For Each node As FlowChartNode In AllNodes(_flowChartNodes)
            node.Selected = False
        Next
    End Sub

    Private Sub FlowChartPanel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        dragging = DragMode.None
        Dim mousePoint As Point = ToChart(e)
        Dim nodes As List(Of FlowChartNode) = AllNodes(_flowChartNodes)
        ' A handle of a selected node starts resizing that node alone.
        For Each node As FlowChartNode In nodes
            Dim handle As Integer = node.HitTest(mousePoint)
            If handle > 0 Then
                dragging = DragMode.Size
                ResizedObject = node
                ResizedObjectHandle = handle
                UnselectAll()
                node.Selected = True
                Exit For
            End If
        Next

        Dim alone As Boolean = _selectionMode = SelectionMode.Single OrElse (Control.ModifierKeys And Keys.Control) = 0
        If dragging = DragMode.None Then
            ' The node drawn on top wins.
            Dim hit As FlowChartNode = nodes.FindLast(Function(n) n.HitTest(mousePoint) = 0)
            If hit IsNot Nothing Then
                ' Pressing on a selected node keeps the selection, so the group moves together.
                dragging = DragMode.Move
                If alone AndAlso Not hit.Selected Then UnselectAll()
                hit.Selected = True
                Cursor = Cursors.SizeAll
            End If
        End If

        If dragging = DragMode.None Then
            If alone Then UnselectAll()
            If _selectionMode = SelectionMode.Multiple Then
                dragging = DragMode.NetSelection
                DrawNetRectangle = True
            End If
        End If

        lastPoint = mousePoint
        startPoint = mousePoint
        Capture = True
        NetRectangle = GetNormalizedRectangle(startPoint, lastPoint)
        Invalidate()
    End Sub

    Private Sub FlowChartPanel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        Dim mousePoint As Point = ToChart(e)
        If e.Button = Windows.Forms.MouseButtons.None Then
            Dim cur As Cursor = Cursors.Default
            For Each node As FlowChartNode In AllNodes(_flowChartNodes)
                Dim handle As Integer = node.HitTest(mousePoint)
                If handle > 0 Then cur = FlowChartNode.GetHandleCursor(handle)
            Next
            Cursor = cur
        ElseIf e.Button = Windows.Forms.MouseButtons.Left Then
            Dim dx As Integer = mousePoint.X - lastPoint.X, dy As Integer = mousePoint.Y - lastPoint.Y
            lastPoint = mousePoint
            Select Case dragging
                Case DragMode.Size
                    If ResizedObject IsNot Nothing Then ResizedObject.MoveHandleTo(mousePoint, ResizedObjectHandle)
                Case DragMode.Move
                    ' Links are drawn from the boxes, so they follow.
                    For Each node As FlowChartNode In AllNodes(_flowChartNodes)
                        If node.Selected Then node.Bounds.Offset(dx, dy)
                    Next
                Case DragMode.NetSelection
                    NetRectangle = GetNormalizedRectangle(startPoint, lastPoint)
            End Select
            Invalidate()
        End If
    End Sub

    Private Sub FlowChartPanel_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        If dragging = DragMode.NetSelection Then
            ' The net replaces the selection; any overlap selects a node.
            UnselectAll()
            For Each node As FlowChartNode In AllNodes(_flowChartNodes)
                If node.Bounds.IntersectsWith(_netRectangle) Then node.Selected = True
            Next
            DrawNetRectangle = False
        End If
        If ResizedObject IsNot Nothing Then
            ResizedObject.Normalize()
            ResizedObject = Nothing
        End If
        dragging = DragMode.None
        Capture = False
        Invalidate()
    End Sub
#End Region
End Class
