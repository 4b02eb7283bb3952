Imports System.ComponentModel
Imports System.Reflection
Imports BraraVo

Public Class GridTests

    ' Runs a protected Control handler (OnKeyPress, OnMouseClick...) as the control's own events would.
    Private Shared Sub Fire(ByVal c As Control, ByVal name As String, ByVal e As Object)
        ' The handler is found on Control by name and invoked virtually, so the override in the
        ' derived editor or grid is the one that runs.
        GetType(Control).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
    End Sub

    Private Shared Function Edit(ByVal g As DataGridView, ByVal col As Integer, ByVal row As Integer) As Control
        ' The grid edits its current cell, so the cell is moved first.
        g.CurrentCell = g(col, row)
        ' False asks the editor not to select all of its text. The assert stops the test if the
        ' cell cannot enter edit mode.
        Assert.True(g.BeginEdit(False))
        ' This is the editor the grid hosts for the column, so its type shows which editing
        ' control the column supplies.
        Return g.EditingControl
    End Function

    Private Shared Function Menu(ByVal g As FlyingGridView) As ContextMenuStrip
        ' The menu is read from a private field. If the field is renamed, GetField returns Nothing
        ' and GetValue throws.
        Return CType(GetType(FlyingGridView).GetField("rowHeaderMenu", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(g), ContextMenuStrip)
    End Function

    <Fact>
    Public Sub TextCellsEditWithTheirOwnEditor()
        Using f As New TestControls.GridForm
            f.Show()
            ' Columns 0 and 1 are text columns edited through the standard text box editor.
            Dim ed As Control = Edit(f.fgv, 0, 0)
            Assert.IsType(Of DataGridViewTextBoxEditingControl)(ed)
            ed.Text = "12"
            ' EndEdit returns True only if the typed text was committed to the cell.
            Assert.True(f.fgv.EndEdit())
            ed = Edit(f.fgv, 1, 0)
            Assert.IsType(Of DataGridViewTextBoxEditingControl)(ed)
            ed.Text = "张三"
            Assert.True(f.fgv.EndEdit())
            ' The value is stored as the typed string "12", not as a number.
            Assert.Equal("12", f.fgv(0, 0).Value)
            Assert.Equal("张三", f.fgv(1, 0).Value)
        End Using
    End Sub

    <Fact>
    Public Sub ComboColumnOffersItsItemsAndKeepsThePick()
        Using f As New TestControls.GridForm
            f.Show()
            Dim col As DataGridViewComboBoxColumn = CType(f.fgv.Columns(2), DataGridViewComboBoxColumn)
            Dim picked As Object = Nothing
            ' The handler records the sender so the test can check that the editing control itself
            ' raises the event.
            AddHandler col.OnSelectedIndexChanged, Sub(s, e) picked = s
            Dim cb As DataGridViewComboBoxEditingControl = Assert.IsType(Of DataGridViewComboBoxEditingControl)(Edit(f.fgv, 2, 0))
            ' DropDownList style allows only the listed items, not free text.
            Assert.Equal(ComboBoxStyle.DropDownList, cb.DropDownStyle)
            Assert.Equal({"男", "女"}, cb.Items.Cast(Of Object)().ToArray())
            ' Opening the editor does not raise the event. Only a change of index does.
            Assert.Null(picked)
            ' Setting the index raises the event at once, within this call.
            cb.SelectedIndex = 1
            Assert.Same(cb, picked)
            Assert.True(f.fgv.EndEdit())
            ' The commit stores the item's text as the cell value.
            Assert.Equal("女", f.fgv(2, 0).Value)
            ' The next edit starts on the cell's value.
            cb = CType(Edit(f.fgv, 2, 0), DataGridViewComboBoxEditingControl)
            Assert.Equal("女", cb.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ComboReturnKeyOpensTheList()
        Using f As New TestControls.GridForm
            f.Show()
            Dim cb As Control = Edit(f.fgv, 2, 0)
            ' The key message carries Keys.Return as its wParam. PreProcessMessage is the path a
            ' key takes before the control's own key handlers.
            Dim m As Message = Message.Create(cb.Handle, &H100, New IntPtr(Keys.Return), IntPtr.Zero)
            ' True means the editor handled Return itself, instead of the grid moving to the next
            ' row.
            Assert.True(cb.PreProcessMessage(m))
            Assert.True(CType(cb, ComboBox).DroppedDown)
            ' The list is closed again before the form is disposed.
            CType(cb, ComboBox).DroppedDown = False
        End Using
    End Sub

    <Fact>
    Public Sub DropListEditorTypesDropsClearsAndSelects()
        Using f As New TestControls.GridForm
            f.Show()
            Dim col As DataGridViewDropListColumn = CType(f.fgv.Columns(3), DataGridViewDropListColumn)
            Dim seen As New List(Of String)
            ' The drop-list events pass the editor as their only argument.
            AddHandler col.OnDroppedDown, Sub(s) seen.Add("drop")
            ' The handler records TextBox1's text as the event fires, so the log shows what the
            ' text was at that moment.
            AddHandler col.OnClearValue, Sub(s) seen.Add("clear:" & s.TextBox1.Text)
            AddHandler col.OnSelectedChanged, Sub(s) seen.Add("selected:" & s.TextBox1.Text)
            Dim ed As DataGridViewDropListEditingControl = Assert.IsType(Of DataGridViewDropListEditingControl)(Edit(f.fgv, 3, 0))
            ' The key that starts the edit is handed to the editor and lands in TextBox1.
            Fire(ed, "OnKeyPress", New KeyPressEventArgs("x"c))
            Assert.Equal("x", ed.TextBox1.Text)
            ' Delete empties TextBox1 first and then raises OnClearValue, which is why the log
            ' entry has nothing after the colon.
            Fire(ed.TextBox1, "OnKeyDown", New KeyEventArgs(Keys.Delete))
            ' Button1 opens the list and raises OnDroppedDown.
            ed.Button1.PerformClick()
            Assert.True(ed.IsDroppedDown)
            ' Wheeling closes the list.
            Fire(ed, "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 1, 1, -120))
            Assert.False(ed.IsDroppedDown)
            ed.TextBox1.Text = "男"
            ' OnSelectedItem reports the current TextBox1 text as the pick.
            ed.OnSelectedItem()
            ' The log holds the three actions in the order they were done. The starting key press
            ' raised none of these events.
            Assert.Equal({"clear:", "drop", "selected:男"}, seen.ToArray())
            Assert.True(f.fgv.EndEdit())
            ' The committed cell value is TextBox1's text.
            Assert.Equal("男", f.fgv(3, 0).Value)
            ' Handlers go with the edit: the next editor reports each action once.
            ed = CType(Edit(f.fgv, 3, 0), DataGridViewDropListEditingControl)
            ' The new editor starts from the stored value.
            Assert.Equal("男", ed.TextBox1.Text)
            seen.Clear()
            ed.Button1.PerformClick()
            Assert.Equal({"drop"}, seen.ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub RowHeaderMenuOpensAtTheClickAndDeletesTheRow()
        Using f As New TestControls.GridForm
            f.Show()
            ' Cells beyond the given values are left empty.
            f.fgv.Rows.Add("1", "a")
            f.fgv.Rows.Add("2", "b")
            f.fgv.Rows(0).Selected = True
            ' Column -1 is the row header. With False, the rectangle is returned whole, not cut to
            ' what is visible.
            Dim r As Rectangle = f.fgv.GetCellDisplayRectangle(-1, 0, False)
            Dim p As New Point(r.X + 5, r.Y + 6)
            ' A right click inside row 0's header, 5 and 6 pixels in, raises the grid's mouse
            ' click.
            Fire(f.fgv, "OnMouseClick", New MouseEventArgs(MouseButtons.Right, 1, p.X, p.Y, 0))
            Dim sm As ContextMenuStrip = Menu(f.fgv)
            Assert.True(sm.Visible)
            ' The menu is placed at the click point converted to screen coordinates.
            Assert.Equal(f.fgv.PointToScreen(p), sm.Location)
            ' Item 0 deletes the selected row, so the row holding "2" moves up to index 0.
            sm.Items(0).PerformClick()
            sm.Close()
            Assert.Equal("2", f.fgv(0, 0).Value)
        End Using
    End Sub

    <Fact>
    Public Sub DeleteActsOnOneSelectedRowUnlessCancelledOrNotAllowed()
        Using f As New TestControls.GridForm
            f.Show()
            f.fgv.Rows.Add("1", "a")
            f.fgv.Rows.Add("2", "b")
            ' Item 0 of the row header menu is the delete command.
            Dim delete As ToolStripItem = Menu(f.fgv).Items(0)
            f.fgv.SelectAll()
            delete.PerformClick()
            ' With more than one row selected, delete does nothing. The count stays at the two
            ' added rows plus the one the grid had before them.
            Assert.Equal(3, f.fgv.Rows.Count)
            f.fgv.ClearSelection()
            f.fgv.Rows(1).Selected = True
            Dim cancel As Boolean = True
            ' The handler reads cancel when it runs, so changing the variable later changes its
            ' answer.
            AddHandler f.fgv.UserDeletingRow, Sub(s, e) e.Cancel = cancel
            ' The handler cancels, so the row stays.
            delete.PerformClick()
            Assert.Equal(3, f.fgv.Rows.Count)
            f.fgv.AllowUserToDeleteRows = False
            cancel = False
            ' With AllowUserToDeleteRows off, nothing is deleted even though the handler no longer
            ' cancels.
            delete.PerformClick()
            Assert.Equal(3, f.fgv.Rows.Count)
            f.fgv.AllowUserToDeleteRows = True
            ' Now allowed and not cancelled, the selected row 1 (value "2") is removed, and "1"
            ' stays first.
            delete.PerformClick()
            Assert.Equal("1", f.fgv(0, 0).Value)
            Assert.Equal(2, f.fgv.Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub CopyPutsTheSelectedCellsOnTheClipboard()
        Using f As New TestControls.GridForm
            f.Show()
            f.fgv.Rows.Add("7", "李四", "男")
            f.fgv.ClearSelection()
            f.fgv.Rows(0).Selected = True
            ' Item 1 copies the selected cells.
            Menu(f.fgv).Items(1).PerformClick()
            ' Contains only requires the three tab-joined cells to appear somewhere in the
            ' clipboard text.
            Assert.Contains("7" & vbTab & "李四" & vbTab & "男", Clipboard.GetText())
        End Using
    End Sub

    <Fact>
    Public Sub NumericTextBoxTakesNumbersAndEmptyOnlyWhenNullable()
        Using f As New TestControls.GridForm
            f.Show()
            Dim nb As NumericTextBox = f.NumericTextBox1
            ' Calling OnKeyPress alone does not change the text. The helper therefore inserts the
            ' character itself when the box accepts it, as typing would, and reports whether it
            ' was accepted.
            Dim typed As Func(Of Char, Boolean) = Function(c)
                                                      Dim e As New KeyPressEventArgs(c)
                                                      Fire(nb, "OnKeyPress", e)
                                                      If Not e.Handled Then nb.SelectedText = c
                                                      Return Not e.Handled
                                                  End Function
            ' Letters are refused.
            Assert.False(typed("a"c))
            ' A leading minus is accepted.
            Assert.True(typed("-"c))
            Assert.True(typed("1"c))
            Assert.True(typed("."c))
            ' A second decimal point is refused.
            Assert.False(typed("."c))
            Assert.True(typed("5"c))
            ' The accepted keys build up "-1.5".
            Assert.Equal("-1.5", nb.Text)
            nb.Text = ""
            Fire(nb, "OnValidating", New CancelEventArgs())
            ' While Nullable is on, an empty box stays empty after validation.
            Assert.Equal("", nb.Text)
            nb.Nullable = False
            Fire(nb, "OnValidating", New CancelEventArgs())
            ' With Nullable off, validating an empty box puts back "-1.5", the text it had before
            ' it was emptied.
            Assert.Equal("-1.5", nb.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Button1TogglesWhetherTheDropDownListOpens()
        Using f As New TestControls.GridForm
            f.Show()
            Dim drops As Integer = 0
            AddHandler f.DropDownList1.DroppedDown, Sub(s) drops += 1
            ' Button1 toggles AllowDroppedDown. The first click turns it off.
            f.Button1.PerformClick()
            Assert.False(f.DropDownList1.AllowDroppedDown)
            f.DropDownList1.Button1.PerformClick()
            Assert.False(f.DropDownList1.IsDroppedDown)
            ' While dropping is not allowed, the list's own button neither opens it nor raises
            ' DroppedDown.
            Assert.Equal(0, drops)
            f.Button1.PerformClick()
            Assert.True(f.DropDownList1.AllowDroppedDown)
            f.DropDownList1.Button1.PerformClick()
            Assert.True(f.DropDownList1.IsDroppedDown)
            ' Once it is allowed again, one press opens the list and raises the event once.
            Assert.Equal(1, drops)
        End Using
    End Sub

    <Fact>
    Public Sub DatePickerAndDropTreeColumnsEditWithTheirOwnEditors()
        Using f As New TestControls.GridForm
            f.Show()
            Dim dp As New DataGridViewDatePickerColumn
            Dim dt As New DataGridViewDropTreeColumn
            f.fgv.Columns.Add(dp)
            ' The two new columns become columns 4 and 5.
            f.fgv.Columns.Add(dt)
            ' The date cell holds a long date string. The drop-tree cell holds two characters of
            ' text.
            f.fgv.Rows.Add("1", "a", "男", "男", New Date(2020, 3, 4).ToLongDateString(), "节点")
            Dim dates As Integer = 0
            AddHandler dp.OnSelectedDate, Sub(s, e) dates += 1
            Dim pk As DataGridViewDatePickerEditingControl = Assert.IsType(Of DataGridViewDatePickerEditingControl)(Edit(f.fgv, 4, 0))
            ' The editor turns the cell's long date string into its Value.
            Assert.Equal(New Date(2020, 3, 4), pk.Value.Date)
            pk.Value = New Date(2021, 5, 6)
            ' Setting Value raises OnSelectedDate exactly once.
            Assert.Equal(1, dates)
            Assert.True(f.fgv.EndEdit())

            Dim dropped As DropDownTreeList = Nothing
            AddHandler dt.OnDroppedDown, Sub(s) dropped = s
            Dim tr As DataGridViewDropTreeEditingControl = Assert.IsType(Of DataGridViewDropTreeEditingControl)(Edit(f.fgv, 5, 0))
            ' The drop-tree editor shows the cell text in TextBox1.
            Assert.Equal("节点", tr.TextBox1.Text)
            ' Without selectAll the caret goes after TextBox1's text.
            tr.PrepareEditingControlForEdit(False)
            ' 2 is the length of the two-character cell text, so the caret sits at its end.
            Assert.Equal(2, tr.TextBox1.SelectionStart)
            tr.Button1.PerformClick()
            ' OnDroppedDown passes the editor itself as its argument.
            Assert.Same(tr, dropped)
            Fire(tr, "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 1, 1, -120))
            ' As with the drop list, wheeling closes the tree's list.
            Assert.False(tr.Dropped)
        End Using
    End Sub

    <Fact>
    Public Sub ArrowKeysMoveTheCaretInsideTheTextAndLeaveTheCellAtItsEdges()
        Using f As New TestControls.GridForm
            f.Show()
            ' The new drop-tree column is column 4, after the four existing columns.
            f.fgv.Columns.Add(New DataGridViewDropTreeColumn)
            f.fgv.Rows.Add("1", "abcd", "男", "男", "abcd")
            For Each col As Integer In {1, 4}
                Dim ed As Control = Edit(f.fgv, col, 0)
                ' For the text column the editor is the TextBox itself. For the drop-tree column
                ' the text lives in TextBox1.
                Dim tb As TextBox = If(col = 1, CType(ed, TextBox), CType(ed, DropDownTreeList).TextBox1)
                ' True tells the editor that the grid wants the key for itself unless the editor
                ' claims it.
                Dim wants As Func(Of Keys, Boolean) = Function(k) CType(ed, IDataGridViewEditingControl).EditingControlWantsInputKey(k, True)
                ' Asked as the grid asks for an arrow it would use itself.
                tb.Select(2, 0)
                ' With the caret inside the text, both arrows stay in the editor.
                Assert.True(wants(Keys.Left))
                Assert.True(wants(Keys.Right))
                tb.Select(0, 0)
                ' At position 0, Left is left to the grid, which moves to another cell.
                Assert.False(wants(Keys.Left))
                tb.Select(4, 0)
                ' At position 4, the end of "abcd", Right is left to the grid.
                Assert.False(wants(Keys.Right))
                ' Each pass commits before the next column is edited.
                Assert.True(f.fgv.EndEdit())
            Next
        End Using
    End Sub

    <Fact>
    Public Sub DropDownTextIsTheValueInTextBox1()
        Using f As New TestControls.GridForm
            f.Show()
            ' What is typed is read as Text; a drop-tree host sets its pick as Text.
            Fire(f.DropDownList1, "OnKeyPress", New KeyPressEventArgs("h"c))
            Assert.Equal("h", f.DropDownList1.Text)
            Dim dt As New DataGridViewDropTreeColumn
            f.fgv.Columns.Add(dt)
            ' The handler sets Text and reports it as the pick, the way a drop-tree host chooses a
            ' value when the list opens.
            AddHandler dt.OnDroppedDown, Sub(s)
                                             s.Text = "研发部"
                                             s.OnSelectedItem()
                                         End Sub
            ' Column 4 is the drop-tree column just added. Pressing its button runs the handler.
            CType(Edit(f.fgv, 4, 0), DropDownTreeList).Button1.PerformClick()
            Assert.True(f.fgv.EndEdit())
            ' The committed value is the Text set in the handler, so Text is the value that
            ' reaches the cell.
            Assert.Equal("研发部", f.fgv(4, 0).Value)
        End Using
    End Sub
End Class
