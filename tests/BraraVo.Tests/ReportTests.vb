Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports BraraVo.ReportObjects

''' <summary>
''' ReportForm's buttons and ReportDesigner's commands, run through their own handlers on the
''' report the program loads (c:\aa.xml: a title Text and the 用户 table with five columns).
''' </summary>
Public Class ReportTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of the test class for each test, so each test gets its own form
    ''' and report, and Dispose releases them afterwards.
    ''' </summary>
    Private ReadOnly F As New TestControls.ReportForm
    ''' <summary>
    ''' Set only by Designer(). It stays Nothing in tests that never open the designer, which is why
    ''' Dispose checks it.
    ''' </summary>
    Private D As ReportDesigner

    Public Sub New()
        ' Showing the form creates its controls and raises Load before any test reads R.
        F.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The designer is released before the form, because it works on the report that the form
        ' holds.
        If D IsNot Nothing Then D.Dispose()
        F.Dispose()
    End Sub

    Private ReadOnly Property R As MelleLio
        Get
            Return F.FR
        End Get
    End Property

    Private ReadOnly Property Tbl As Table
        Get
            ' Single fails once the report holds a second table. So tests that add one (a drag
            ' with the table tool, or t2) read the new object from ReportObjects, or read Tbl only
            ' before the addition.
            Return R.ReportObjects.OfType(Of Table)().Single()
        End Get
    End Property

    Private ReadOnly Property Txt As Text
        Get
            Return R.ReportObjects.OfType(Of Text)().Single()
        End Get
    End Property

    Private Shared Function Run(ByVal o As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        ' Calls a non-public instance method by name, so tests can run event handlers directly
        ' instead of sending real input. An unknown name makes GetMethod return Nothing and this
        ' line throw. An exception inside the handler arrives wrapped in a
        ' TargetInvocationException.
        Return o.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(o, args)
    End Function

    ''' <summary>The designer on this report, shown without blocking, as 设计 opens it.</summary>
    Private Function Designer() As ReportDesigner
        ' D is assigned before anything can fail, so Dispose still closes the designer if a later
        ' step throws. Report is set before Show, so whatever the designer builds when shown works
        ' on this report.
        D = New ReportDesigner
        D.Report = R
        D.Show()
        ' Lets the shown designer process its queued layout and paint messages before the test
        ' drives it.
        Settle()
        Return D
    End Function

    Private ReadOnly Property DA As DrawArea
        Get
            ' Reads the designer's private DA field, so Designer() must have run first. With D
            ' still Nothing, GetValue on an instance field throws.
            Return CType(GetType(ReportDesigner).GetField("DA", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(D), DrawArea)
        End Get
    End Property

    ''' <summary>
    ''' Collects every node at every depth, then requires exactly one whose Tag is the very same
    ''' object. Matching is by reference, not equality, and no match or two matches both throw.
    ''' </summary>
    Private Function Node(ByVal tag As Object) As TreeNode
        Dim all As New List(Of TreeNode)
        ' The recursive call uses add itself, which already holds this lambda by the time
        ' add(D.TV.Nodes) runs.
        Dim add As Action(Of TreeNodeCollection) = Sub(ns)
                                                       For Each n As TreeNode In ns
                                                           all.Add(n) : add(n.Nodes)
                                                       Next
                                                   End Sub
        add(D.TV.Nodes)
        Return all.Single(Function(n) n.Tag Is tag)
    End Function

    ''' <summary>
    ''' Selects the node of tag (Nothing: keeps the selection), opens the context menu and clicks
    ''' the item at path.
    ''' </summary>
    Private Sub Menu(ByVal tag As Object, ByVal ParamArray path() As String)
        ' Passing Nothing keeps a selection made some other way, such as the right click in
        ' RightClickOnThePageOpensTheMenuForTheObjectThere.
        If tag IsNot Nothing Then D.TV.SelectedNode = Node(tag)
        Dim e As New System.ComponentModel.CancelEventArgs
        ' The Opening handler runs as the real menu would, so whatever it prepares for the
        ' selected node is in place before items are searched. A cancelled opening means the menu
        ' would not show, so the test fails at once.
        Run(D, "CMS_Opening", D.CMS, e)
        Assert.False(e.Cancel)
        Dim items As ToolStripItemCollection = D.CMS.Items
        Dim mi As ToolStripMenuItem = Nothing
        ' Each path entry descends one level. For ("表格列", "住址"), the loop finds 表格列 among the top
        ' items, then 住址 in its drop-down. OfType skips separators, and First throws when no item
        ' has that text.
        For Each p As String In path
            mi = items.OfType(Of ToolStripMenuItem)().First(Function(m) m.Text = p)
            items = mi.DropDownItems
        Next
        ' Only the last item on the path is clicked. An empty path leaves mi as Nothing and fails
        ' here.
        mi.PerformClick()
    End Sub

    ''' <summary>A left drag on the drawing area from (x1, y1) to (x2, y2), in pixels.</summary>
    Private Sub Drag(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        ' Down, a single move and up: the handlers see one jump straight to the end point. With
        ' equal start and end points this acts as a plain click.
        Run(DA, "DrawArea_MouseDown", DA, New MouseEventArgs(MouseButtons.Left, 1, x1, y1, 0))
        Run(DA, "DrawArea_MouseMove", DA, New MouseEventArgs(MouseButtons.Left, 0, x2, y2, 0))
        Run(DA, "DrawArea_MouseUp", DA, New MouseEventArgs(MouseButtons.Left, 1, x2, y2, 0))
    End Sub

    ''' <summary>
    ''' Runs act on the next modal dialog from a timer, then closes it if act did not, so that the
    ''' ShowDialog started by click returns. An error in act is raised here.
    ''' </summary>
    Private Shared Sub OnDialog(ByVal click As Action, ByVal act As Action(Of Form))
        ' A Windows Forms timer ticks through the message loop, which ShowDialog's modal loop
        ' keeps running. So the tick fires while click() is still blocked inside ShowDialog.
        Dim t As New Timer With {.Interval = 100}
        Dim err As Exception = Nothing
        AddHandler t.Tick, Sub()
                               ' Until the dialog is up, no open form is modal. The tick then
                               ' returns early and the timer polls again every 100 ms.
                               Dim dlg As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Modal)
                               If dlg Is Nothing Then Exit Sub
                               ' The timer stops before act runs, so a tick cannot start act a
                               ' second time while act itself pumps messages, as PreviewPages does
                               ' through Settle.
                               t.Stop()
                               Try
                                   act(dlg)
                               Catch ex As Exception
                                   ' If the exception escaped the tick it would surface on the
                                   ' message loop, not in the test. It is kept and thrown once
                                   ' ShowDialog has returned.
                                   err = ex
                               End Try
                               ' Closing the modal form ends ShowDialog so click() can return. A
                               ' dialog already hidden by act, for instance through its OK button,
                               ' is left alone.
                               If dlg.Visible Then dlg.Close()
                           End Sub
        t.Start()
        click()
        t.Dispose()
        ' Rethrowing here makes a failed assertion inside the dialog fail the test.
        If err IsNot Nothing Then Throw err
    End Sub

    ''' <summary>Lets the form paint, so its preview renders as it does on screen.</summary>
    Private Shared Sub Settle()
        ' Ten rounds of pumping messages with a 20 ms pause between them, about 200 ms in all.
        For i As Integer = 1 To 10
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Next
    End Sub

    ''' <summary>The page count a preview shows: StartPage stops at its last page.</summary>
    Private Shared Function PreviewPages(ByVal c As PrintPreviewControl) As Integer
        ' The preview must have produced its pages before StartPage is clamped against them. For a
        ' two-page document, StartPage becomes 1 and the result is 2.
        Settle()
        c.StartPage = 99
        Return c.StartPage + 1
    End Function

    ''' <summary>The pages a print run makes.</summary>
    Private Function Printed() As Integer
        ' PreviewPrintController renders the pages to in-memory images instead of a printer.
        ' GetPreviewPageInfo returns one entry per page made.
        Dim pc As New System.Drawing.Printing.PreviewPrintController
        ' Because the controller is set on the report's own document, the count comes from the
        ' report's own print handlers.
        R.Document.PrintController = pc
        R.Document.Print()
        Return pc.GetPreviewPageInfo().Length
    End Function

    Private Shared Function Mm(ByVal pixel As Integer) As Single
        Return UnitConvert.PixelToMM(pixel)
    End Function

    ' ---------------- ReportForm's buttons ----------------

    <Fact>
    Public Sub ZoomInAndOut()
        Dim z As Double = R.Zoom
        F.Button1.PerformClick()
        ' Button1 adds 0.25 to Zoom and Button2 takes it away. The comparison uses 3 decimal
        ' places.
        Assert.Equal(z + 0.25, R.Zoom, 3)
        F.Button2.PerformClick()
        Assert.Equal(z, R.Zoom, 3)
        ' At 0.25, Button2 leaves Zoom unchanged, so 0.25 is the lowest zoom reachable by the
        ' button.
        R.Zoom = 0.25
        F.Button2.PerformClick()
        Assert.Equal(0.25, R.Zoom, 3)
    End Sub

    <Fact>
    Public Sub FullPageTurnsAutoZoomOn()
        R.Zoom = 2
        ' Setting Zoom directly is expected to have switched AutoZoom off, which makes the change
        ' by Button3 observable.
        Assert.False(R.AutoZoom)
        F.Button3.PerformClick()
        Assert.True(R.AutoZoom)
    End Sub

    <Fact>
    Public Sub NextAndPreviousPage()
        F.Button6.PerformClick()
        ' Button6 re-renders the preview, and DoEvents lets the page count update before it is
        ' read.
        Application.DoEvents()
        Assert.Equal(2, R.Pages)
        F.Button4.PerformClick()
        ' StartPage counts from 0. With two pages, Button4 stops at 1 and Button5 stops at 0.
        Assert.Equal(1, R.StartPage)
        F.Button4.PerformClick()
        Assert.Equal(1, R.StartPage)
        F.Button5.PerformClick()
        Assert.Equal(0, R.StartPage)
        F.Button5.PerformClick()
        Assert.Equal(0, R.StartPage)
    End Sub

    <Fact>
    Public Sub RefreshRendersChangedDataAndObjects()
        F.Button6.PerformClick()
        Application.DoEvents()
        Assert.Equal(2, R.Pages)
        For i As Integer = 1 To 40
            ' The five values follow the 用户 table's column order, and the fourth varies with i.
            ' Forty more rows push the output from 2 pages to 3.
            R.DataSource.Tables("用户").Rows.Add("人员", "住址", "科目", i, "1")
        Next
        F.Button6.PerformClick()
        Application.DoEvents()
        Assert.Equal(3, R.Pages)
        ' A taller table holds more rows per page, so after the refresh the same rows need only 2
        ' pages.
        Tbl.Height = 500
        F.Button6.PerformClick()
        Application.DoEvents()
        Assert.Equal(2, R.Pages)
    End Sub

    ''' <summary>
    ''' The page count follows Draw's layout: the pages a print run really makes, with a two-band
    ''' header, group headings and footers, and rows that wrap.
    ''' </summary>
    <Fact>
    Public Sub PagesMatchThePagesPrinted()
        Assert.Equal(2, Printed())
        Assert.Equal(2, R.Pages)
        ' Giving a column a head group name produces the second header band. The two row groups
        ' then add headings and footers, so the count rises above 2.
        Tbl.Columns(0).HeadGroupName = "人员"
        Tbl.RowGroups.Add(New TableRowGroup With {.MapName = "科目", .Sort = ""})
        Tbl.RowGroups.Add(New TableRowGroup With {.MapName = "学期", .Sort = ""})
        Dim n As Integer = Printed()
        Assert.Equal(n, R.Pages)
        Assert.True(n > 2)
        ' The groups are removed so that only wrapping adds height. An 8-wide column forces the
        ' third column's text onto several lines per row.
        Tbl.RowGroups.Clear()
        Tbl.Columns(2).RowLineWrap = True
        Tbl.Columns(2).Width = 8
        n = Printed()
        Assert.Equal(n, R.Pages)
        Assert.True(n > 2)
    End Sub

    ''' <summary>
    ''' With a second, longer table a run makes the longer table's pages, each table's rows once;
    ''' every run counts its pages from the first.
    ''' </summary>
    <Fact>
    Public Sub TwoTablesPrintTheLongerTablesPages()
        Dim e As XmlElement = New XmlDocument().CreateElement("Table")
        ' Writing Tbl's style into an XML element and reading it into t2 gives the new table Tbl's
        ' settings.
        Tbl.OutputStyle(e)
        Dim t2 As New Table
        t2.InputStyle(e)
        ' At a height of 30, t2 fits few rows per page, giving 21 pages. Restored to 500, a second
        ' run gives 2 again.
        t2.Height = 30
        R.ReportObjects.Add(t2)
        Assert.Equal(21, Printed())
        Assert.Equal(21, R.Pages)
        t2.Height = 500
        Assert.Equal(2, Printed())
    End Sub

    <Fact>
    Public Sub PrintWritesAPdfOfTheReportPages()
        ' The print button's output is looked for as a PDF under the HOME folder's PDF directory.
        Dim dir As String = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")
        Settle()
        ' Only PDFs written after start count, so files already in the folder are ignored. The
        ' extra second allows for coarse file times.
        Dim start As Date = Date.Now.AddSeconds(-1)
        F.Button7.PerformClick()
        Dim pdf As FileInfo = Nothing
        ' Polls for up to 120 × 500 ms, that is 60 seconds.
        For i As Integer = 1 To 120
            If Directory.Exists(dir) Then pdf = New DirectoryInfo(dir).GetFiles("*.pdf").Where(Function(x) x.LastWriteTime >= start).FirstOrDefault()
            If pdf IsNot Nothing Then Exit For
            Threading.Thread.Sleep(500)
        Next
        Assert.NotNull(pdf)
        ' The file can show up before it has been fully written, so the test waits a little longer
        ' before reading it.
        Threading.Thread.Sleep(1000)
        ' pdfinfo reports the page count. The path is quoted in case it holds spaces, and
        ' redirecting output requires UseShellExecute to be False.
        Dim p As New Process With {.StartInfo = New ProcessStartInfo("pdfinfo", """" & pdf.FullName & """") With {.UseShellExecute = False, .RedirectStandardOutput = True}}
        p.Start()
        Dim info As String = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        ' The \b stops a count such as 20 from matching.
        Assert.Matches("Pages:\s+2\b", info)
    End Sub

    <Fact>
    Public Sub SettingsDialogWorksOnTheReportsDocument()
        OnDialog(Sub() F.Button8.PerformClick(), Sub(dlg) Assert.True(dlg.Visible))
        ' The print dialog must work on the report's own document, so the settings chosen in it
        ' apply to the report's printing.
        Assert.Same(R.Document, F.PrintDialog1.Document)
    End Sub

    <Fact>
    Public Sub PreviewDialogShowsTheReportsDocument()
        Settle()
        OnDialog(Sub() F.Button9.PerformClick(),
                 Sub(dlg)
                     Assert.Same(R.Document, CType(dlg, PrintPreviewDialog).Document)
                     ' PreviewPages runs Settle, which pumps messages inside the tick; OnDialog
                     ' stopped the timer first for this reason.
                     Assert.Equal(2, PreviewPages(CType(dlg, PrintPreviewDialog).PrintPreviewControl))
                 End Sub)
    End Sub

    <Fact>
    Public Sub DesignOpensTheDesignerOnThisReport()
        OnDialog(Sub() F.Button10.PerformClick(),
                 Sub(dlg)
                     Dim rd As ReportDesigner = CType(dlg, ReportDesigner)
                     Assert.Same(R, rd.Report)
                     Assert.Equal(6, rd.ImageList1.Images.Count)
                     Assert.NotNull(rd.ToolStripMenuItem6.Image)
                     ' The root node's two children are the loaded title text and the 用户 table.
                     Assert.Equal(2, rd.TV.Nodes(0).Nodes.Count)
                 End Sub)
    End Sub

    ' ---------------- ReportDesigner's commands ----------------

    <Fact>
    Public Sub AddTextByDragging()
        Designer()
        ' ToolStripMenuItem6 selects the text tool, and the drag then draws the new box.
        D.ToolStripMenuItem6.PerformClick()
        Drag(100, 400, 200, 440)
        ' The new object goes in at index 0, ahead of the loaded text and table, so the report now
        ' holds 3 objects.
        Dim t As Text = CType(R.ReportObjects(0), Text)
        Assert.Equal(3, R.ReportObjects.Count)
        ' A drag of 100 by 40 pixels sets the size, converted to millimetres.
        Assert.Equal(Mm(100), t.Width, 3)
        Assert.Equal(Mm(40), t.Height, 3)
        Assert.Same(t, D.TV.Nodes(0).Nodes(0).Tag)
        ' After one object is drawn, the designer returns to the pointer tool.
        Assert.Equal(DrawArea.DrawToolType.Pointer, DA.ActiveTool)
    End Sub

    <Fact>
    Public Sub AddTableByDragging()
        Designer()
        ' Picks the 用户 entry under ToolStripMenuItem10 as the table tool. The 200-pixel-high drag
        ' becomes the new table's height in millimetres.
        D.ToolStripMenuItem10.DropDownItems.Cast(Of ToolStripMenuItem).Single(Function(m) m.Text = "用户").PerformClick()
        Drag(100, 400, 300, 600)
        Dim t As Table = CType(R.ReportObjects(0), Table)
        Assert.Equal("用户", t.MapName)
        Assert.Equal(Mm(200), t.Height, 3)
        Assert.Equal({"表格列", "表格组"}, D.TV.Nodes(0).Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
    End Sub

    <Fact>
    Public Sub SelectMoveAndResizeOnThePage()
        Designer()
        ' The point at 30 mm by 15 mm, converted to pixels, lies on the title text, so this drag
        ' selects it and moves it 20 pixels right and 10 pixels down.
        Dim x As Integer = UnitConvert.MMToPixel(30), y As Integer = UnitConvert.MMToPixel(15)
        Drag(x, y, x + 20, y + 10)
        Assert.True(Txt.Selected)
        Assert.Same(Txt, D.TV.SelectedNode.Tag)
        Assert.Same(Txt, D.PG.SelectedObject)
        ' Moving the text leaves its 170 width alone. Handle 1's X goes from 20 mm to 20 mm plus
        ' 20 pixels.
        Assert.Equal(170.0F, Txt.Width)
        Assert.Equal(20 + Mm(20), Txt.GetHandle(1).X, 3)
        x = UnitConvert.MMToPixel(Txt.GetHandle(5).X) : y = UnitConvert.MMToPixel(Txt.GetHandle(5).Y)
        ' Pressing on handle 5 resizes instead of moving. Handle 5 follows the pointer 100 pixels
        ' left and 40 pixels down, while handle 1 stays where it was.
        Drag(x, y, x - 100, y + 40)
        Assert.Equal(Mm(x - 100), Txt.GetHandle(5).X, 3)
        Assert.Equal(Mm(y + 40), Txt.GetHandle(5).Y, 3)
        Assert.Equal(20 + Mm(20), Txt.GetHandle(1).X, 3)
    End Sub

    ''' <summary>A click where a new text box lies over the table picks the text box, on top.</summary>
    <Fact>
    Public Sub ClickPicksTheObjectOnTop()
        Designer()
        D.ToolStripMenuItem6.PerformClick()
        Drag(100, 400, 200, 440)
        Dim t As Text = CType(R.ReportObjects(0), Text)
        ' The new box spans 100 to 200 pixels across and 400 to 440 pixels down, so 150, 420 lies
        ' inside it. The 20-pixel drag moves its handle 1 from 100 to 120 pixels.
        Drag(150, 420, 170, 420)
        Assert.True(t.Selected And Not Tbl.Selected)
        Assert.Equal(Mm(120), t.GetHandle(1).X, 3)
    End Sub

    ''' <summary>After a drag of the object already selected, a pick in the tree selects on the page.</summary>
    <Fact>
    Public Sub TreePickAfterDraggingTheSelectedObject()
        Designer()
        Dim x As Integer = UnitConvert.MMToPixel(30), y As Integer = UnitConvert.MMToPixel(15)
        ' The first drag selects the title text and moves it. The second starts where it now lies,
        ' so it drags the object that is already selected.
        Drag(x, y, x + 20, y)
        Drag(x + 20, y, x + 40, y)
        D.TV.SelectedNode = Node(Tbl)
        Assert.True(Tbl.Selected And Not Txt.Selected)
    End Sub

    <Fact>
    Public Sub TreeSelectionAndPropertyGridRename()
        Designer()
        D.TV.SelectedNode = Node(Tbl)
        Assert.Same(Tbl, D.PG.SelectedObject)
        Assert.True(Tbl.Selected)
        ' The search starts at the grid's root, so it finds the Name row wherever the selected row
        ' sits. If several rows are labelled Name, the last one found wins.
        Dim root As GridItem = D.PG.SelectedGridItem
        While root.Parent IsNot Nothing
            root = root.Parent
        End While
        Dim name As GridItem = Nothing
        Dim find As Action(Of GridItem) = Sub(g)
                                              If g.Label = "Name" Then name = g
                                              For Each c As GridItem In g.GridItems : find(c) : Next
                                          End Sub
        find(root)
        ' Setting the value through the descriptor bypasses the grid, which then raises no event.
        ' The handler is therefore run directly, with 表格1 as the old value.
        name.PropertyDescriptor.SetValue(Tbl, "成绩表")
        Run(D, "PG_PropertyValueChanged", D.PG, New PropertyValueChangedEventArgs(name, "表格1"))
        Assert.Equal("成绩表", Tbl.Name)
        Assert.Equal("成绩表", Node(Tbl).Text)
    End Sub

    <Fact>
    Public Sub ContextMenuAddsAColumn()
        Designer()
        Menu(Tbl, "表格列", "住址")
        Assert.Equal(6, Tbl.Columns.Count)
        ' The added column goes at the end, at index 5, headed by the chosen field.
        Assert.Equal("住址", Tbl.Columns(5).HeadText)
        Assert.Equal(200.0F, Tbl.Width)
        Assert.Equal(6, Node(Tbl.Columns).Nodes.Count)
    End Sub

    <Fact>
    Public Sub ContextMenuAddsAGroupAndItsStatColumns()
        Designer()
        Menu(Tbl, "表格组", "科目")
        Dim g As TableRowGroup = Tbl.RowGroups.Single()
        Assert.Equal("科目", g.MapName)
        ' The path 汇总列 > 组汇总列 > 组：科目 > 成绩 adds a stat column to the 科目 group from the table's
        ' menu. With the group's own node selected, the fields are offered one level deep.
        Menu(Tbl, "汇总列", "组汇总列", "组：科目", "成绩")
        Menu(g, "学期")
        ' Stat columns keep the order in which they were added.
        Assert.Equal({"成绩", "学期"}, g.StatColumns.Select(Function(s) s.MapName))
        Assert.Equal(2, Node(g).Nodes.Count)
    End Sub

    <Fact>
    Public Sub ContextMenuMovesAColumnUpAndDown()
        Designer()
        Dim c As TableColumn = Tbl.Columns(1)
        ' 上移 moves column 1 to index 0. Two 下移 clicks then take it to index 2, and each time the
        ' tree node's index follows the column list.
        Menu(c, "上移")
        Assert.Same(c, Tbl.Columns(0))
        Assert.Equal(0, Node(c).Index)
        Menu(c, "下移")
        Menu(c, "下移")
        Assert.Same(c, Tbl.Columns(2))
        Assert.Equal(2, Node(c).Index)
    End Sub

    <Fact>
    Public Sub TextPropertyDialogOkWritesTheText()
        Designer()
        ' The 属性 item opens the dialog modally, so the menu click has to run inside OnDialog.
        OnDialog(Sub() Menu(Txt, "属性"),
                 Sub(dlg)
                     Dim p As PropertyText = CType(dlg, PropertyText)
                     Assert.Equal("用户成绩表", p.ContentTB.Text)
                     p.ContentTB.Text = "成绩"
                     p.WidthTB.Text = "50"
                     ' Button3 applies the dialog's values.
                     p.Button3.PerformClick()
                 End Sub)
        Assert.Equal("成绩", Txt.Content)
        Assert.Equal(50.0F, Txt.Width)
        ' A size box left empty or holding no number keeps the size.
        OnDialog(Sub() Menu(Txt, "属性"),
                 Sub(dlg)
                     Dim p As PropertyText = CType(dlg, PropertyText)
                     p.WidthTB.Text = ""
                     p.HeightTB.Text = "高"
                     p.Button3.PerformClick()
                 End Sub)
        Assert.Equal(50.0F, Txt.Width)
        Assert.Equal(10.0F, Txt.Height)
    End Sub

    <Fact>
    Public Sub TablePropertyDialogOkWritesTheTableAndColumns()
        Designer()
        OnDialog(Sub() Menu(Tbl, "属性"),
                 Sub(dlg)
                     Dim p As PropertyTable = CType(dlg, PropertyTable)
                     ' The dialog opens with the table's current height, 240.
                     Assert.Equal("240", p.HeightTB.Text)
                     p.HeightTB.Text = "200"
                     p.RowHeightTB.Text = "7"
                     p.AllowFillBlankRowCB.Checked = True
                     p.BorderWidthTB.Text = ""
                     ' Changing the list selection switches which column the head text and width
                     ' boxes edit. Going back to column 0 shows 姓名, which proves the edits were
                     ' stored for column 1.
                     p.ColumnsLB.SelectedIndex = 1
                     p.HeadTextTB.Text = "地址"
                     p.ColumnWidthTB.Text = "40"
                     p.ColumnsLB.SelectedIndex = 0
                     Assert.Equal("姓名", p.HeadTextTB.Text)
                     p.Button3.PerformClick()
                 End Sub)
        Assert.Equal(200.0F, Tbl.Height)
        Assert.Equal(7.0F, Tbl.RowHeight)
        Assert.True(Tbl.AutoFillBlankRow)
        Assert.Equal(1.0F, Tbl.BorderWidth)
        Assert.Equal({"姓名", "地址", "科目"}, {Tbl.Columns(0).HeadText, Tbl.Columns(1).HeadText, Tbl.Columns(2).HeadText})
        Assert.Equal(40, Tbl.Columns(1).Width)
        Assert.Equal(30, Tbl.Columns(0).Width)
        ' After this run the total width is 160, and columns 0 and 1 are 30 and 40 wide.
        Assert.Equal(160.0F, Tbl.Width)
    End Sub

    <Fact>
    Public Sub TablePropertyDialogCancelLeavesTheTable()
        Designer()
        OnDialog(Sub() Menu(Tbl, "属性"),
                 Sub(dlg)
                     Dim p As PropertyTable = CType(dlg, PropertyTable)
                     p.HeightTB.Text = "200"
                     p.ColumnsLB.SelectedIndex = 1
                     p.HeadTextTB.Text = "地址"
                     ' Button4 closes the dialog without applying, so the height and head text
                     ' edited above are dropped.
                     p.Button4.PerformClick()
                 End Sub)
        Assert.Equal(240.0F, Tbl.Height)
        Assert.Equal("住址", Tbl.Columns(1).HeadText)
    End Sub

    <Fact>
    Public Sub BindParameter()
        Designer()
        Menu(Txt, "绑定参数", "参数1")
        Assert.Equal("参数1", Txt.Content)
        Assert.Equal(TextType.参数, Txt.Type)
    End Sub

    ''' <summary>A field-bound text is of the type Draw fills from the data, and saves so.</summary>
    <Fact>
    Public Sub BindFieldPrintsTheField()
        Designer()
        ' The menu path picks the 用户 table and then the 姓名 field, which gives the content 用户.姓名.
        Menu(Txt, "绑定表格字段", "用户", "姓名")
        Assert.Equal("用户.姓名", Txt.Content)
        Assert.Equal(TextType.表格数据, Txt.Type)
        Dim file As String = Path.GetTempFileName()
        R.OutputXmlFile(file)
        Dim x As New XmlDocument
        x.Load(file)
        ' The saved XML holds the type as the enum member's name, in the Text element's Type
        ' attribute.
        Assert.Equal("表格数据", x.SelectSingleNode("//Text/@Type").Value)
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub DeleteObjects()
        Designer()
        D.TV.SelectedNode = Node(Tbl.Columns(4))
        ' ToolStripButton5 deletes the object of the selected tree node, whether a single column
        ' or a whole report object, and removes its node.
        D.ToolStripButton5.PerformClick()
        Assert.Equal(4, Tbl.Columns.Count)
        Assert.Equal(4, Node(Tbl.Columns).Nodes.Count)
        Dim t As Text = Txt
        D.TV.SelectedNode = Node(t)
        D.ToolStripButton5.PerformClick()
        Assert.Equal(1, R.ReportObjects.Count)
        Assert.Equal(1, D.TV.Nodes(0).Nodes.Count)
        ' With the root node selected there is no object to delete. Nothing is removed, and the
        ' status bar shows the prompt.
        D.TV.SelectedNode = D.TV.Nodes(0)
        D.ToolStripButton5.PerformClick()
        Assert.Equal(1, R.ReportObjects.Count)
        Assert.Equal("请先选择要删除的报表对象！", D.提示信息StatusStripPanel.Text)
    End Sub

    <Fact>
    Public Sub PageSetupResizesThePage()
        Designer()
        ' The drawing area's width is the page width in pixels. 827 / 100 × 25.4 is 210.058 mm in
        ' portrait and 1169 / 100 × 25.4 is 296.926 mm in landscape.
        Assert.Equal(UnitConvert.MMToPixel(827 / 100 * 25.4), DA.Width)
        ' Landscape is set on the report's page settings while the dialog is open. OnDialog then
        ' closes the dialog without OK, yet the drawing area takes the new width.
        OnDialog(Sub() D.ToolStripButton10.PerformClick(), Sub(dlg) R.PageSetting.Landscape = True)
        Assert.Equal(UnitConvert.MMToPixel(1169 / 100 * 25.4), DA.Width)
    End Sub

    <Fact>
    Public Sub PreviewShowsTheReportsDocument()
        Designer()
        OnDialog(Sub() D.ToolStripButton7.PerformClick(), Sub(dlg) Assert.Equal(2, PreviewPages(CType(dlg, PrintPreviewDialog).PrintPreviewControl)))
    End Sub

    <Fact>
    Public Sub SaveWritesTheLayoutTheNextStartLoads()
        Dim file As String = Path.GetTempFileName()
        R.OutputXmlFile(file)
        ' Pointing StyleXmlFile at the temporary file makes the designer's save write there.
        R.StyleXmlFile = file
        Designer()
        Menu(Tbl, "表格列", "住址")
        D.ToolStripButton6.PerformClick()
        ' A separate report loading the same file stands in for the next start, and it sees the
        ' sixth column.
        Using r2 As New MelleLio
            r2.StyleXmlFile = file
            Assert.Equal(6, r2.ReportObjects.OfType(Of Table)().Single().Columns.Count)
        End Using
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub ShowHidesTheObjectListAndProperties()
        Designer()
        ' Each menu item toggles one panel: ToolStripMenuItem2 the object list and
        ' ToolStripMenuItem3 the properties. A second click brings the panel back.
        D.ToolStripMenuItem2.PerformClick()
        Assert.True(D.SplitContainer1.Panel1Collapsed)
        D.ToolStripMenuItem3.PerformClick()
        Assert.True(D.SplitContainer2.Panel2Collapsed)
        D.ToolStripMenuItem2.PerformClick()
        D.ToolStripMenuItem3.PerformClick()
        Assert.False(D.SplitContainer1.Panel1Collapsed)
        Assert.False(D.SplitContainer2.Panel2Collapsed)
    End Sub

    ''' <summary>A right click on the page selects the object under it for the shared menu.</summary>
    <Fact>
    Public Sub RightClickOnThePageOpensTheMenuForTheObjectThere()
        Designer()
        ' The drawing area uses the designer's own context menu, so Menu and CMS_Opening apply to
        ' right clicks on the page.
        Assert.Same(D.CMS, DA.ContextMenuStrip)
        D.TV.SelectedNode = Node(Txt)
        ' The right click at 50 mm by 100 mm lands on the table, so it replaces the text's
        ' selection from the tree.
        Run(DA, "DrawArea_MouseDown", DA, New MouseEventArgs(MouseButtons.Right, 1, UnitConvert.MMToPixel(50), UnitConvert.MMToPixel(100), 0))
        Assert.Same(Tbl, D.TV.SelectedNode.Tag)
        Assert.True(Tbl.Selected And Not Txt.Selected)
        ' Nothing keeps the selection the right click made, and the menu then adds the group to
        ' that table.
        Menu(Nothing, "表格组", "学期")
        Assert.Equal("学期", Tbl.RowGroups.Single().MapName)
        ' A click on an empty spot selects nothing; a right click there opens no menu.
        Drag(UnitConvert.MMToPixel(5), UnitConvert.MMToPixel(5), UnitConvert.MMToPixel(5), UnitConvert.MMToPixel(5))
        Assert.Null(D.TV.SelectedNode)
        Dim e As New System.ComponentModel.CancelEventArgs
        Run(D, "CMS_Opening", D.CMS, e)
        Assert.True(e.Cancel)
    End Sub

    ''' <summary>With the table and the text net-selected, a press on a table handle resizes the table.</summary>
    <Fact>
    Public Sub PressOnAHandleOfOneOfTheSelectedResizesIt()
        Designer()
        ' A rubber band from 5 mm to 30 mm catches both objects.
        Drag(UnitConvert.MMToPixel(5), UnitConvert.MMToPixel(5), UnitConvert.MMToPixel(30), UnitConvert.MMToPixel(30))
        Assert.True(Tbl.Selected And Txt.Selected)
        Dim x As Integer = UnitConvert.MMToPixel(Tbl.GetHandle(5).X), y As Integer = UnitConvert.MMToPixel(Tbl.GetHandle(5).Y)
        ' The press on the table's handle 5 acts on the table alone and drops the text from the
        ' selection.
        Drag(x, y, x - 40, y - 40)
        Assert.True(Tbl.Selected And Not Txt.Selected)
        Assert.Equal(Mm(x - 40), Tbl.GetHandle(5).X, 3)
    End Sub

    ''' <summary>Null cells print: in a text bound to one and in a wrapping column, with and without groups.</summary>
    <Fact>
    Public Sub NullCellsPrint()
        ' Row 0's 姓名 becomes DBNull, and both the bound text and the wrapping first column read
        ' that cell.
        R.DataSource.Tables("用户").Rows(0)("姓名") = DBNull.Value
        Txt.Type = TextType.表格数据
        Txt.Content = "用户.姓名"
        Tbl.Columns(0).RowLineWrap = True
        Dim n As Integer = Printed()
        Assert.Equal(n, R.Pages)
        Tbl.RowGroups.Add(New TableRowGroup With {.MapName = "科目", .Sort = ""})
        n = Printed()
        Assert.Equal(n, R.Pages)
    End Sub

    ''' <summary>
    ''' A grouped table's page takes a row only with its wrapped height and the group footers and
    ''' headings drawn with it; a new outer group closes and reopens the inner one.
    ''' </summary>
    <Fact>
    Public Sub GroupedTableRowsFitTheirPageAndInnerGroupsCloseWithTheOuter()
        Dim t As DataTable = R.DataSource.Tables("用户")
        ' Four rows in two subjects, A and B, all in the same term. Each has a distinct score, so
        ' a sum shows which rows it took.
        t.Rows.Clear()
        t.Rows.Add("甲", "住址", "A", 1, "1")
        t.Rows.Add("乙", "住址", "A", 2, "1")
        t.Rows.Add("丙", "住址", "B", 4, "1")
        t.Rows.Add("丁", "住址", "B", 8, "1")
        For Each m As String In {"科目", "学期"}
            Tbl.RowGroups.Add(New TableRowGroup With {.MapName = m, .Sort = ""})
            ' 科目 is the outer group and 学期 the inner one, and both sum 成绩.
            Tbl.RowGroups.Last().StatColumns.Add(New TableRowGroupStatColumn("成绩", TableRowGroupStatType.Sum))
        Next
        Tbl.Height = 50
        Using b As New Bitmap(10, 10), g As Graphics = Graphics.FromImage(b)
            ' The millimetre page unit matches Draw's measurements to the Graphics. The 10 by 10
            ' bitmap only supplies a Graphics and does not limit the layout.
            g.PageUnit = GraphicsUnit.Millimeter
            ' Header, two headings and A's rows end at 32; B's two footers, two headings and row would end at 62.
            Assert.True(Tbl.Draw(g))
            ' The first page takes both A rows, so the outer group counts 2. True means more
            ' remains to be drawn.
            Assert.Equal(2, Tbl.RowGroups(0).Records)
            Assert.True(Tbl.Draw(g))
            Assert.Equal(1, Tbl.RowGroups(1).Records)
            ' The second page holds B's first row alone, so the inner sum is 4. The 4D literal is
            ' a Decimal.
            Assert.Equal(4D, Tbl.RowGroups(1).StatColumns(0).StatValue)
            ' The third page takes 丁, and False marks the end of the table.
            Assert.False(Tbl.Draw(g))
            Assert.Equal(3, Tbl.CalTablePages(g))
            t.Rows(1)("住址") = New String("住"c, 200)
            Tbl.Columns(1).RowLineWrap = True
            Assert.True(Tbl.Draw(g))
            ' Once 乙's address wraps, its row no longer fits on the first page. The next Draw lays
            ' out that page again, and the outer group counts only 甲.
            Assert.Equal(1, Tbl.RowGroups(0).Records)
        End Using
    End Sub
End Class
