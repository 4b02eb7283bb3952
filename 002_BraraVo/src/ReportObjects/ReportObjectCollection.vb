Option Explicit On
#Region " Imports "

Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Math
#End Region


Namespace ReportObjects

    ''' <summary>
    ''' Represents the collection of report objects on a report.
    ''' </summary>
    Public Class ReportObjectCollection
        Inherits CollectionBase

        ''' <summary>
        ''' Assigned to each Table or Text object as it is added, so those objects can reach their
        ''' owning report.
        ''' </summary>
        Private _report As MelleLio


        ''' <summary>
        ''' Gets the number of selected report objects.
        ''' </summary>
        Public ReadOnly Property SelectionCount() As Integer
            Get
                ' Walks the whole list on each read, so the cost grows with the number of objects.
                Dim count As Integer = 0
                For Each ReportObject As ReportObject In List
                    If (ReportObject.Selected) Then
                        count += 1
                    End If
                Next
                Return count
            End Get
        End Property


        ''' <summary>
        ''' Gets or sets the report object at the specified index.
        ''' </summary>
        ''' <param name="index">The index to get or set.</param>
        Default Public Property Item(ByVal index As Integer) As ReportObject
            Get
                Return CType(List(index), ReportObject)
            End Get
            Set(ByVal Value As ReportObject)
                ' Replacing an object through the indexer does not assign the report the way Add
                ' does.
                List(index) = Value
            End Set
        End Property


        Public Sub New(ByRef Report As MelleLio)
            _report = Report
        End Sub


        ''' <summary>
        ''' Adds a report object to the collection.
        ''' </summary>
        ''' <param name="newObject">The report object to add.</param>
        Public Sub Add(ByVal newObject As ReportObject)
            ' New objects go to index 0. DesignDraw paints from the last index back to 0, so the
            ' newest object is drawn last and appears on top.
            List.Insert(0, newObject)

            ' The check matches the exact type only, so a subclass of Table or Text is not given
            ' the report.
            If (newObject.GetType Is GetType(Table)) Then
                CType(newObject, Table).Report = _report
            ElseIf (newObject.GetType Is GetType(Text)) Then
                CType(newObject, Text).Report = _report
            End If
        End Sub


        ''' <summary>
        ''' Removes a report object from the collection.
        ''' </summary>
        ''' <param name="removeObject">The report object to remove.</param>
        Public Sub Remove(ByVal removeObject As ReportObject)
            List.Remove(removeObject)
        End Sub


        ''' <summary>
        ''' Moves an item down within the collection.
        ''' </summary>
        ''' <param name="Item">The item to move.</param>
        Public Sub MoveDown(ByVal Item As ReportObject)
            Dim idx As Integer = List.IndexOf(Item)
            ' The last index is already the bottom of the drawing order, so nothing is moved.
            If (idx <> List.Count - 1) Then
                List.Remove(Item)
                ' A higher index is painted earlier, so this sends the item one step back. An item
                ' at 2 of 5 moves to 3 and trades places with the item that was there.
                List.Insert(idx + 1, Item)
            End If
        End Sub


        ''' <summary>
        ''' Moves an item up within the collection.
        ''' </summary>
        ''' <param name="Item">The item to move.</param>
        Public Sub MoveUp(ByVal Item As ReportObject)
            Dim idx As Integer = List.IndexOf(Item)
            ' Index 0 is already painted on top, so nothing is moved.
            If (idx <> 0) Then
                List.Remove(Item)
                List.Insert(idx - 1, Item)
            End If
        End Sub


        ''' <summary>
        ''' Returns the selected report object at index.
        ''' </summary>
        ''' <param name="index">The index of the selected report object to get.</param>
        Public Function GetSelectedObject(ByVal index As Integer) As ReportObject
            ' Starting at -1 makes the first selected object match index 0. An index that is
            ' negative or not below SelectionCount returns Nothing.
            Dim count As Integer = -1
            For Each ReportObject As ReportObject In List
                If (ReportObject.Selected) Then
                    count += 1
                    If (count = index) Then
                        Return ReportObject
                    End If
                End If
            Next
            Return Nothing
        End Function


        ''' <summary>
        ''' Draws the report objects for the designer.
        ''' </summary>
        ''' <param name="g">The graphics context to draw to.</param>
        Public Sub DesignDraw(ByVal g As Graphics)
            ' draw in the reverse order of our add sequence.
            Dim ReportObject As ReportObject
            Dim i As Integer = List.Count - 1
            While i >= 0
                ReportObject = CType(List(i), ReportObject)
                ReportObject.DesignDraw(g)

                ' Each tracker is drawn right after its own object, so an object painted later can
                ' cover the handles of one beneath it.
                If (ReportObject.Selected) Then
                    ReportObject.DrawTracker(g)
                End If

                i -= 1
            End While
        End Sub


        ''' <summary>
        ''' Selects all the report objects that intersect with the rectangle.
        ''' </summary>
        ''' <param name="rectanglef">The rectangle.</param>
        Public Sub SelectInRectangle(ByVal rectanglef As RectangleF)
            ' Clearing first means the rectangle replaces the current selection rather than adding
            ' to it.
            UnselectAll()
            For Each ReportObject As ReportObject In List
                If (ReportObject.IntersectsWith(rectanglef)) Then
                    ReportObject.Selected = True
                End If
            Next
        End Sub


        ''' <summary>
        ''' Unselects all report objects.
        ''' </summary>
        Public Sub UnselectAll()
            For Each ReportObject As ReportObject In List
                ReportObject.Selected = False
            Next
        End Sub


        ''' <summary>
        ''' Selects all report objects.
        ''' </summary>
        Public Sub SelectAll()
            For Each ReportObject As ReportObject In List
                ReportObject.Selected = True
            Next
        End Sub


        ''' <summary>
        ''' Deletes the selected report objects from the collection.
        ''' </summary>
        ''' <returns>Whether objects were successfully removed.</returns>
        Public Function DeleteSelection() As Boolean
            Dim DidDelete As Boolean = False
            ' Removing from the end keeps RemoveAt from shifting items that have not been visited
            ' yet.
            Dim i As Integer = List.Count - 1
            While i >= 0
                ' List(i) is typed as Object, so Selected is resolved at run time.
                If (CBool(List(i).Selected)) Then
                    List.RemoveAt(i)
                    DidDelete = True
                End If
                i -= 1
            End While
            Return DidDelete
        End Function

    End Class
End Namespace
