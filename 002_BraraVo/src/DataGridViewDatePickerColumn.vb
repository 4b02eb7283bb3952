' Provides a date-picker column for a DataGridView: a text cell type that names a DateTimePicker
' subclass as its editor, the column that uses that cell as its template, and the editor itself.
' When editing starts, the cell loads the cell text, or today's date, into the picker and
' subscribes to its ValueChanged event. Each change is forwarded to the column, which raises
' OnSelectedDate to its own subscribers. DetachEditingControl removes that subscription again, so
' the two calls must stay paired. The editor tracks its own dropped-down flag, marks the grid cell
' dirty on each value change, and uses Return to toggle that flag, committing the value on close.
Option Strict On
Imports System.Windows.Forms

Friend Class DataGridViewDatePickerCell
    Inherits DataGridViewTextBoxCell

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The grid uses a control of this type as the editor when a cell of this class enters edit
    ''' mode.
    ''' </summary>
    Public Overrides ReadOnly Property EditType() As Type
        Get
            Return GetType(DataGridViewDatePickerEditingControl)
        End Get
    End Property

    ''' <summary>
    ''' Falls back to String when the base returns Nothing, so formatting always has a type to work
    ''' with.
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

    Public Overrides Function KeyEntersEditMode(ByVal ke As System.Windows.Forms.KeyEventArgs) As Boolean
        ' Letters, digits, the NumPad0 to F24 range, OEM punctuation and Space without Shift
        ' start editing. F1, F10 and any Alt or Ctrl combination are excluded and left to the
        ' base rule.
        If ((ke.KeyCode >= Keys.A AndAlso ke.KeyCode <= Keys.Z) OrElse (ke.KeyCode >= Keys.D0 AndAlso ke.KeyCode <= Keys.D9) OrElse ((ke.KeyCode >= Keys.NumPad0 AndAlso ke.KeyCode <= Keys.F24)) OrElse (ke.KeyCode >= Keys.OemSemicolon AndAlso ke.KeyCode <= Keys.Oem102)) OrElse (ke.KeyCode = Keys.Space AndAlso Not ke.Shift) Then
            If Not (ke.KeyCode = Keys.F1 OrElse ke.KeyCode = Keys.F10 OrElse ke.Alt OrElse ke.Control) Then
                Return True
            End If
        End If
        Return MyBase.KeyEntersEditMode(ke)
    End Function

    ''' <summary>
    ''' Base setup runs first so the grid's editing control exists and carries the cell style; if
    ''' that control is of another type, the method stops without subscribing.
    ''' </summary>
    Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)
        MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
        Dim ctl As DataGridViewDatePickerEditingControl = TryCast(DataGridView.EditingControl, DataGridViewDatePickerEditingControl)
        If ctl Is Nothing Then Exit Sub

        ' DirectCast throws InvalidCastException if this cell sits in any column other than a
        ' DataGridViewDatePickerColumn, so this cell type belongs only in that column.
        Dim col As DataGridViewDatePickerColumn = DirectCast(DataGridView.Columns(ColumnIndex), DataGridViewDatePickerColumn)
        ' A string formatted value is copied into the picker text; anything else, such as Nothing
        ' or DBNull, shows today's date instead.
        If TypeOf initialFormattedValue Is String Then
            ctl.Text = CStr(initialFormattedValue)
        Else
            ctl.Text = Today.ToString()
        End If
        ' Subscribes once per edit session; if DetachEditingControl did not remove this same
        ' delegate, each later edit hosted on the same control would add another forward to the
        ' column.
        AddHandler ctl.ValueChanged, AddressOf SelectedDateChanged
    End Sub

    Public Overrides Sub DetachEditingControl()
        Dim dgv As DataGridView = DataGridView

        ' Detaching with no grid or no active editing control throws before anything is unhooked.
        If dgv Is Nothing OrElse dgv.EditingControl Is Nothing Then
            Throw New InvalidOperationException()
        End If

        Dim ctl As DataGridViewDatePickerEditingControl = TryCast(dgv.EditingControl, DataGridViewDatePickerEditingControl)
        If ctl IsNot Nothing Then
            RemoveHandler ctl.ValueChanged, AddressOf SelectedDateChanged
        End If

        MyBase.DetachEditingControl()
    End Sub

    ''' <summary>
    ''' Looks up the owning column by ColumnIndex when the event fires, so the event reaches the
    ''' column this cell belongs to at that moment.
    ''' </summary>
    Private Sub SelectedDateChanged(ByVal s As Object, ByVal e As EventArgs)
        CType(DataGridView.Columns(ColumnIndex), DataGridViewDatePickerColumn).SelectedDateChanged(s, e)
    End Sub
End Class

''' <summary>
''' Column that builds DataGridViewDatePickerCell cells and exposes OnSelectedDate, which
''' SelectedDateChanged raises with the picker as sender.
''' </summary>
Public Class DataGridViewDatePickerColumn
    Inherits DataGridViewColumn

    Private _SelectedDate As Date
    Public Property SelectedDate() As Date
        Get
            Return _SelectedDate
        End Get
        Set(ByVal value As Date)
            _SelectedDate = value
        End Set
    End Property

    Public Event OnSelectedDate(ByVal sender As Object, ByVal e As EventArgs)

    Public Sub SelectedDateChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent OnSelectedDate(sender, e)
    End Sub

    Public Sub New()
        CellTemplate = New DataGridViewDatePickerCell()
        SortMode = DataGridViewColumnSortMode.Automatic
    End Sub


End Class

''' <summary>
''' DateTimePicker subclass hosted as the cell editor; it keeps the row index, grid reference and
''' dirty flag that the grid queries through IDataGridViewEditingControl.
''' </summary>
Friend Class DataGridViewDatePickerEditingControl
    Inherits DateTimePicker
    Implements IDataGridViewEditingControl

    Public Sub New()
        Me.TabStop = False
    End Sub

    Private _rowIndex As Integer
    Public Property EditingControlRowIndex() As Integer Implements IDataGridViewEditingControl.EditingControlRowIndex
        Get
            Return _rowIndex
        End Get
        Set(ByVal value As Integer)
            _rowIndex = value
        End Set
    End Property

    Private _valueChanged As Boolean = False
    Public Property EditingControlValueChanged() As Boolean Implements IDataGridViewEditingControl.EditingControlValueChanged
        Get
            Return _valueChanged
        End Get
        Set(ByVal value As Boolean)
            _valueChanged = value
        End Set
    End Property

    Private Sub NotifyDataGridViewOfValueChange()
        _valueChanged = True
        _dataGridView.NotifyCurrentCellDirty(True)
    End Sub

    Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
        ' Clears the tracked open flag, which raises CloseUp, before the wheel changes the value.
        DroppedDown = False
        MyBase.OnMouseWheel(e)
    End Sub

    Protected Overrides Sub OnValueChanged(ByVal e As EventArgs)
        MyBase.OnValueChanged(e)
        ' Every value change, including the one PreProcessMessage raises on Return, marks the cell
        ' dirty after the base ValueChanged handlers have run; those handlers include the cell's
        ' forward to the column.
        NotifyDataGridViewOfValueChange()
    End Sub

    ''' <summary>
    ''' Open state is tracked locally and kept in step by the OnDropDown and OnCloseUp overrides
    ''' below and by the property setter.
    ''' </summary>
    Private _DroppedDown As Boolean = False
    Public Property DroppedDown() As Boolean
        Get
            Return _DroppedDown
        End Get
        Set(ByVal value As Boolean)
            ' Setting the flag raises the base DropDown or CloseUp event directly through MyBase,
            ' skipping the overrides below; the Debug lines print only in debug builds.
            _DroppedDown = value
            If value Then
                MyBase.OnDropDown(New EventArgs)
                Debug.WriteLine("Mybase.OnDropDown")
            Else
                MyBase.OnCloseUp(New EventArgs)
                Debug.WriteLine("Mybase.OnCloseUp")
            End If
        End Set
    End Property

    Protected Overrides Sub OnDropDown(ByVal eventargs As EventArgs)
        MyBase.OnDropDown(eventargs)
        _DroppedDown = True
    End Sub

    Protected Overrides Sub OnCloseUp(ByVal eventargs As EventArgs)
        MyBase.OnCloseUp(eventargs)
        _DroppedDown = False
    End Sub

    Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle As DataGridViewCellStyle) Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
        Me.Font = dataGridViewCellStyle.Font
        ' Alpha below 255 is forced to opaque for both the picker and the grid's editing panel, so
        ' ARGB 200,255,255,224 becomes 255,255,255,224; the grid reference must already be set.
        If dataGridViewCellStyle.BackColor.A < 255 Then
            Dim c As Color = Color.FromArgb(255, dataGridViewCellStyle.BackColor)
            MyBase.BackColor = c
            _dataGridView.EditingPanel.BackColor = c
        Else
            MyBase.BackColor = dataGridViewCellStyle.BackColor
        End If
        MyBase.ForeColor = dataGridViewCellStyle.ForeColor
    End Sub

    Private _dataGridView As DataGridView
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
            Return Me.Text
        End Get
        Set(ByVal value As Object)
            Me.Text = CStr(value)
        End Set
    End Property

    Public Function EditingControlWantsInputKey(ByVal keyData As Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean Implements IDataGridViewEditingControl.EditingControlWantsInputKey
        ' After the modifier bits are masked off, the picker always keeps the arrow keys and
        ' Return, whatever the grid wants; any other key goes to the grid when the grid asks for
        ' it.
        Select Case keyData And Keys.KeyCode
            Case Keys.Up
                Return True
            Case Keys.Down
                Return True
            Case Keys.Left
                Return True
            Case Keys.Right
                Return True
            Case Keys.Return
                Return True
            Case Else
                Return Not dataGridViewWantsInputKey
        End Select
    End Function

    Public Function GetEditingControlFormattedValue(ByVal context As DataGridViewDataErrorContexts) As Object Implements IDataGridViewEditingControl.GetEditingControlFormattedValue
        Return Me.Text
    End Function

    Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements IDataGridViewEditingControl.PrepareEditingControlForEdit
        ' Marks the cell dirty only when editing did not start with select-all; no text selection
        ' is applied to the picker in either case.
        If Not selectAll Then
            NotifyDataGridViewOfValueChange()
        End If
    End Sub

    Public ReadOnly Property RepositionEditingControlOnValueChange() As Boolean Implements IDataGridViewEditingControl.RepositionEditingControlOnValueChange
        Get
            Return False
        End Get
    End Property
    Const WM_KEYDOWN As Integer = &H100
    Const WM_KEYUP As Integer = &H101

    Public Overrides Function PreProcessMessage(ByRef msg As Message) As Boolean
        Dim key As Keys = CType(msg.WParam.ToInt32 And CInt(Keys.KeyCode), Keys)
        ' Return on key-down is always consumed. While the flag says open, it raises ValueChanged,
        ' which marks the cell dirty and notifies the column, then clears the flag; while closed,
        ' it sets the flag and raises DropDown.
        If msg.Msg = WM_KEYDOWN And key = Keys.Return Then
            If Me.DroppedDown Then
                Me.OnValueChanged(New EventArgs)
                Me.DroppedDown = False
                Return True
            Else
                Me.DroppedDown = True
                Debug.WriteLine("PreProcessMessage Me.DroppedDown=True")
                Return True
            End If
        Else
            Return MyBase.PreProcessMessage(msg)
        End If
    End Function

End Class
