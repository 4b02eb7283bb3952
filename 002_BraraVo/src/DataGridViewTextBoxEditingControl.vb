' Text box that serves as the grid's in-cell editor for the custom text-box cells. Every text
' change sets the changed flag and tells the grid that the current cell is dirty, and the grid
' reads the edit back through the formatted-value members. Cell style sets the font, colors and
' horizontal alignment. Left and Right pass to the grid only at the edges of the text. The grid
' must be assigned through EditingControlDataGridView before the text changes or a style is
' applied, since both use it.
Imports System.Windows.Forms

Friend Class DataGridViewTextBoxEditingControl
    Inherits TextBox
    Implements IDataGridViewEditingControl

    ''' <summary>
    ''' Set by each change notification, and the grid clears it through EditingControlValueChanged.
    ''' </summary>
    Private _valueChanged As Boolean
    Private _rowIndex As Integer
    Private _dataGridView As DataGridView

    Public Sub New()
        MyBase.New()
        Me.TabStop = False
        _valueChanged = False
    End Sub

    Private Sub NotifyDataGridViewOfValueChange()
        _valueChanged = True
        _dataGridView.NotifyCurrentCellDirty(True)
    End Sub

    ''' <summary>
    ''' Runs for changes made in code too, so setting Text from the cell or the grid also marks the
    ''' cell dirty.
    ''' </summary>
    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        MyBase.OnTextChanged(e)
        NotifyDataGridViewOfValueChange()
    End Sub

#Region "IDataGridViewEditingControl"

    Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle As System.Windows.Forms.DataGridViewCellStyle) Implements System.Windows.Forms.IDataGridViewEditingControl.ApplyCellStyleToEditingControl
        Me.Font = dataGridViewCellStyle.Font
        ' For example, a back color with alpha 128 becomes the same RGB at alpha 255, applied to
        ' both the editor and the grid's editing panel.
        If dataGridViewCellStyle.BackColor.A < 255 Then
            ' Setting the background color of the base control to a non-opaque
            ' color will force this control to repaint itself for every mouse move. 
            ' Therefore, apply a non-opaque color to the editing panel instead.
            Dim opaqueBackColor As Color = Color.FromArgb(255, dataGridViewCellStyle.BackColor)
            MyBase.BackColor = opaqueBackColor
            _dataGridView.EditingPanel.BackColor = opaqueBackColor
        Else
            MyBase.BackColor = dataGridViewCellStyle.BackColor
        End If
        MyBase.ForeColor = dataGridViewCellStyle.ForeColor
        Me.WordWrap = True
        ' Only the horizontal part of the cell alignment is used, and NotSet makes this throw.
        Me.TextAlign = translateAlignment(dataGridViewCellStyle.Alignment)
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
            Return Me.Text
        End Get
        Set(ByVal value As Object)
            Me.Text = CStr(value)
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

    ''' <summary>
    ''' Decides which keys the editor keeps; a False return lets the grid handle the key.
    ''' </summary>
    Public Function EditingControlWantsInputKey(ByVal keyData As System.Windows.Forms.Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlWantsInputKey
        Dim keyCode As Keys = (keyData And Keys.KeyCode)

        Select Case keyCode
            Case Keys.Left
                ' With a selection or the caret past 0, the editor always takes Left. At 0 with no
                ' selection it takes the key only when the grid does not want it.
                If Me.SelectionLength <> 0 OrElse Me.SelectionStart <> 0 Then
                    Return True
                Else
                    Return Not dataGridViewWantsInputKey
                End If
            ' For example, with text "abc", the caret at 3 and no selection, the grid gets Right
            ' when it wants it; with the caret at 1 the editor keeps Right.
            Case Keys.Right
                ' With a selection or the caret before the end of the text, the editor always takes
                ' Right. At the end with no selection it takes the key only when the grid does not
                ' want it.
                If Me.SelectionLength <> 0 OrElse Me.SelectionStart <> Me.Text.Length Then
                    Return True
                Else
                    Return Not dataGridViewWantsInputKey
                End If
            ' The editor always keeps Enter, whatever the grid wants.
            Case Keys.Return
                Return True
            ' The editor takes any other key only when the grid does not claim it.
            Case Else
                Return Not dataGridViewWantsInputKey
        End Select
    End Function

    Public Function GetEditingControlFormattedValue(ByVal context As System.Windows.Forms.DataGridViewDataErrorContexts) As Object Implements System.Windows.Forms.IDataGridViewEditingControl.GetEditingControlFormattedValue
        Return Me.Text
    End Function

    Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements System.Windows.Forms.IDataGridViewEditingControl.PrepareEditingControlForEdit
        ' With selectAll False, moving the caret to the end also flags the cell as changed and
        ' dirty.
        If selectAll Then
            Me.SelectAll()
        Else
            ' Do not select all the text, but
            ' position the caret at the end of the text
            Me.SelectionStart = Me.Text.Length
            NotifyDataGridViewOfValueChange()
        End If
    End Sub

    Public ReadOnly Property RepositionEditingControlOnValueChange() As Boolean Implements System.Windows.Forms.IDataGridViewEditingControl.RepositionEditingControlOnValueChange
        Get
            ' The grid keeps the editor where it is when the value changes.
            Return False
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Maps each of the nine cell alignments to its horizontal part, so BottomRight and TopRight
    ''' both give Right.
    ''' </summary>
    Private Shared Function translateAlignment(ByVal align As DataGridViewContentAlignment) As HorizontalAlignment
        Select Case align
            Case DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.MiddleLeft, DataGridViewContentAlignment.BottomLeft
                Return HorizontalAlignment.Left
            Case DataGridViewContentAlignment.TopCenter, DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.BottomCenter
                Return HorizontalAlignment.Center
            Case DataGridViewContentAlignment.TopRight, DataGridViewContentAlignment.MiddleRight, DataGridViewContentAlignment.BottomRight
                Return HorizontalAlignment.Right
            Case Else
                ' Reached for NotSet or any other value outside the nine.
                Throw New ArgumentException("Error: Invalid Content Alignment!")
        End Select
    End Function
End Class
