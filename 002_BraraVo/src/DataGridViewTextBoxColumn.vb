''' <summary>
''' Grid column whose cells use the custom text-box cell, sorting automatically.
''' </summary>
Public Class DataGridViewTextBoxColumn
    Inherits DataGridViewColumn

    Public Sub New()
        MyBase.New()
        Me.CellTemplate = New DataGridViewTextBoxCell
        Me.SortMode = DataGridViewColumnSortMode.Automatic
    End Sub
End Class
