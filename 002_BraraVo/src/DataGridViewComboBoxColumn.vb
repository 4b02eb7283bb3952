' Defines a grid column that stores combo-box settings and re-raises a selection event, plus a
' ComboBox subclass that acts as a grid editing control. The column keeps its settings in plain
' backing fields and uses DataGridViewComboBoxCell as its cell template. The editing control
' reports each selection change to its owning grid as a dirty cell and splits keys between the
' drop-down list and the grid. It also takes over the Return key, so one press opens the list and
' the next commits the choice and closes it. Its grid reference must be assigned before any
' selection change or style is applied.
Option Strict On
Imports System.Drawing
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

Public Class DataGridViewComboBoxColumn
    Inherits DataGridViewColumn

    Private _dataSource As Object
    Public Property DataSource() As Object
        Get
            Return _dataSource
        End Get
        Set(ByVal value As Object)
            _dataSource = value
        End Set
    End Property

    ''' <summary>
    ''' Created empty with the column; the setter swaps in a different collection instance rather
    ''' than filling the existing one, so anyone holding the old reference keeps the old collection.
    ''' </summary>
    Private _items As New ObjectCollection()

    Public Property Items() As ObjectCollection
        Get
            Return _items
        End Get
        Set(ByVal value As ObjectCollection)
            _items = value
        End Set
    End Property

    Private _displayMember As String = String.Empty
    Public Property DisplayMember() As String
        Get
            Return _displayMember
        End Get
        Set(ByVal value As String)
            _displayMember = value
        End Set
    End Property

    Private _valueMember As String = String.Empty
    Public Property ValueMember() As String
        Get
            Return _valueMember
        End Get
        Set(ByVal value As String)
            _valueMember = value
        End Set
    End Property

    Private _maxDropDownItems As Integer = 8
    Public Property MaxDropDownItems() As Integer
        Get
            Return _maxDropDownItems
        End Get
        Set(ByVal value As Integer)
            _maxDropDownItems = value
        End Set
    End Property

    Private _dropDownWidth As Integer = 100
    Public Property DropDownWidth() As Integer
        Get
            Return _dropDownWidth
        End Get
        Set(ByVal value As Integer)
            _dropDownWidth = value
        End Set
    End Property

    Private _flatStyle As FlatStyle = FlatStyle.Standard
    Public Property FlatStyle() As FlatStyle
        Get
            Return _flatStyle
        End Get
        Set(ByVal value As FlatStyle)
            _flatStyle = value
        End Set
    End Property

    Private _dropDownStyle As ComboBoxStyle = ComboBoxStyle.DropDown
    Public Property DropDownStyle() As ComboBoxStyle
        Get
            Return _dropDownStyle
        End Get
        Set(ByVal value As ComboBoxStyle)
            _dropDownStyle = value
        End Set
    End Property

    Public Event OnSelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Public entry point that re-raises OnSelectedIndexChanged with the caller's sender and
    ''' arguments, letting a cell or control notify the column's subscribers.
    ''' </summary>
    Public Sub SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent OnSelectedIndexChanged(sender, e)
    End Sub

    ''' <summary>
    ''' The grid clones every new cell in this column from this template, and header clicks sort the
    ''' column automatically.
    ''' </summary>
    Public Sub New()
        CellTemplate = New DataGridViewComboBoxCell()
        SortMode = DataGridViewColumnSortMode.Automatic
    End Sub
End Class

''' <summary>
''' ComboBox hosted by the grid while a cell is edited; it keeps its own dirty flag, row index and
''' grid reference, and the grid reads them through the IDataGridViewEditingControl members.
''' </summary>
Friend Class DataGridViewComboBoxEditingControl
    Inherits ComboBox
    Implements IDataGridViewEditingControl

    Public Sub New()
        ' Keeps the hosted control out of the form's tab order.
        Me.TabStop = False
    End Sub

    Private _valueChanged As Boolean = False
    Private _rowIndex As Integer
    Private _dataGridView As DataGridView

    ''' <summary>
    ''' Sets the local changed flag and marks the grid's current cell dirty; _dataGridView must
    ''' already be assigned through EditingControlDataGridView, or this throws a
    ''' NullReferenceException.
    ''' </summary>
    Private Sub NotifyDataGridViewOfValueChange()
        _valueChanged = True
        _dataGridView.NotifyCurrentCellDirty(True)
    End Sub

    Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
        ' Closes an open list before the base wheel handling runs, so the wheel acts on the closed
        ' box instead of the list.
        MyBase.DroppedDown = False
        MyBase.OnMouseWheel(e)
    End Sub

    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
        ' The base runs first so ordinary SelectedIndexChanged handlers fire, then the cell is
        ' marked dirty; a Return press in PreProcessMessage also comes through here.
        MyBase.OnSelectedIndexChanged(e)
        NotifyDataGridViewOfValueChange()
    End Sub

    Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle As DataGridViewCellStyle) Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
        Me.Font = dataGridViewCellStyle.Font
        ' Standard controls reject a translucent BackColor, so an alpha below 255 is raised to
        ' opaque and the editing panel behind the control gets the same colour; for example ARGB
        ' 128,240,240,240 becomes 255,240,240,240.
        If dataGridViewCellStyle.BackColor.A < 255 Then
            Dim c As Color = Color.FromArgb(255, dataGridViewCellStyle.BackColor)
            MyBase.BackColor = c
            _dataGridView.EditingPanel.BackColor = c
        Else
            MyBase.BackColor = dataGridViewCellStyle.BackColor
        End If
        MyBase.ForeColor = dataGridViewCellStyle.ForeColor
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

    ''' <summary>
    ''' Text serves as both the formatted value and what the grid reads back; the setter uses CStr,
    ''' so the value passed in must convert to a string.
    ''' </summary>
    Public Property EditingControlFormattedValue() As Object Implements IDataGridViewEditingControl.EditingControlFormattedValue
        Get
            Return Me.Text
        End Get
        Set(ByVal value As Object)
            Me.Text = CStr(value)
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
        ' Masking with KeyCode drops the Shift, Ctrl and Alt bits, so Shift+Up counts as Up. While
        ' the list is closed the control keeps Up, Down and Return. While it is open, and for
        ' every other key, the control keeps the key only when the grid does not want it.
        Select Case keyData And Keys.KeyCode
            Case Keys.Up
                If Me.DroppedDown Then
                    Return Not dataGridViewWantsInputKey
                Else
                    Return True
                End If
            Case Keys.Down
                If Me.DroppedDown Then
                    Return Not dataGridViewWantsInputKey
                Else
                    Return True
                End If
            Case Keys.Return
                If Me.DroppedDown Then
                    Return Not dataGridViewWantsInputKey
                Else
                    Return True
                End If
            Case Else
                Return Not dataGridViewWantsInputKey
        End Select
    End Function

    Public Function GetEditingControlFormattedValue(ByVal context As DataGridViewDataErrorContexts) As Object Implements IDataGridViewEditingControl.GetEditingControlFormattedValue
        Return Me.Text
    End Function

    ''' <summary>
    ''' With selectAll the whole text is selected; otherwise the cell is marked dirty at once,
    ''' before any selection change.
    ''' </summary>
    Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements IDataGridViewEditingControl.PrepareEditingControlForEdit
        If selectAll Then
            Me.SelectAll()
        Else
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
        ' The low bits of WParam hold the virtual-key code, and masking with KeyCode isolates it
        ' for the comparison below.
        Dim key As Keys = CType(msg.WParam.ToInt32 And CInt(Keys.KeyCode), Keys)
        ' Return on key-down is consumed in both states. If the list is open, it raises a
        ' selection change, which marks the cell dirty, and then closes the list; if the list is
        ' closed, it opens it. Key-up messages and all other keys go to the base handling.
        If msg.Msg = WM_KEYDOWN And key = Keys.Return Then
            If MyBase.DroppedDown Then
                Me.OnSelectedIndexChanged(New System.EventArgs)
                MyBase.DroppedDown = False
                Return True
            Else
                MyBase.DroppedDown = True
                Return True
            End If
        Else
            Return MyBase.PreProcessMessage(msg)
        End If
    End Function


End Class
