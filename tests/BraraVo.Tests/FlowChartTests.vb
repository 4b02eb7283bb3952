Imports System.Reflection
Imports BraraVo

Public Class FlowChartTests

    ' The panel's protected On* methods stand in for the window's paint and mouse messages.
    Private Shared Sub Raise(ByVal c As Control, ByVal name As String, ByVal e As EventArgs)
        ' The lookup is on Control, where the protected On* methods are declared, but Invoke still
        ' dispatches virtually, so FlowChartPanel's overrides run. A misspelt name makes GetMethod
        ' return Nothing, and Invoke then throws.
        GetType(Control).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(c, {e})
    End Sub

    Private Shared Sub Paint(ByVal p As FlowChartPanel)
        ' The panel paints onto an off-screen bitmap of its own size, so the test needs no visible
        ' screen. A zero width or height would make the Bitmap constructor throw. Using disposes
        ' the Graphics before the bitmap.
        Using bmp As New Bitmap(p.Width, p.Height), g As Graphics = Graphics.FromImage(bmp)
            ' The clip rectangle is the whole client area. The tests read node Bounds only after a
            ' paint, so this is the call that gives new nodes their places.
            Raise(p, "OnPaint", New PaintEventArgs(g, p.ClientRectangle))
        End Using
    End Sub

    ''' <summary>
    ''' A zero-length drag (from equal to to) is how the tests click: down, one move that goes
    ''' nowhere, then up.
    ''' </summary>
    Private Shared Sub Drag(ByVal p As FlowChartPanel, ByVal from As Point, ByVal [to] As Point)
        Raise(p, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, from.X, from.Y, 0))
        ' The move reports zero clicks. Only the down and the up count as button presses.
        Raise(p, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, [to].X, [to].Y, 0))
        Raise(p, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, [to].X, [to].Y, 0))
    End Sub

    Private Shared Function Nodes(ByVal c As FlowChartNodeCollection) As FlowChartNode()
        ' ToArray takes a snapshot, so nodes added later do not show up in an array already taken.
        ' Cast throws if any item is not a FlowChartNode.
        Return c.Cast(Of FlowChartNode)().ToArray()
    End Function

    Private Shared Function Centre(ByVal n As FlowChartNode) As Point
        ' Integer halving rounds down. For example, Bounds (10, 20, 51, 31) gives the centre (35,
        ' 35).
        Return New Point(n.Bounds.X + n.Bounds.Width \ 2, n.Bounds.Y + n.Bounds.Height \ 2)
    End Function

    ''' <summary>TestFlowChart as the program opens it, drawn once.</summary>
    Private Shared Function ShownChart(ByRef root As FlowChartNode, ByRef kids() As FlowChartNode) As TestControls.TestFlowChart
        Dim f As New TestControls.TestFlowChart
        ' Show creates the window before the first paint.
        f.Show()
        Paint(f.fcp)
        ' Single throws unless the chart has exactly one top-level node.
        root = Nodes(f.fcp.FlowChartNodes).Single()
        ' kids is fixed at this moment. Children added later are not in it.
        kids = Nodes(root.ChildNodes)
        Return f
    End Function

    <Fact>
    Public Sub ProgramDrawsRootAndTwoLinkedChildren()
        Dim root As FlowChartNode = Nothing, kids() As FlowChartNode = Nothing
        Using f = ShownChart(root, kids)
            Assert.Equal(2, kids.Length)
            ' The designer's Zoom 0 draws unscaled: the root is centred across the panel.
            Assert.InRange(Centre(root).X - f.fcp.ClientSize.Width \ 2, -1, 1)
            For Each k In kids
                Assert.True(f.fcp.ClientRectangle.Contains(k.Bounds))
                Assert.True(k.Bounds.Top > root.Bounds.Bottom)
                ' GetLink gives two points, from the parent's bottom centre to the child's top
                ' centre. Assert.Equal compares the arrays point by point.
                Assert.Equal({New Point(Centre(root).X, root.Bounds.Bottom), New Point(Centre(k).X, k.Bounds.Top)}, f.fcp.GetLink(root, k))
            Next
            ' Siblings placed in the same row must not overlap.
            Assert.False(kids(0).Bounds.IntersectsWith(kids(1).Bounds))

            ' A node added after the panel is shown gets its place below its parent.
            Dim late As New FlowChartNode
            ' The new node has no place yet. It only gets one during the next paint.
            kids(1).ChildNodes.Add(late)
            Paint(f.fcp)
            Assert.True(late.Bounds.Top > kids(1).Bounds.Bottom)
            ' Adding a grandchild must not move the existing row of siblings.
            Assert.Equal(kids(0).Bounds.Top, kids(1).Bounds.Top)
        End Using
    End Sub

    <Fact>
    Public Sub ClickSelectsOneNodeAndDragMovesItWithItsLink()
        Dim root As FlowChartNode = Nothing, kids() As FlowChartNode = Nothing
        Using f = ShownChart(root, kids)
            Drag(f.fcp, Centre(kids(0)), Centre(kids(0)))
            Drag(f.fcp, Centre(kids(1)), Centre(kids(1)))
            ' A second click replaces the selection rather than adding to it.
            Assert.Equal({False, False, True}, {root.Selected, kids(0).Selected, kids(1).Selected})

            ' Rectangle is a structure, so before and other are copies that the drag cannot
            ' change.
            Dim before As Rectangle = kids(1).Bounds, other As Rectangle = kids(0).Bounds
            ' The drag starts on the already selected node, so it moves the node by exactly (15,
            ' 25).
            Drag(f.fcp, Centre(kids(1)), Centre(kids(1)) + New Size(15, 25))
            before.Offset(15, 25)
            Assert.Equal(before, kids(1).Bounds)
            Assert.Equal(other, kids(0).Bounds)
            ' Index 1 is the child end of the link. It follows the moved node's new top centre.
            Assert.Equal(New Point(Centre(kids(1)).X, before.Top), f.fcp.GetLink(root, kids(1))(1))

            ' A click on empty space clears the selection.
            Drag(f.fcp, New Point(1, 1), New Point(1, 1))
            Assert.False(kids(1).Selected)
        End Using
    End Sub

    <Fact>
    Public Sub NetSelectsTouchedNodesOnlyInMultipleMode()
        Dim root As FlowChartNode = Nothing, kids() As FlowChartNode = Nothing
        Using f = ShownChart(root, kids)
            ' One is subtracted from each size so the point stays on the last pixel inside the
            ' client area.
            Dim corner As New Point(f.fcp.ClientSize.Width - 1, f.fcp.ClientSize.Height - 1)
            ' Dragged up and to the left: the net is normalized.
            Drag(f.fcp, corner, New Point(0, root.Bounds.Bottom + 5))
            ' The net runs from just below the root to the bottom of the panel. It touches both
            ' children and misses the root.
            Assert.Equal({False, True, True}, {root.Selected, kids(0).Selected, kids(1).Selected})
            ' The net rectangle is no longer drawn once the button is released.
            Assert.False(f.fcp.DrawNetRectangle)

            f.fcp.SelectionMode = BraraVo.SelectionMode.Single
            ' In Single mode a net covering the whole panel selects nothing, and it also clears
            ' the children selected by the previous net.
            Drag(f.fcp, corner, New Point(0, 0))
            Assert.Equal({False, False, False}, {root.Selected, kids(0).Selected, kids(1).Selected})
        End Using
    End Sub

    <Fact>
    Public Sub HandleDragResizesSelectedNodeAndUpNormalizes()
        Dim root As FlowChartNode = Nothing, kids() As FlowChartNode = Nothing
        Using f = ShownChart(root, kids)
            ' With Zoom 2 the panel's points are twice the nodes' places.
            f.fcp.Zoom = 2
            Dim b As Rectangle = kids(0).Bounds
            ' Clicking at twice the node centre selects the node, so hit testing scales panel
            ' points down by Zoom.
            Drag(f.fcp, New Point(Centre(kids(0)).X * 2, Centre(kids(0)).Y * 2), New Point(Centre(kids(0)).X * 2, Centre(kids(0)).Y * 2))
            Assert.True(kids(0).Selected)

            ' Handle 5 is the bottom right corner.
            Raise(f.fcp, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, b.Right * 2, b.Bottom * 2, 0))
            ' The resize target is taken on mouse down, before any move.
            Assert.Same(kids(0), f.fcp.ResizedObject)
            Assert.Equal(5, f.fcp.ResizedObjectHandle)
            ' A move of 20 by 10 in node units is 40 by 20 panel pixels at Zoom 2.
            Raise(f.fcp, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, (b.Right + 20) * 2, (b.Bottom + 10) * 2, 0))
            Raise(f.fcp, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, (b.Right + 20) * 2, (b.Bottom + 10) * 2, 0))
            ' Only the far corner moves, so X and Y stay the same and the size grows by (20, 10).
            Assert.Equal(New Rectangle(b.X, b.Y, b.Width + 20, b.Height + 10), kids(0).Bounds)
            ' Releasing the button ends the resize and clears the target.
            Assert.Null(f.fcp.ResizedObject)

            ' Dragged past the opposite corner, the box turns over and keeps a positive size.
            Drag(f.fcp, New Point((b.Right + 20) * 2, (b.Bottom + 10) * 2), New Point((b.X - 30) * 2, (b.Y - 20) * 2))
            ' Normalised, this is a box 30 wide and 20 high, with (b.X, b.Y) now its bottom-right
            ' corner.
            Assert.Equal(Rectangle.FromLTRB(b.X - 30, b.Y - 20, b.X, b.Y), kids(0).Bounds)
        End Using
    End Sub

    <Fact>
    Public Sub LateNodesGoBesideThePlacedNodesOfTheirRow()
        Dim root As FlowChartNode = Nothing, kids() As FlowChartNode = Nothing
        Using f = ShownChart(root, kids)
            ' These are the places given at the first paint. The test checks below that adding
            ' nodes does not change them.
            Dim placed() As Rectangle = {root.Bounds, kids(0).Bounds, kids(1).Bounds}
            Dim third As New FlowChartNode, top As New FlowChartNode
            ' The third child joins the root's row after that row has already been placed.
            root.ChildNodes.Add(third)
            f.fcp.FlowChartNodes.Add(top)
            Paint(f.fcp)
            Assert.Equal(placed, {root.Bounds, kids(0).Bounds, kids(1).Bounds})
            ' The late child shares its siblings' row. The next check shows it sits beside them,
            ' not on top of them.
            Assert.Equal(kids(1).Bounds.Top, third.Bounds.Top)
            Assert.False(kids.Any(Function(k) k.Bounds.IntersectsWith(third.Bounds)))
            ' The second top-level node gets its own place away from the existing root.
            Assert.False(top.Bounds.IntersectsWith(root.Bounds))
        End Using
    End Sub
End Class
