Imports System.Windows.Forms

''' <summary>
''' Editor the grid hosts for DataGridViewDropTreeListCell. Its text is held in the inherited
''' TextBox1, so formatted values are read from and written to that box.
''' </summary>
Friend Class DataGridViewDropTreeEditingControl
    Inherits DropDownTreeList
    Implements IDataGridViewEditingControl

    Private _valueChanged As Boolean
    Private _rowIndex As Integer
    Private _dataGridView As DataGridView

    Public Sub New()
        MyBase.New()
        ' Kept out of the tab order, because the grid moves focus between cells itself.
        MyBase.TabStop = False
        _valueChanged = False
    End Sub

    ''' <summary>
    ''' Marks the edit as dirty so that the grid commits the value. EditingControlDataGridView must
    ''' already be set.
    ''' </summary>
    Private Sub NotifyDataGridViewOfValueChange()
        _valueChanged = True
        _dataGridView.NotifyCurrentCellDirty(True)
    End Sub

    Protected Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Dropped is cleared before the wheel is handled, so the grid does not scroll while the
        ' drop-down is still open.
        Me.Dropped = False
        MyBase.OnMouseWheel(e)
    End Sub

    ''' <summary>
    ''' In this class, only choosing an item or starting an edit without selectAll marks the cell
    ''' dirty. Text typed into TextBox1 does not.
    ''' </summary>
    Public Overrides Sub OnSelectedItem()
        MyBase.OnSelectedItem()
        NotifyDataGridViewOfValueChange()
    End Sub

#Region "IDataGridViewEditingControl"

    Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle As System.Windows.Forms.DataGridViewCellStyle) Implements System.Windows.Forms.IDataGridViewEditingControl.ApplyCellStyleToEditingControl
        MyBase.Font = dataGridViewCellStyle.Font
        ' When alpha is below 255, TextBox1 and the grid's editing panel both get the style colour
        ' with alpha forced to 255. For example, ARGB(128,200,0,0) becomes (255,200,0,0).
        If dataGridViewCellStyle.BackColor.A < 255 Then
            ' Setting the background color of the base control to a non-opaque
            ' color will force this control to repaint itself for every mouse move. 
            ' Therefore, apply a non-opaque color to the editing panel instead.
            Dim opaqueBackColor As Color = Color.FromArgb(255, dataGridViewCellStyle.BackColor)
            MyBase.TextBox1.BackColor = opaqueBackColor
            _dataGridView.EditingPanel.BackColor = opaqueBackColor
        Else
            MyBase.TextBox1.BackColor = dataGridViewCellStyle.BackColor
        End If
        MyBase.TextBox1.ForeColor = dataGridViewCellStyle.ForeColor
        ' Left alignment is fixed here, and the cell style's Alignment is ignored.
        MyBase.TextBox1.WordWrap = True
        MyBase.TextBox1.TextAlign = HorizontalAlignment.Left
    End Sub

    Public ReadOnly Property EditingPanelCursor() As System.Windows.Forms.Cursor Implements System.Windows.Forms.IDataGridViewEditingControl.EditingPanelCursor
        Get
            Return Cursors.Default
        End Get
    End Property

    Public Property EditingControlDataGridView() As System.Windows.Forms.DataGridView Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlDataGridView
        Get
            Return _dataGridView
        End Get
        Set(ByVal value As System.Windows.Forms.DataGridView)
            _dataGridView = value
        End Set
    End Property

    Public Property EditingControlFormattedValue() As Object Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlFormattedValue
        Get
            Return MyBase.TextBox1.Text
        End Get
        Set(ByVal value As Object)
            MyBase.TextBox1.Text = CStr(value)
        End Set
    End Property

    Public Property EditingControlRowIndex() As Integer Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlRowIndex
        Get
            Return _rowIndex
        End Get
        Set(ByVal value As Integer)
            _rowIndex = value
        End Set
    End Property

    Public Property EditingControlValueChanged() As Boolean Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlValueChanged
        Get
            Return _valueChanged
        End Get
        Set(ByVal value As Boolean)
            _valueChanged = value
        End Set
    End Property

    Public Function EditingControlWantsInputKey(ByVal keyData As System.Windows.Forms.Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlWantsInputKey
        ' Drops the modifier bits, so Shift+Left still matches Keys.Left.
        Dim keyCode As Keys = (keyData And Keys.KeyCode)

        Select Case keyCode
            Case Keys.Left
                ' With a selection or the caret past 0, the editor always takes Left. At 0 with no
                ' selection it takes the key only when the grid does not want it.
                If MyBase.TextBox1.SelectionLength <> 0 OrElse MyBase.TextBox1.SelectionStart <> 0 Then
                    Return True
                Else
                    Return Not dataGridViewWantsInputKey
                End If
            Case Keys.Right
                ' With a selection or the caret before the end of the text, the editor always takes
                ' Right. At the end with no selection it takes the key only when the grid does not
                ' want it.
                If MyBase.TextBox1.SelectionLength <> 0 OrElse MyBase.TextBox1.SelectionStart <> MyBase.TextBox1.Text.Length Then
                    Return True
                Else
                    Return Not dataGridViewWantsInputKey
                End If
            ' The editor always keeps Enter rather than passing it to the grid.
            Case Keys.Return
                Return True
            Case Else
                Return Not dataGridViewWantsInputKey
        End Select
    End Function

    Public Function GetEditingControlFormattedValue(ByVal context As System.Windows.Forms.DataGridViewDataErrorContexts) As Object Implements System.Windows.Forms.IDataGridViewEditingControl.GetEditingControlFormattedValue
        Return MyBase.TextBox1.Text
    End Function

    Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements System.Windows.Forms.IDataGridViewEditingControl.PrepareEditingControlForEdit
        If selectAll Then
            MyBase.TextBox1.SelectAll()
        Else
            ' Do not select all the text, but
            ' position the caret at the end of the text
            MyBase.TextBox1.SelectionStart = MyBase.TextBox1.Text.Length
            ' Entering edit without selectAll marks the cell dirty even when the value never
            ' changes.
            NotifyDataGridViewOfValueChange()
        End If
    End Sub

    Public ReadOnly Property RepositionEditingControlOnValueChange() As Boolean Implements System.Windows.Forms.IDataGridViewEditingControl.RepositionEditingControlOnValueChange
        Get
            ' The grid leaves the editor where it is after a value change.
            Return False
        End Get
    End Property
#End Region
End Class
