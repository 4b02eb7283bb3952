' Hosts a report layout editor made of a drawing area, a tree of the report's objects and a
' property grid, all working on the one MelleLio object held in Report. Report must be assigned
' before the form loads, because Load passes it to the drawing area and builds both the tree and
' the add-table menu from it. Selection flows both ways: drawing-area events select the matching
' tree node, and tree selection fills the grid and drives the drawing area's selection, with
' IsDrawAreaActiveSelected keeping the two from undoing each other. Each edit changes the model
' object and its tree node together, then repaints the drawing area.
Imports BraraVo.ReportObjects

Public Class ReportDesigner

    ''' <summary>
    ''' The report being edited. Every handler reads it directly, so it has to be set before Load
    ''' runs.
    ''' </summary>
    Public Report As MelleLio
    ''' <summary>
    ''' Top of the tree. Its Tag stays Nothing, which is how DeleteObject and CMS_Opening tell it
    ''' apart from report objects.
    ''' </summary>
    Private RootNode As TreeNode
    Private DA As DrawArea
    ''' <summary>
    ''' True only while a node selection that came from the drawing area is being handled by
    ''' TV_AfterSelect. The handler resets it to False.
    ''' </summary>
    Private IsDrawAreaActiveSelected As Boolean

    ''' <summary>
    ''' Order matters here: the drawing area must exist and be initialized with Report before its
    ''' events are hooked, and before AddNodes fills the tree that those events search.
    ''' </summary>
    Private Sub ReportDesigner_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        提示信息StatusStripPanel.Text = ""

        DA = New DrawArea
        DA.Initialize(Report)
        DA.ContextMenuStrip = CMS
        SplitContainer2.Panel1.Controls.Add(DA)

        AddHandler DA.SelectedItem, AddressOf OnSelectedObject
        AddHandler DA.UnSelectAll, AddressOf OnUnSelectAll
        AddHandler DA.AddedItem, AddressOf OnAddItem

        ' Adds one submenu item per DataSource table. Clicking one arms the table tool with that
        ' table's name, so a report whose data source has no tables offers nothing to add.
        For i As Integer = 0 To Report.DataSource.Tables.Count - 1
            Dim MI As New ToolStripMenuItem
            MI.Text = Report.DataSource.Tables(i).TableName
            AddHandler MI.Click, AddressOf AddTableMenuItemClick
            ToolStripMenuItem10.DropDownItems.Add(MI)
        Next

        AddNodes()

    End Sub


    ''' <summary>
    ''' Builds the whole tree from Report.ReportObjects. Each object becomes a child of RootNode,
    ''' with the object itself as its Tag. A Table node always gets two children in a fixed order:
    ''' Nodes(0) holds its columns and Nodes(1) holds its row groups. AddTableColumn,
    ''' AddTableRowGroup and CMS_Opening depend on those indices.
    ''' </summary>
    Private Sub AddNodes()
        RootNode = New TreeNode("报表对象设置")
        RootNode.ImageIndex = -1
        RootNode.SelectedImageIndex = -1
        TV.Nodes.Add(RootNode)

        For i As Integer = 0 To Report.ReportObjects.Count - 1
            Dim cn As New TreeNode(Report.ReportObjects(i).Name)
            cn.Tag = Report.ReportObjects(i)
            ' The type test is exact (GetType Is), so a subclass of Text or Table gets no icon and
            ' no child nodes.
            If Report.ReportObjects(i).GetType Is GetType(ReportObjects.Text) Then
                cn.ImageIndex = 0
                cn.SelectedImageIndex = 0
            ElseIf Report.ReportObjects(i).GetType Is GetType(Table) Then
                cn.ImageIndex = 1
                cn.SelectedImageIndex = 1

                Dim t As Table = CType(Report.ReportObjects(i), Table)
                Dim cn2 As TreeNode = New TreeNode("表格列")
                ' A category node's Tag is the collection itself. That makes its Tag non-Nothing
                ' but neither a Table nor a Text, so the other handlers treat it as a node that
                ' cannot be deleted and has no menu.
                cn2.Tag = t.Columns
                cn2.ImageIndex = -1
                cn2.SelectedImageIndex = -1
                cn.Nodes.Add(cn2)

                For j As Integer = 0 To t.Columns.Count - 1
                    Dim cn3 As New TreeNode("列：" & t.Columns(j).MapName)
                    cn3.Tag = t.Columns(j)
                    cn3.ImageIndex = -1
                    cn3.SelectedImageIndex = -1
                    cn2.Nodes.Add(cn3)
                Next

                cn2 = New TreeNode("表格组")
                cn2.Tag = t.RowGroups
                cn2.ImageIndex = -1
                cn2.SelectedImageIndex = -1
                cn.Nodes.Add(cn2)

                For j As Integer = 0 To t.RowGroups.Count - 1
                    Dim cn3 As New TreeNode("组：" & t.RowGroups(j).MapName)
                    cn3.Tag = t.RowGroups(j)
                    cn3.ImageIndex = -1
                    cn3.SelectedImageIndex = -1
                    cn2.Nodes.Add(cn3)
                    ' Stat columns sit one level below their group node. This is why DeleteObject
                    ' finds a stat column's owner at Parent rather than Parent.Parent.
                    For x As Integer = 0 To t.RowGroups(j).StatColumns.Count - 1
                        Dim cn4 As New TreeNode(t.RowGroups(j).StatColumns(x).MapName)
                        cn4.Tag = t.RowGroups(j).StatColumns(x)
                        cn4.ImageIndex = -1
                        cn4.SelectedImageIndex = -1
                        cn3.Nodes.Add(cn4)
                    Next
                Next
            Else
                cn.ImageIndex = -1
                cn.SelectedImageIndex = -1
            End If

            RootNode.Nodes.Add(cn)
        Next
        TV.ExpandAll()
    End Sub

    ''' <summary>
    ''' Raised when the drawing area drops its selection; the grid and the tree are cleared to
    ''' match.
    ''' </summary>
    Private Sub OnUnSelectAll()
        PG.SelectedObject = Nothing
        TV.SelectedNode = Nothing
    End Sub
    ''' <summary>
    ''' Called when the drawing area selects an object. With several objects selected, nothing in
    ''' the tree or grid can show them, so both are cleared. With exactly one, the matching
    ''' top-level node is found by reference. With zero, nothing changes.
    ''' </summary>
    Private Sub OnSelectedObject(ByVal Item As ReportObjects.ReportObject)
        If Report.ReportObjects.SelectionCount > 1 Then
            TV.SelectedNode = Nothing
            PG.SelectedObject = Nothing
        ElseIf Report.ReportObjects.SelectionCount = 1 Then
            For Each node As TreeNode In RootNode.Nodes
                ' The flag is set before SelectedNode because assigning it raises AfterSelect at
                ' once. The handler then sees the flag and leaves the drawing area's own selection
                ' alone instead of clearing it and selecting again. A node that is already
                ' selected raises no AfterSelect, so the flag is set only for a new node.
                If node.Tag Is Item Then IsDrawAreaActiveSelected = TV.SelectedNode IsNot node : TV.SelectedNode = node : Exit For
            Next
        End If
    End Sub

    Private Sub TV_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TV.AfterSelect
        ' The root is recognised by its caption, not by reference. Selecting it puts the whole
        ' report into the grid.
        Select Case e.Node.Text
            Case "报表对象设置"
                PG.SelectedObject = Report
            Case Else
                PG.SelectedObject = e.Node.Tag
                ' When the user clicks a Text or Table node in the tree (flag False), the drawing
                ' area's selection is replaced by that one object and redrawn. When the drawing
                ' area caused the selection, its selection is kept and only the flag is cleared.
                If e.Node.Tag.GetType Is GetType(ReportObjects.Text) Or e.Node.Tag.GetType Is GetType(Table) Then
                    If IsDrawAreaActiveSelected = False Then
                        Report.ReportObjects.UnselectAll()
                        CType(e.Node.Tag, ReportObject).Selected = True
                        DA.Refresh()
                    Else
                        IsDrawAreaActiveSelected = False
                    End If
                Else
                    ' Columns, groups, stat columns and category nodes have no shape of their own,
                    ' so choosing one clears every selection in the drawing area.
                    Report.ReportObjects.UnselectAll()
                    DA.Refresh()
                End If
        End Select

    End Sub


    ''' <summary>
    ''' Keeps the tree captions in step with grid edits. The prefixes match the ones AddNodes uses:
    ''' "列：" for a column, "组：" for a group, and none for a stat column. The repaint runs after any
    ''' property change, not only a rename.
    ''' </summary>
    Private Sub PG_PropertyValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles PG.PropertyValueChanged
        If e.ChangedItem.Label = "Name" Then
            TV.SelectedNode.Text = CStr(e.ChangedItem.Value)
        ElseIf e.ChangedItem.Label = "MapName" Then
            If TV.SelectedNode.Tag.GetType Is GetType(BraraVo.ReportObjects.TableColumn) Then
                TV.SelectedNode.Text = "列：" & CStr(e.ChangedItem.Value)
            ElseIf TV.SelectedNode.Tag.GetType Is GetType(BraraVo.ReportObjects.TableRowGroup) Then
                TV.SelectedNode.Text = "组：" & CStr(e.ChangedItem.Value)
            ElseIf TV.SelectedNode.Tag.GetType Is GetType(BraraVo.ReportObjects.TableRowGroupStatColumn) Then
                TV.SelectedNode.Text = CStr(e.ChangedItem.Value)
            End If
        End If
        DA.Refresh()
    End Sub



    ''' <summary>
    ''' Each kind of node is removed from the collection that owns it, found by walking up the tree.
    ''' The owner of a column or group is at Parent.Parent (category node, then table node); the
    ''' owner of a stat column is its group node at Parent. Category nodes reach the final Else and
    ''' are refused.
    ''' </summary>
    Private Sub DeleteObject(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton5.Click
        ' The root's Tag is Nothing: it is no report object.
        If TV.SelectedNode Is Nothing OrElse TV.SelectedNode.Tag Is Nothing Then
            提示信息StatusStripPanel.Text = "请先选择要删除的报表对象！"
        Else
            If TV.SelectedNode.Tag.GetType Is GetType(Table) Then
                ' Only top-level objects are on screen in the property grid as shapes, so the grid
                ' is cleared before the node goes away.
                Report.ReportObjects.Remove(CType(TV.SelectedNode.Tag, ReportObject))
                PG.SelectedObject = Nothing
                TV.SelectedNode.Parent.Nodes.Remove(TV.SelectedNode)
                提示信息StatusStripPanel.Text = "已成功删除指定表格！"

            ElseIf TV.SelectedNode.Tag.GetType Is GetType(TableColumn) Then
                CType(TV.SelectedNode.Parent.Parent.Tag, Table).Columns.Remove(CType(TV.SelectedNode.Tag, TableColumn))
                TV.SelectedNode.Parent.Nodes.Remove(TV.SelectedNode)
                提示信息StatusStripPanel.Text = "已成功删除指定表格列！"

            ElseIf TV.SelectedNode.Tag.GetType Is GetType(TableRowGroup) Then
                CType(TV.SelectedNode.Parent.Parent.Tag, Table).RowGroups.Remove(CType(TV.SelectedNode.Tag, TableRowGroup))
                TV.SelectedNode.Parent.Nodes.Remove(TV.SelectedNode)
                提示信息StatusStripPanel.Text = "已成功删除指定表格组！"

            ElseIf TV.SelectedNode.Tag.GetType Is GetType(TableRowGroupStatColumn) Then
                CType(TV.SelectedNode.Parent.Tag, TableRowGroup).StatColumns.Remove(CType(TV.SelectedNode.Tag, TableRowGroupStatColumn))
                TV.SelectedNode.Parent.Nodes.Remove(TV.SelectedNode)
                提示信息StatusStripPanel.Text = "已成功删除指定表格组的统计列！"

            ElseIf TV.SelectedNode.Tag.GetType Is GetType(ReportObjects.Text) Then
                Report.ReportObjects.Remove(CType(TV.SelectedNode.Tag, ReportObject))
                PG.SelectedObject = Nothing
                TV.SelectedNode.Parent.Nodes.Remove(TV.SelectedNode)
                提示信息StatusStripPanel.Text = "已成功删除指定文本框！"

            Else
                提示信息StatusStripPanel.Text = "该对象无法删除！"
            End If
            ' One repaint covers every branch, including the refused one.
            DA.Refresh()
        End If

    End Sub


    ''' <summary>
    ''' Raised by the drawing area after it creates an object. The new node goes to index 0, so new
    ''' objects appear at the top of the tree, above the ones AddNodes loaded.
    ''' </summary>
    Private Sub OnAddItem(ByVal Item As ReportObjects.ReportObject)
        Dim NewNode As New TreeNode(Item.Name)
        NewNode.Tag = Item
        RootNode.Nodes.Insert(0, NewNode)
        ' A new table gets the same two category nodes, in the same order, as AddNodes builds.
        ' Without them, the Nodes(0) and Nodes(1) lookups in later edits would have nothing to
        ' find.
        If Item.GetType Is GetType(Table) Then
            Dim NewNode2 As TreeNode
            NewNode2 = New TreeNode("表格列")
            NewNode2.Tag = CType(Item, Table).Columns
            NewNode.Nodes.Add(NewNode2)
            NewNode2 = New TreeNode("表格组")
            NewNode2.Tag = CType(Item, Table).RowGroups
            NewNode.Nodes.Add(NewNode2)
        End If
    End Sub

    ''' <summary>
    ''' Arms the drawing area's text tool; the object itself is created there and reported back
    ''' through AddedItem.
    ''' </summary>
    Private Sub ToolStripMenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem6.Click
        DA.ActiveTool = DrawArea.DrawToolType.Text
    End Sub

    ''' <summary>
    ''' The sender's caption is a DataSource table name, set in Load. It becomes the map name for
    ''' the next table drawn.
    ''' </summary>
    Private Sub AddTableMenuItemClick(ByVal sender As Object, ByVal e As System.EventArgs)
        DA.ActiveTool = DrawArea.DrawToolType.Table
        DA.NewTableMapName = CType(sender, ToolStripMenuItem).Text
    End Sub


    ''' <summary>
    ''' Handler for the "表格列" submenu. The clicked item's caption is a data column name, and it
    ''' becomes both the new column's map name and its header. The column is added to the table's
    ''' collection and, under Nodes(0), to the tree, so the two stay in the same order.
    ''' </summary>
    Private Sub AddTableColumn(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim MI As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        If TV.SelectedNode.Tag.GetType Is GetType(Table) Then
            Dim Column As New BraraVo.ReportObjects.TableColumn
            Column.MapName = MI.Text
            Column.HeadText = MI.Text
            Column.Width = 20
            CType(TV.SelectedNode.Tag, Table).Columns.Add(Column)
            Dim cn3 As New TreeNode("列：" & Column.MapName)
            cn3.Tag = Column
            TV.SelectedNode.Nodes(0).Nodes.Add(cn3)
            TV.SelectedNode.ExpandAll()
            DA.Refresh()
        Else
            提示信息StatusStripPanel.Text = "请先选择表格节点！"
        End If
    End Sub
    ''' <summary>
    ''' Like AddTableColumn, but the new row group goes to the table's RowGroups and under the
    ''' Nodes(1) category node.
    ''' </summary>
    Private Sub AddTableRowGroup(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim MI As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        If TV.SelectedNode.Tag.GetType Is GetType(Table) Then
            Dim Group As New BraraVo.ReportObjects.TableRowGroup
            Group.MapName = MI.Text
            Group.Sort = ""
            CType(TV.SelectedNode.Tag, Table).RowGroups.Add(Group)
            Dim cn3 As New TreeNode("组：" & Group.MapName)
            cn3.Tag = Group
            TV.SelectedNode.Nodes(1).Nodes.Add(cn3)
            TV.SelectedNode.ExpandAll()
            DA.Refresh()
        Else
            提示信息StatusStripPanel.Text = "请先选择表格节点！"
        End If
    End Sub

    ''' <summary>
    ''' Reached two ways. From a group node's own menu, the selected node is the group and the items
    ''' carry no Tag. From a table's "组汇总列" submenu, the selected node is the table and MI.Tag holds
    ''' the target group, so its tree node is found among Nodes(1)'s children by reference. Either
    ''' way, the stat column starts as a Sum of the clicked data column.
    ''' </summary>
    Private Sub AddRowGroupStatColumn(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim MI As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        If TV.SelectedNode.Tag.GetType Is GetType(TableRowGroup) Then
            Dim StatColumn As New BraraVo.ReportObjects.TableRowGroupStatColumn
            StatColumn.MapName = MI.Text
            StatColumn.StatType = BraraVo.ReportObjects.TableRowGroupStatType.Sum
            CType(TV.SelectedNode.Tag, BraraVo.ReportObjects.TableRowGroup).StatColumns.Add(StatColumn)
            Dim cn2 As New TreeNode(StatColumn.MapName)
            cn2.Tag = StatColumn
            TV.SelectedNode.Nodes.Add(cn2)
            TV.SelectedNode.ExpandAll()
            DA.Refresh()
        ElseIf TV.SelectedNode.Tag.GetType Is GetType(Table) Then
            Dim StatColumn As New BraraVo.ReportObjects.TableRowGroupStatColumn
            StatColumn.MapName = MI.Text
            StatColumn.StatType = BraraVo.ReportObjects.TableRowGroupStatType.Sum
            CType(MI.Tag, BraraVo.ReportObjects.TableRowGroup).StatColumns.Add(StatColumn)
            Dim cn2 As New TreeNode(StatColumn.MapName)
            cn2.Tag = StatColumn
            For Each node As TreeNode In TV.SelectedNode.Nodes(1).Nodes
                If node.Tag Is MI.Tag Then
                    node.Nodes.Add(cn2)
                    Exit For
                End If
            Next
            TV.SelectedNode.ExpandAll()
            DA.Refresh()
        Else
            提示信息StatusStripPanel.Text = "请先选择某一表格组节点！"
        End If
    End Sub

    Private Sub ToolStripButton6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton6.Click
        SaveSetting()
    End Sub

    ''' <summary>
    ''' The selected node is a Text here, because CMS_Opening builds this item only for Text nodes.
    ''' The caption is a key of Report.ReportParameters.
    ''' </summary>
    Private Sub BindParameter(ByVal s As Object, ByVal e As System.EventArgs)
        Dim MI As ToolStripMenuItem = CType(s, ToolStripMenuItem)
        Dim Text As ReportObjects.Text = CType(TV.SelectedNode.Tag, ReportObjects.Text)
        Text.Content = MI.Text
        Text.Type = TextType.参数
    End Sub

    ''' <summary>
    ''' Content receives the item's Tag in the form "table.column"; for example, column C1 of table
    ''' T1 gives "T1.C1", as CMS_Opening builds it.
    ''' </summary>
    Private Sub BindField(ByVal s As Object, ByVal e As System.EventArgs)
        Dim MI As ToolStripMenuItem = CType(s, ToolStripMenuItem)
        Dim Text As ReportObjects.Text = CType(TV.SelectedNode.Tag, ReportObjects.Text)
        Text.Content = CStr(MI.Tag)
        Text.Type = TextType.表格数据
    End Sub

    ''' <summary>
    ''' Moves a column one place in both the tree and the column collection, which is held in the
    ''' parent category node's Tag. For example, with four columns, "上移" on index 2 puts the node at
    ''' index 1, and "下移" on index 3 does nothing because 3 equals Count - 1. Re-selecting the node
    ''' keeps it selected after the remove and insert.
    ''' </summary>
    Private Sub MoveTableColumn(ByVal s As Object, ByVal e As System.EventArgs)
        Dim MI As ToolStripMenuItem = CType(s, ToolStripMenuItem)
        Dim ColumnsNode As TreeNode = TV.SelectedNode.Parent
        Dim ColumnNode As TreeNode = TV.SelectedNode
        Dim Index As Integer = ColumnNode.Index

        If MI.Text = "上移" Then
            If Index <> 0 Then
                ColumnsNode.Nodes.Remove(ColumnNode)
                ColumnsNode.Nodes.Insert(Index - 1, ColumnNode)
                TV.SelectedNode = ColumnNode
                CType(ColumnsNode.Tag, BraraVo.ReportObjects.TableColumnCollection).MoveUp(CType(ColumnNode.Tag, TableColumn))
            End If
        Else
            If Index <> ColumnsNode.Nodes.Count - 1 Then
                ColumnsNode.Nodes.Remove(ColumnNode)
                ColumnsNode.Nodes.Insert(Index + 1, ColumnNode)
                TV.SelectedNode = ColumnNode
                CType(ColumnsNode.Tag, BraraVo.ReportObjects.TableColumnCollection).MoveDown(CType(ColumnNode.Tag, TableColumn))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Edits the report's page settings through the standard dialog. ResetPage and the repaint run
    ''' whatever the dialog returns.
    ''' </summary>
    Private Sub ToolStripButton10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton10.Click
        Dim d As New PageSetupDialog
        d.PageSettings = Report.PageSetting
        d.ShowDialog()
        DA.ResetPage()
        DA.Refresh()
    End Sub

    ''' <summary>
    ''' Writes the current layout to the file named by Report.StyleXmlFile.
    ''' </summary>
    Private Sub SaveSetting()
        Report.OutputXmlFile(Report.StyleXmlFile)
        提示信息StatusStripPanel.Text = "已成功保存报表样式！"
    End Sub


    ''' <summary>
    ''' Previews Report.Document in a modal dialog, which is disposed once it closes.
    ''' </summary>
    Private Sub ToolStripButton7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton7.Click
        Dim d As New PrintPreviewDialog
        d.Document = Report.Document
        d.ShowDialog()
        d.Dispose()
    End Sub
    ''' <summary>
    ''' MI.Tag is the object that CMS_Opening stored on the "属性" item. For a Text, the dialog's
    ''' boxes are filled from the object and copied back only on OK. TV.SelectedNode is assumed to
    ''' still be that object's node when it is renamed.
    ''' </summary>
    Private Sub OpenPropertyDialog(ByVal sender As Object, ByVal e As EventArgs)
        Dim MI As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        If MI.Tag.GetType Is GetType(ReportObjects.Text) Then
            Dim T As ReportObjects.Text = CType(MI.Tag, ReportObjects.Text)
            Dim d As New PropertyText
            d.NameTB.Text = T.Name
            d.BindCBX.DataSource = [Enum].GetNames(GetType(TextType))
            d.BindCBX.Text = T.Type.ToString
            ' Only the keys are shown as format samples; the "c"/"d" values are not read in this
            ' method.
            Dim ch As New Hashtable
            ch.Add("¥135,600.00", "c") : ch.Add("2005年3月16日", "d") : ch.Add("2005年03月16日", "d") : ch.Add("2005-3-16", "d") : ch.Add("2005-03-16", "d") : ch.Add("2005年3月16日 3点20分15秒", "d")
            For Each de As DictionaryEntry In ch
                d.FormatCBX.Items.Add(de.Key)
            Next
            d.AllowWrapCB.Checked = T.TextWrap
            d.ContentTB.Text = T.Content
            d.FontTB.Text = T.TextFont.ToString
            d.FontTB.Tag = T.TextFont
            d.ForeColorTB.BackColor = T.FontColor
            d.WidthTB.Text = T.Width.ToString
            d.HeightTB.Text = T.Height.ToString
            ' Each StringAlignment value maps to a caption, and the mapping is reversed after OK.
            ' A caption outside the three cases leaves the alignment as it was.
            Select Case T.Alignment
                Case StringAlignment.Near
                    d.AlignCBX.Text = "居左"
                Case StringAlignment.Center
                    d.AlignCBX.Text = "居中"
                Case StringAlignment.Far
                    d.AlignCBX.Text = "居右"
            End Select
            Select Case T.LineAlignment
                Case StringAlignment.Near
                    d.LineAlignCBX.Text = "居上"
                Case StringAlignment.Center
                    d.LineAlignCBX.Text = "居中"
                Case StringAlignment.Far
                    d.LineAlignCBX.Text = "居下"
            End Select

            If d.ShowDialog = DialogResult.OK Then
                T.Name = d.NameTB.Text
                TV.SelectedNode.Text = T.Name
                T.Content = d.ContentTB.Text
                ' A size is taken only when its box holds a number. Enum.Parse throws unless the
                ' text is a TextType name.
                If IsNumeric(d.WidthTB.Text) Then T.Width = CSng(d.WidthTB.Text)
                If IsNumeric(d.HeightTB.Text) Then T.Height = CSng(d.HeightTB.Text)
                T.Type = [Enum].Parse(GetType(TextType), d.BindCBX.Text)
                T.TextWrap = d.AllowWrapCB.Checked
                T.TextFont = CType(d.FontTB.Tag, Font)
                T.FontColor = d.ForeColorTB.BackColor
                Select Case d.AlignCBX.Text
                    Case "居左" : T.Alignment = StringAlignment.Near
                    Case "居中" : T.Alignment = StringAlignment.Center
                    Case "居右" : T.Alignment = StringAlignment.Far
                End Select
                Select Case d.LineAlignCBX.Text
                    Case "居上" : T.LineAlignment = StringAlignment.Near
                    Case "居中" : T.LineAlignment = StringAlignment.Center
                    Case "居下" : T.LineAlignment = StringAlignment.Far
                End Select
                DA.Refresh()
            End If
        ElseIf MI.Tag.GetType Is GetType(Table) Then
            Dim d As PropertyTable = New PropertyTable
            ' The dialog gets a clone, so Cancel leaves the report's table untouched.
            d.Table = CType(CType(MI.Tag, Table).Clone, Table)
            If d.ShowDialog = DialogResult.OK Then
                ' The dialog edited a copy; its values go back into the report's own table and
                ' columns, which the tree nodes hold. A size is taken only when its box holds a
                ' number.
                Dim T As Table = CType(MI.Tag, Table)
                T.Name = d.NameTB.Text
                TV.SelectedNode.Text = T.Name
                T.MapName = d.MapCBX.Text
                If IsNumeric(d.WidthTB.Text) Then T.Width = CSng(d.WidthTB.Text)
                If IsNumeric(d.HeightTB.Text) Then T.Height = CSng(d.HeightTB.Text)
                If IsNumeric(d.HeadHeightTB.Text) Then T.HeadHeight = CSng(d.HeadHeightTB.Text)
                If IsNumeric(d.RowHeightTB.Text) Then T.RowHeight = CSng(d.RowHeightTB.Text)
                If IsNumeric(d.BorderWidthTB.Text) Then T.BorderWidth = CSng(d.BorderWidthTB.Text)
                T.BorderColor = d.BorderColorTB.BackColor
                T.AutoFillBlankRow = d.AllowFillBlankRowCB.Checked
                ' Columns are paired by index, so this relies on the clone keeping the same count
                ' and order of columns as the original.
                For c As Integer = 0 To T.Columns.Count - 1
                    T.Columns(c).HeadText = d.Table.Columns(c).HeadText
                    T.Columns(c).HeadGroupName = d.Table.Columns(c).HeadGroupName
                    T.Columns(c).Width = d.Table.Columns(c).Width
                Next
                DA.Refresh()
            End If
        End If

    End Sub
    ''' <summary>
    ''' This menu is shared by the tree and the drawing area, so it is rebuilt on every opening from
    ''' TV.SelectedNode, whichever control it opened on. No selection, and root, category and stat
    ''' column nodes, cancel the menu.
    ''' </summary>
    Private Sub CMS_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles CMS.Opening
        ' Both the tree and the drawing area share this menu. It is rebuilt each time it opens and
        ' cancelled for any node not handled below.
        If TV.SelectedNode Is Nothing Then e.Cancel = True : Exit Sub
        If Not TV.SelectedNode.Tag Is Nothing Then
            If TV.SelectedNode.Tag.GetType Is GetType(Table) Then
                e.Cancel = False
                CMS.Items.Clear()
                Dim MI As ToolStripMenuItem
                Dim ST As ToolStripMenuItem
                Dim TS As ToolStripSeparator
                '############################################
                MI = New ToolStripMenuItem
                MI.Text = "取消"
                CMS.Items.Add(MI)
                TS = New ToolStripSeparator
                CMS.Items.Add(TS)
                '############################################
                MI = New ToolStripMenuItem
                MI.Text = "属性"
                MI.Tag = TV.SelectedNode.Tag
                AddHandler MI.Click, AddressOf OpenPropertyDialog
                CMS.Items.Add(MI)
                TS = New ToolStripSeparator
                CMS.Items.Add(TS)
                '############################################
                Dim dt As DataTable = Report.DataSource.Tables(CType(TV.SelectedNode.Tag, BraraVo.ReportObjects.Table).MapName)
                MI = New ToolStripMenuItem
                MI.Text = "表格列"
                CMS.Items.Add(MI)
                For i As Integer = 0 To dt.Columns.Count - 1
                    Dim SMI As New ToolStripMenuItem
                    SMI.Text = dt.Columns(i).ColumnName
                    AddHandler SMI.Click, AddressOf AddTableColumn
                    MI.DropDownItems.Add(SMI)
                Next
                MI = New ToolStripMenuItem
                MI.Text = "表格组"
                CMS.Items.Add(MI)
                For i As Integer = 0 To dt.Columns.Count - 1
                    Dim SMI As New ToolStripMenuItem
                    SMI.Text = dt.Columns(i).ColumnName
                    AddHandler SMI.Click, AddressOf AddTableRowGroup
                    MI.DropDownItems.Add(SMI)
                Next
                MI = New ToolStripMenuItem
                MI.Text = "汇总列"
                CMS.Items.Add(MI)
                ST = New ToolStripMenuItem
                ST.Text = "表汇总列"
                MI.DropDownItems.Add(ST)
                ST = New ToolStripMenuItem
                ST.Text = "组汇总列"
                MI.DropDownItems.Add(ST)
                ' Nodes(1) is the row-group category. Each existing group gets a submenu of data
                ' columns. Each of those items carries the group object in its Tag, so
                ' AddRowGroupStatColumn knows which group to extend.
                Dim pNode As TreeNode = TV.SelectedNode.Nodes(1)
                For Each k As TreeNode In pNode.Nodes
                    Dim SMI As New ToolStripMenuItem
                    SMI.Text = k.Text
                    ST.DropDownItems.Add(SMI)
                    For i As Integer = 0 To dt.Columns.Count - 1
                        Dim SS As New ToolStripMenuItem
                        SS.Tag = k.Tag
                        SS.Text = dt.Columns(i).ColumnName
                        AddHandler SS.Click, AddressOf AddRowGroupStatColumn
                        SMI.DropDownItems.Add(SS)
                    Next
                Next

            ElseIf TV.SelectedNode.Tag.GetType Is GetType(TableRowGroup) Then
                e.Cancel = False
                CMS.Items.Clear()
                Dim ST As ToolStripMenuItem
                ' The selected node is a group, so Parent.Parent is its table node. Its MapName
                ' picks the data table whose columns can become stat columns.
                Dim dt As DataTable = Report.DataSource.Tables(CType(TV.SelectedNode.Parent.Parent.Tag, BraraVo.ReportObjects.Table).MapName)
                For i As Integer = 0 To dt.Columns.Count - 1
                    ST = New ToolStripMenuItem
                    ST.Text = dt.Columns(i).ColumnName
                    AddHandler ST.Click, AddressOf AddRowGroupStatColumn
                    CMS.Items.Add(ST)
                Next

            ElseIf TV.SelectedNode.Tag.GetType Is GetType(TableColumn) Then
                e.Cancel = False
                CMS.Items.Clear()
                Dim ST As ToolStripMenuItem
                ST = New ToolStripMenuItem
                ST.Text = "上移"
                CMS.Items.Add(ST)
                AddHandler ST.Click, AddressOf MoveTableColumn
                ST = New ToolStripMenuItem
                ST.Text = "下移"
                CMS.Items.Add(ST)
                AddHandler ST.Click, AddressOf MoveTableColumn

            ElseIf TV.SelectedNode.Tag.GetType Is GetType(ReportObjects.Text) Then
                e.Cancel = False
                CMS.Items.Clear()
                Dim MI As ToolStripMenuItem
                Dim TS As ToolStripSeparator
                '############################################
                MI = New ToolStripMenuItem
                MI.Text = "取消"
                CMS.Items.Add(MI)
                TS = New ToolStripSeparator
                CMS.Items.Add(TS)
                '############################################
                MI = New ToolStripMenuItem
                MI.Text = "属性"
                MI.Tag = TV.SelectedNode.Tag
                AddHandler MI.Click, AddressOf OpenPropertyDialog
                CMS.Items.Add(MI)
                TS = New ToolStripSeparator
                CMS.Items.Add(TS)
                '############################################
                MI = New ToolStripMenuItem
                MI.Text = "绑定参数"
                CMS.Items.Add(MI)
                ' One item per parameter key, so a report with no parameters gives an empty "绑定参数"
                ' submenu.
                For Each k As DictionaryEntry In Report.ReportParameters
                    Dim SMI As New ToolStripMenuItem
                    SMI.Text = k.Key.ToString
                    AddHandler SMI.Click, AddressOf BindParameter
                    MI.DropDownItems.Add(SMI)
                Next
                '############################################
                MI = New ToolStripMenuItem
                MI.Text = "绑定表格字段"
                CMS.Items.Add(MI)
                For k As Integer = 0 To Report.DataSource.Tables.Count - 1
                    Dim SMI As New ToolStripMenuItem
                    SMI.Text = Report.DataSource.Tables(k).TableName
                    MI.DropDownItems.Add(SMI)
                    For i As Integer = 0 To Report.DataSource.Tables(k).Columns.Count - 1
                        Dim SSMI As New ToolStripMenuItem
                        SSMI.Text = Report.DataSource.Tables(k).Columns(i).ColumnName
                        ' The Tag joins the table name and the column name with a dot. BindField
                        ' stores it unchanged as the text's content.
                        SSMI.Tag = SMI.Text & "." & Report.DataSource.Tables(k).Columns(i).ColumnName
                        AddHandler SSMI.Click, AddressOf BindField
                        SMI.DropDownItems.Add(SSMI)
                    Next
                Next
                MI = New ToolStripMenuItem
                MI.Text = "绑定日期"
                CMS.Items.Add(MI)
                MI = New ToolStripMenuItem
                MI.Text = "绑定页数"
                CMS.Items.Add(MI)
            Else
                e.Cancel = True
            End If
        Else
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Shows or hides the first panel of SplitContainer1, following the item's Checked state at the
    ''' time of the click.
    ''' </summary>
    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        If ToolStripMenuItem2.Checked Then
            SplitContainer1.Panel1Collapsed = False
        Else
            SplitContainer1.Panel1Collapsed = True
        End If
    End Sub

    ''' <summary>
    ''' The same for the second panel of SplitContainer2, which holds the panel beside the drawing
    ''' area.
    ''' </summary>
    Private Sub ToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3.Click
        If ToolStripMenuItem3.Checked Then
            SplitContainer2.Panel2Collapsed = False
        Else
            SplitContainer2.Panel2Collapsed = True
        End If
    End Sub
End Class
