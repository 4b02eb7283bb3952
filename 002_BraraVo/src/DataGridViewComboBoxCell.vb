Imports System.Windows.Forms

''' <summary>
''' Text box cell whose editor is this namespace's DataGridViewComboBoxEditingControl. The editor
''' takes its list and looks from the DataGridViewComboBoxColumn the cell sits in, and passes its
''' selection changes to that column.
''' </summary>
Friend Class DataGridViewComboBoxCell
    Inherits DataGridViewTextBoxCell

    Public Sub New()
    End Sub

    Public Overrides ReadOnly Property EditType() As System.Type
        Get
            Return GetType(DataGridViewComboBoxEditingControl)
        End Get
    End Property

    Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As System.Windows.Forms.DataGridViewCellStyle)
        MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
        Dim ctl As DataGridViewComboBoxEditingControl = TryCast(Me.DataGridView.EditingControl, DataGridViewComboBoxEditingControl)
        If ctl Is Nothing Then Exit Sub

        ' The cell must sit in a DataGridViewComboBoxColumn, or this cast throws.
        Dim col As DataGridViewComboBoxColumn = DirectCast(Me.DataGridView.Columns(Me.ColumnIndex), DataGridViewComboBoxColumn)
        ctl.DropDownStyle = col.DropDownStyle
        ctl.FlatStyle = col.FlatStyle
        ctl.MaxDropDownItems = col.MaxDropDownItems
        ctl.DropDownWidth = col.DropDownWidth
        ' A DataSource, when set, takes the place of Items.
        ctl.DataSource = Nothing
        ctl.Items.Clear()
        If col.DataSource IsNot Nothing Then
            ctl.DisplayMember = col.DisplayMember
            ctl.ValueMember = col.ValueMember
            ctl.DataSource = col.DataSource
        ElseIf col.Items IsNot Nothing Then
            For Each o As Object In col.Items
                ctl.Items.Add(o)
            Next
        End If
        ' Any value that is not a String, Nothing included, starts as empty text. The text picks
        ' the matching item; one that matches none leaves nothing selected.
        Dim text As String = If(TypeOf initialFormattedValue Is String, CStr(initialFormattedValue), String.Empty)
        ctl.SelectedIndex = ctl.FindStringExact(text)
        If ctl.DropDownStyle <> ComboBoxStyle.DropDownList Then ctl.Text = text
        ' Paired with the RemoveHandler in DetachEditingControl.
        AddHandler ctl.SelectedIndexChanged, AddressOf SelectedIndexChanged
    End Sub

    Public Overrides Sub DetachEditingControl()
        Dim dgv As DataGridView = Me.DataGridView
        If dgv Is Nothing OrElse dgv.EditingControl Is Nothing Then
            Throw New InvalidOperationException()
        End If
        Dim ctl As DataGridViewComboBoxEditingControl = TryCast(dgv.EditingControl, DataGridViewComboBoxEditingControl)
        If ctl IsNot Nothing Then
            RemoveHandler ctl.SelectedIndexChanged, AddressOf SelectedIndexChanged
            ctl.DroppedDown = False
        End If
        MyBase.DetachEditingControl()
    End Sub

    Private Sub SelectedIndexChanged(ByVal s As Object, ByVal e As EventArgs)
        CType(Me.DataGridView.Columns(Me.ColumnIndex), DataGridViewComboBoxColumn).SelectedIndexChanged(s, e)
    End Sub
End Class
