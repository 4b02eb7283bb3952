' Grid column whose cells are edited through the drop-down tree editor. Each cell forwards that
' editor's drop-down, selection and clear notifications to the column, which re-raises them as its
' three events, so handlers attach once per column rather than per cell.
Imports System.Windows.Forms

Public Class DataGridViewDropTreeColumn
    Inherits DataGridViewColumn

    Public Delegate Sub OnDroppedDownEventHandler(ByVal sender As DropDownTreeList)
    Public Delegate Sub OnSelectedChangedEventHandler(ByVal sender As DropDownTreeList)
    Public Delegate Sub OnClearValueEventHandler(ByVal sender As DropDownTreeList)

    Public Event OnDroppedDown As OnDroppedDownEventHandler
    Public Event OnSelectedChanged As OnSelectedChangedEventHandler
    Public Event OnClearValue As OnClearValueEventHandler

    Public Sub New()
        Me.CellTemplate = New DataGridViewDropTreeListCell
        Me.SortMode = DataGridViewColumnSortMode.Automatic
    End Sub

    Public Sub ShowPopup(ByVal sender As DropDownTreeList)
        RaiseEvent OnDroppedDown(sender)
    End Sub

    Public Sub SelectedItem(ByVal sender As DropDownTreeList)
        RaiseEvent OnSelectedChanged(sender)
    End Sub

    Public Sub ClearValue(ByVal sender As DropDownTreeList)
        RaiseEvent OnClearValue(sender)
    End Sub
End Class
