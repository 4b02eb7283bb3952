Imports System.Windows.Forms

''' <summary>
''' Inside this namespace this class takes the place of the framework DataGridViewTextBoxCell. Its
''' editor is this namespace's DataGridViewTextBoxEditingControl.
''' </summary>
Friend Class DataGridViewTextBoxCell
    Inherits System.Windows.Forms.DataGridViewTextBoxCell

    Public Sub New()
    End Sub

    Public Overrides ReadOnly Property EditType() As System.Type
        Get
            ' return the control that we support in-cell editing with.
            Return GetType(DataGridViewTextBoxEditingControl)
        End Get
    End Property

    Public Overrides ReadOnly Property ValueType() As System.Type
        Get
            Return If(MyBase.ValueType, GetType(String))
        End Get
    End Property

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
        ' Mono's base puts its own text box in place of the grid's editor, and Mono gives the editor
        ' its grid only after this call: there the base is left out and the editor gets its grid here.
        If Type.GetType("Mono.Runtime") Is Nothing Then
            MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
        Else
            CType(Me.DataGridView.EditingControl, IDataGridViewEditingControl).EditingControlDataGridView = Me.DataGridView
        End If

        Dim ctl As DataGridViewTextBoxEditingControl = TryCast(Me.DataGridView.EditingControl, DataGridViewTextBoxEditingControl)
        If ctl Is Nothing Then
            Exit Sub
        End If
        ' Any value that is not a String, Nothing included, starts as empty text.
        If TypeOf initialFormattedValue Is String Then
            ctl.Text = CType(initialFormattedValue, String)
        Else
            ctl.Text = String.Empty
        End If
    End Sub

    Public Overrides Sub DetachEditingControl()
        Dim dgv As DataGridView = Me.DataGridView
        ' Detaching when there is no grid or no editor is treated as misuse and throws.
        If dgv Is Nothing OrElse dgv.EditingControl Is Nothing Then
            Throw New InvalidOperationException()
        End If

        Dim ctl As TextBox = TryCast(dgv.EditingControl, TextBox)
        If Not ctl Is Nothing Then
            ' 防止分离编辑控件时，撤消堆栈被异常填充
            ctl.ClearUndo()
        End If

        MyBase.DetachEditingControl()
    End Sub
End Class
