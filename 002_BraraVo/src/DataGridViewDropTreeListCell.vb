' Cell that edits its text with the drop-down tree editor and relays that editor's notifications
' to its column. When editing starts, InitializeEditingControl attaches the cell's three
' forwarding handlers and loads the text. DetachEditingControl closes the drop-down and removes
' the same handlers, so the handlers added for one editing session do not stay attached into the
' next. Each forwarding handler looks up its own column and calls the matching method there.
Imports System.Windows.Forms

Friend Class DataGridViewDropTreeListCell
    Inherits DataGridViewTextBoxCell

    Public Sub New()
    End Sub

    Public Overrides ReadOnly Property EditType() As System.Type
        Get
            ' return the control that we support in-cell editing with.
            Return GetType(DataGridViewDropTreeEditingControl)
        End Get
    End Property

    Public Overrides ReadOnly Property ValueType() As System.Type
        Get
            ' Falls back to String when the base reports no value type.
            Return If(MyBase.ValueType, GetType(String))
        End Get
    End Property

    ''' <summary>
    ''' The NumPad0 to F24 span also takes in the numpad operators and the function keys, and F1 and
    ''' F10 are then cut out. For example, Shift+A starts editing, Ctrl+C does not, and Shift+Space
    ''' falls through to the base.
    ''' </summary>
    Public Overrides Function KeyEntersEditMode(ByVal ke As System.Windows.Forms.KeyEventArgs) As Boolean
        ' Return true if the key is a letter, a digit, a punctuation key or a space,
        ' unless F1, F10, Alt or Control is involved.
        ' All other keys will be handle by the DataGridView.
        If ((ke.KeyCode >= Keys.A AndAlso ke.KeyCode <= Keys.Z) OrElse (ke.KeyCode >= Keys.D0 AndAlso ke.KeyCode <= Keys.D9) OrElse (ke.KeyCode >= Keys.NumPad0 AndAlso ke.KeyCode <= Keys.F24) OrElse (ke.KeyCode >= Keys.Oem1 AndAlso ke.KeyCode <= Keys.OemBackslash) OrElse (ke.KeyCode = Keys.Space AndAlso Not ke.Shift)) AndAlso Not (ke.KeyCode = Keys.F1 OrElse ke.KeyCode = Keys.F10 OrElse ke.Alt OrElse ke.Control) Then
            Return True
        Else
            Return MyBase.KeyEntersEditMode(ke)
        End If
    End Function

    Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As System.Windows.Forms.DataGridViewCellStyle)
        MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)

        Dim ctl As DataGridViewDropTreeEditingControl = TryCast(Me.DataGridView.EditingControl, DataGridViewDropTreeEditingControl)
        ' Exits when the grid's editor is of another type, leaving no handlers wired.
        If ctl Is Nothing Then
            Exit Sub
        End If
        AddHandler ctl.SelectedChanged, AddressOf SelectedItem
        AddHandler ctl.DroppedDown, AddressOf ShowPopup
        AddHandler ctl.ClearValue, AddressOf ClearValue
        ' A null or non-string value shows as empty text.
        If TypeOf initialFormattedValue Is String Then
            ctl.TextBox1.Text = CType(initialFormattedValue, String)
        Else
            ctl.TextBox1.Text = String.Empty
        End If
    End Sub

    Public Overrides Sub DetachEditingControl()
        Dim dgv As DataGridView = Me.DataGridView
        If dgv Is Nothing OrElse dgv.EditingControl Is Nothing Then
            Throw New InvalidOperationException()
        End If
        Dim ctl As DropDownTreeList = TryCast(dgv.EditingControl, DropDownTreeList)
        If Not ctl Is Nothing Then
            ctl.TextBox1.ClearUndo()

            ' Closes any open drop-down before the handlers are removed and the base detaches the
            ' editor.
            ctl.Dropped = False
            RemoveHandler ctl.SelectedChanged, AddressOf SelectedItem
            RemoveHandler ctl.DroppedDown, AddressOf ShowPopup
            RemoveHandler ctl.ClearValue, AddressOf ClearValue
        End If
        MyBase.DetachEditingControl()
    End Sub

    Public Sub ShowPopup(ByVal sender As DropDownTreeList)
        ' Throws InvalidCastException unless this cell sits in a DataGridViewDropTreeColumn.
        CType(Me.DataGridView.Columns(Me.ColumnIndex), DataGridViewDropTreeColumn).ShowPopup(sender)
    End Sub

    Public Sub SelectedItem(ByVal sender As DropDownTreeList)
        CType(Me.DataGridView.Columns(Me.ColumnIndex), DataGridViewDropTreeColumn).SelectedItem(sender)
    End Sub

    Public Sub ClearValue(ByVal sender As DropDownTreeList)
        CType(Me.DataGridView.Columns(Me.ColumnIndex), DataGridViewDropTreeColumn).ClearValue(sender)
    End Sub
End Class
