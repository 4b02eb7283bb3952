''' <summary>
''' Untyped list built on CollectionBase, whose Add, Remove and default indexer pass straight to the
''' inner List, so any index-range error comes from that list.
''' </summary>
Public Class ObjectCollection
    Inherits CollectionBase
    Public Sub Add(ByVal newObject As Object)
        List.Add(newObject)
    End Sub
    Public Sub Remove(ByVal removeObject As Object)
        List.Remove(removeObject)
    End Sub
    Default Public Property Item(ByVal Index As Integer) As Object
        Get
            Return List(Index)
        End Get
        Set(ByVal Value As Object)
            List(Index) = Value
        End Set
    End Property
End Class
