''' <summary>
''' A box on a FlowChartPanel. Its ChildNodes are drawn below it, each linked to it. Bounds stay
''' empty until the panel's layout places the node; after that they change only by dragging.
''' </summary>
Public Class FlowChartNode
    Private _childNodes As New FlowChartNodeCollection(Nothing, Me)
    Friend Bounds As Rectangle
    Friend Selected As Boolean
    ''' <summary>The collection the node was added to; leads up to the panel.</summary>
    Friend Owner As FlowChartNodeCollection

    Public ReadOnly Property ChildNodes() As FlowChartNodeCollection
        Get
            Return _childNodes
        End Get
    End Property

    ' Handles are numbered 1 to 8 as in ReportObjects.Text: clockwise from the top left corner.
    ' These are each handle's place across and down the box (0, half or all of the side).
    Private Shared ReadOnly HandleX() As Single = {0, 0.5, 1, 1, 1, 0.5, 0, 0}
    Private Shared ReadOnly HandleY() As Single = {0, 0, 0, 0.5, 1, 1, 1, 0.5}
    Friend Const HandleSize As Integer = 6

    Friend Function GetHandleRectangle(ByVal handleNumber As Integer) As Rectangle
        Dim x As Integer = Bounds.X + CInt(Bounds.Width * HandleX(handleNumber - 1))
        Dim y As Integer = Bounds.Y + CInt(Bounds.Height * HandleY(handleNumber - 1))
        Return New Rectangle(x - HandleSize \ 2, y - HandleSize \ 2, HandleSize, HandleSize)
    End Function

    ''' <summary>
    ''' The number of the handle at this point, 0 for the box itself or -1 for none. Only a
    ''' selected node reports handles, and they win over the box.
    ''' </summary>
    Friend Function HitTest(ByVal point As Point) As Integer
        If Selected Then
            For i As Integer = 1 To 8
                If GetHandleRectangle(i).Contains(point) Then Return i
            Next i
        End If
        If Bounds.Contains(point) Then Return 0
        Return -1
    End Function

    Friend Shared Function GetHandleCursor(ByVal handleNumber As Integer) As Cursor
        Return {Cursors.SizeNWSE, Cursors.SizeNS, Cursors.SizeNESW, Cursors.SizeWE}((handleNumber - 1) Mod 4)
    End Function

    ''' <summary>
    ''' Moves the sides that the handle sits on to the point. The size may turn negative while
    ''' dragging; Normalize mends it when the drag ends.
    ''' </summary>
    Friend Sub MoveHandleTo(ByVal point As Point, ByVal handleNumber As Integer)
        Dim x1 As Integer = Bounds.Left, y1 As Integer = Bounds.Top
        Dim x2 As Integer = Bounds.Right, y2 As Integer = Bounds.Bottom
        If HandleX(handleNumber - 1) = 0 Then x1 = point.X
        If HandleX(handleNumber - 1) = 1 Then x2 = point.X
        If HandleY(handleNumber - 1) = 0 Then y1 = point.Y
        If HandleY(handleNumber - 1) = 1 Then y2 = point.Y
        Bounds = New Rectangle(x1, y1, x2 - x1, y2 - y1)
    End Sub

    Friend Sub Normalize()
        Bounds = FlowChartPanel.GetNormalizedRectangle(Bounds.Location, New Point(Bounds.Right, Bounds.Bottom))
    End Sub
End Class

''' <summary>
''' The nodes of a panel (panel set) or the children of a node (parent set). A node added after
''' the panel is shown makes the panel draw again, and its layout places it.
''' </summary>
Public Class FlowChartNodeCollection
    Inherits CollectionBase
    Private _panel As FlowChartPanel
    Private _parent As FlowChartNode

    Friend Sub New(ByVal panel As FlowChartPanel, ByVal parent As FlowChartNode)
        _panel = panel
        _parent = parent
    End Sub

    Public Sub Add(ByVal newNode As FlowChartNode)
        List.Add(newNode)
    End Sub

    Friend Function Panel() As FlowChartPanel
        If _panel Is Nothing AndAlso _parent IsNot Nothing AndAlso _parent.Owner IsNot Nothing Then
            Return _parent.Owner.Panel()
        End If
        Return _panel
    End Function

    Protected Overrides Sub OnInsertComplete(ByVal index As Integer, ByVal value As Object)
        CType(value, FlowChartNode).Owner = Me
        If Panel() IsNot Nothing Then Panel().Invalidate()
    End Sub
End Class
