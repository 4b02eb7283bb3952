' Provides a drop-list column for a DataGridView whose editor derives from DropDownList. When
' editing starts, the cell subscribes to the editor's SelectedChanged, DroppedDown and ClearValue
' events and loads the cell text into its TextBox1. Each of those events is forwarded to the
' owning column, which re-raises it as OnSelectedChanged, OnDroppedDown or OnClearValue with the
' editor as sender. DetachEditingControl removes all three handlers, resets the editor's open
' state and clears the text box's undo buffer. The editor marks the grid cell dirty whenever an
' item is selected and reads and writes its value only through TextBox1.Text.
Imports System.Windows.Forms

Friend Class DataGridViewDropListCell

    Inherits DataGridViewTextBoxCell
    Public Sub New()

        MyBase.New()
    End Sub

    ''' <summary>
    ''' The grid uses this type as the editing control when a cell of this class enters edit mode.
    ''' </summary>
    Public Overrides ReadOnly Property EditType() As Type
        Get
            Return GetType(DataGridViewDropListEditingControl)
        End Get
    End Property

    ''' <summary>
    ''' Returns String when the base value type is Nothing.
    ''' </summary>
    Public Overrides ReadOnly Property ValueType() As Type
        Get
            Dim t As Type = MyBase.ValueType
            If t IsNot Nothing Then
                Return t
            End If
            Return GetType(String)
        End Get
    End Property

    ''' <summary>
    ''' Same edit-start rule as the date picker cell: letters, digits, the NumPad0 to F24 range, OEM
    ''' punctuation and unshifted Space start editing unless the key is F1 or F10 or is combined
    ''' with Alt or Ctrl; everything else falls to the base rule.
    ''' </summary>
    Public Overrides Function KeyEntersEditMode(ByVal ke As System.Windows.Forms.KeyEventArgs) As Boolean
        If ((ke.KeyCode >= Keys.A AndAlso ke.KeyCode <= Keys.Z) OrElse (ke.KeyCode >= Keys.D0 AndAlso ke.KeyCode <= Keys.D9) OrElse ((ke.KeyCode >= Keys.NumPad0 AndAlso ke.KeyCode <= Keys.F24)) OrElse (ke.KeyCode >= Keys.OemSemicolon AndAlso ke.KeyCode <= Keys.Oem102)) OrElse (ke.KeyCode = Keys.Space AndAlso Not ke.Shift) Then
            If Not (ke.KeyCode = Keys.F1 OrElse ke.KeyCode = Keys.F10 OrElse ke.Alt OrElse ke.Control) Then
                Return True
            End If
        End If
        Return MyBase.KeyEntersEditMode(ke)
    End Function

    Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)
        MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
        ' Stops silently if the grid's editing control is not this editor type, so no handlers are
        ' attached.
        Dim ctl As DataGridViewDropListEditingControl = TryCast(DataGridView.EditingControl, DataGridViewDropListEditingControl)
        If ctl Is Nothing Then Exit Sub
        ' Three subscriptions are made per edit session, and DetachEditingControl removes exactly
        ' these three; a handler added here but not removed there would repeat its forward on
        ' later edits.
        AddHandler ctl.SelectedChanged, AddressOf SelectedItem
        AddHandler ctl.DroppedDown, AddressOf ShowPopup
        AddHandler ctl.ClearValue, AddressOf ClearValue

        ' Anything that is not a string, such as Nothing, leaves the text box empty.
        If Not (TypeOf initialFormattedValue Is String) Then
            ctl.TextBox1.Text = String.Empty
        Else
            ctl.TextBox1.Text = CStr(initialFormattedValue)
        End If
    End Sub

    Public Overrides Sub DetachEditingControl()
        Dim dgv As DataGridView = DataGridView

        If dgv Is Nothing OrElse dgv.EditingControl Is Nothing Then
            Throw New InvalidOperationException()
        End If

        ' The cast targets the DropDownList base type, so cleanup runs for any editor derived from
        ' it; clearing undo and the open state keeps one cell's edit history and popup from
        ' carrying into the next edit.
        Dim ctl As DropDownList = TryCast(dgv.EditingControl, DropDownList)
        If ctl IsNot Nothing Then
            ctl.TextBox1.ClearUndo()
            ctl.IsDroppedDown = False
            RemoveHandler ctl.SelectedChanged, AddressOf SelectedItem
            RemoveHandler ctl.DroppedDown, AddressOf ShowPopup
            RemoveHandler ctl.ClearValue, AddressOf ClearValue
        End If

        MyBase.DetachEditingControl()
    End Sub

    ''' <summary>
    ''' Each forwarder below finds the column by ColumnIndex when the event fires; if the cell sits
    ''' outside a DataGridViewDropListColumn, the CType throws InvalidCastException.
    ''' </summary>
    Public Sub ShowPopup(ByVal sender As DropDownList)
        CType(DataGridView.Columns(ColumnIndex), DataGridViewDropListColumn).ShowPopup(sender)
    End Sub

    Public Sub SelectedItem(ByVal sender As DropDownList)
        CType(DataGridView.Columns(ColumnIndex), DataGridViewDropListColumn).SelectedItem(sender)
    End Sub

    Public Sub ClearValue(ByVal sender As DropDownList)
        CType(DataGridView.Columns(ColumnIndex), DataGridViewDropListColumn).ClearValue(sender)
    End Sub
End Class
''' <summary>
''' Column whose own behaviour is to re-raise the three editor events to its subscribers and to
''' supply the cell template with automatic sorting.
''' </summary>
Public Class DataGridViewDropListColumn
    Inherits DataGridViewColumn

    Public Event OnDroppedDown(ByVal sender As DropDownList)

    Public Event OnSelectedChanged(ByVal sender As DropDownList)
    Public Event OnClearValue(ByVal sender As DropDownList)

    Public Sub New()
        CellTemplate = New DataGridViewDropListCell()
        SortMode = DataGridViewColumnSortMode.Automatic
    End Sub

    Public Sub ShowPopup(ByVal sender As DropDownList)
        RaiseEvent OnDroppedDown(sender)
    End Sub

    Public Sub SelectedItem(ByVal sender As DropDownList)
        RaiseEvent OnSelectedChanged(sender)
    End Sub

    Public Sub ClearValue(ByVal sender As DropDownList)
        RaiseEvent OnClearValue(sender)
    End Sub
End Class
''' <summary>
''' DropDownList subclass hosted as the grid editor; it keeps its own dirty flag, row index and grid
''' reference, and the grid reads them through IDataGridViewEditingControl.
''' </summary>
Friend Class DataGridViewDropListEditingControl
    Inherits DropDownList
    Implements IDataGridViewEditingControl
    Public Sub New()
        Me.TabStop = False
    End Sub

    Private _valueChanged As Boolean = False
    Private _rowIndex As Integer
    Private _dataGridView As DataGridView

    ''' <summary>
    ''' Sets the changed flag and marks the grid's current cell dirty; this needs _dataGridView to
    ''' have been assigned through EditingControlDataGridView first.
    ''' </summary>
    Private Sub NotifyDataGridViewOfValueChange()
        _valueChanged = True
        _dataGridView.NotifyCurrentCellDirty(True)
    End Sub

    Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle As DataGridViewCellStyle) Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
        Me.Font = dataGridViewCellStyle.Font
        ' Only TextBox1 receives the colours; a translucent back colour such as ARGB 100,0,0,255
        ' becomes opaque 255,0,0,255 on both the text box and the grid's editing panel.
        If dataGridViewCellStyle.BackColor.A < 255 Then
            Dim c As Color = Color.FromArgb(255, dataGridViewCellStyle.BackColor)
            MyBase.TextBox1.BackColor = c
            _dataGridView.EditingPanel.BackColor = c
        Else
            MyBase.TextBox1.BackColor = dataGridViewCellStyle.BackColor
        End If
        MyBase.TextBox1.ForeColor = dataGridViewCellStyle.ForeColor
    End Sub

    Public ReadOnly Property EditingPanelCursor() As Cursor Implements IDataGridViewEditingControl.EditingPanelCursor
        Get
            Return Cursors.Default
        End Get
    End Property

    Public Property EditingControlDataGridView() As DataGridView Implements IDataGridViewEditingControl.EditingControlDataGridView
        Get
            Return _dataGridView
        End Get
        Set(ByVal value As DataGridView)
            _dataGridView = value
        End Set
    End Property

    Public Property EditingControlFormattedValue() As Object Implements IDataGridViewEditingControl.EditingControlFormattedValue
        Get
            Return Me.TextBox1.Text
        End Get
        Set(ByVal value As Object)
            Me.TextBox1.Text = CStr(value)
        End Set
    End Property

    Public Property EditingControlRowIndex() As Integer Implements IDataGridViewEditingControl.EditingControlRowIndex
        Get
            Return _rowIndex
        End Get
        Set(ByVal value As Integer)
            _rowIndex = value
        End Set
    End Property

    Public Property EditingControlValueChanged() As Boolean Implements IDataGridViewEditingControl.EditingControlValueChanged
        Get
            Return _valueChanged
        End Get
        Set(ByVal value As Boolean)
            _valueChanged = value
        End Set
    End Property

    Public Function EditingControlWantsInputKey(ByVal keyData As Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean Implements IDataGridViewEditingControl.EditingControlWantsInputKey
        Select Case keyData And Keys.KeyCode
            ' Left stays in the text box while there is a selection or the caret is not at
            ' position 0. For text "abc" with the caret at 0 and nothing selected, the key goes to
            ' the grid if the grid wants it. Right works the same way against the end of the text,
            ' which is position 3 in that example.
            Case Keys.Left
                If Me.TextBox1.SelectionLength <> 0 OrElse Me.TextBox1.SelectionStart <> 0 Then
                    Return True
                Else
                    Return Not dataGridViewWantsInputKey
                End If
            Case Keys.Right
                If Me.TextBox1.SelectionLength <> 0 OrElse Me.TextBox1.SelectionStart <> Me.TextBox1.Text.Length Then
                    Return True
                Else
                    Return Not dataGridViewWantsInputKey
                End If
            ' Return is always kept by the editor, whatever the grid wants.
            Case Keys.Return
                Return True
            Case Else
                Return Not dataGridViewWantsInputKey
        End Select
    End Function

    Public Function GetEditingControlFormattedValue(ByVal context As DataGridViewDataErrorContexts) As Object Implements IDataGridViewEditingControl.GetEditingControlFormattedValue
        Return Me.TextBox1.Text
    End Function

    Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements IDataGridViewEditingControl.PrepareEditingControlForEdit
        ' Select-all highlights the whole text; otherwise the caret moves to the end and the cell
        ' is marked dirty at once.
        If selectAll Then
            MyBase.TextBox1.SelectAll()
        Else
            MyBase.TextBox1.SelectionStart = Me.TextBox1.Text.Length
            NotifyDataGridViewOfValueChange()
        End If
    End Sub

    Public ReadOnly Property RepositionEditingControlOnValueChange() As Boolean Implements IDataGridViewEditingControl.RepositionEditingControlOnValueChange
        Get
            Return False
        End Get
    End Property

    Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
        ' Closes the drop-down before the wheel is handled.
        Me.IsDroppedDown = False
        MyBase.OnMouseWheel(e)
    End Sub

    Public Overrides Sub OnSelectedItem()
        ' Base selection handling runs first, then the cell is marked dirty so the grid treats the
        ' new text as a change.
        MyBase.OnSelectedItem()
        NotifyDataGridViewOfValueChange()
    End Sub
End Class
