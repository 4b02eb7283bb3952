Option Explicit On
Option Strict On
#Region " Imports "

Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms
#End Region

Namespace ReportObjects

    ''' <summary>
    ''' This is the base for every item on a report. Its defaults have no handles, never hit or
    ''' intersect anything and draw nothing, so a subclass must override these members to become
    ''' visible or selectable in the designer.
    ''' </summary>
    Public MustInherit Class ReportObject


        Private _Name As String
        Private _PrintOnPages As String = "All"
        Private _selected As Boolean

        ''' <summary>
        ''' Gets or sets the name of the report object.
        ''' </summary>
        Public Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal Value As String)
                _Name = Value
            End Set
        End Property


        ''' <summary>
        ''' Gets or sets whether the report object is selected in the designer.
        ''' </summary>
        Public Property Selected() As Boolean
            Get
                Return _selected
            End Get

            Set(ByVal Value As Boolean)
                _selected = Value
            End Set
        End Property


        ''' <summary>
        ''' Gets the number of selections handle for rubber band selection.
        ''' </summary>
        Public Overridable ReadOnly Property HandleCount() As Integer
            Get
                ' With zero handles, the loop in DrawTracker never runs.
                Return 0
            End Get
        End Property


        ''' <summary>
        ''' Inputs the style of the report object.
        ''' </summary>
        ''' <param name="Element">The element to read.</param>
        ''' <returns>Whether the element was successfully read.</returns>
        Public Overridable Function InputStyle(ByRef Element As System.Xml.XmlElement) As Boolean
            ' The default reads nothing and reports success, so objects without style data still
            ' load.
            Return True
        End Function


        ''' <summary>
        ''' Outputs the style of the report object.
        ''' </summary>
        ''' <param name="Element">The element to write.</param>
        ''' <returns>Whether the element was successfully written.</returns>
        Public Overridable Function OutputStyle(ByRef Element As System.Xml.XmlElement) As Boolean
            ' The default writes nothing and reports success.
            Return True
        End Function


        ''' <summary>
        ''' Draws the report object.
        ''' </summary>
        ''' <param name="g">The graphics context to draw to.</param>
        ''' <returns>If successful.</returns>
        Friend Overridable Function Draw(ByVal g As Graphics) As Boolean
            ' The default reports that nothing was drawn. Printable subclasses override this.
            Return False
        End Function


        ''' <summary>
        ''' Draws the report object within the designer.
        ''' </summary>
        ''' <param name="g">The graphics context to draw to.</param>
        Public Overridable Sub DesignDraw(ByVal g As Graphics)
        End Sub


        ''' <summary>
        ''' Gets the coordinates of a report object's selection handle.
        ''' </summary>
        ''' <param name="handleNumber">The selection handle to get.</param>
        ''' <returns>Returns empty pointf.</returns>
        Public Overridable Function GetHandle(ByVal handleNumber As Integer) As PointF
            ' With no handles, the origin is returned for any handle number.
            Return New PointF(0, 0)
        End Function


        ''' <summary>
        ''' Gets the bounding rectangle of a report object's selection handle.
        ''' </summary>
        ''' <param name="handleNumber">The selection handle to get.</param>
        ''' <returns>Returns the bounding rectangle of the selection handle.</returns>
        Public Overridable Function GetHandleRectangle(ByVal handleNumber As Integer) As RectangleF
            Dim pointf As PointF = GetHandle(handleNumber)
            ' This is a 2 by 2 square centred on the handle. A handle at (10, 5) gives a square at
            ' (9, 4) with width 2 and height 2, in the same units as the handle.
            Return New RectangleF(pointf.X - 1, pointf.Y - 1, 2, 2)
        End Function


        ''' <summary>
        ''' Draws the selected objects trackers.
        ''' </summary>
        ''' <param name="g">The graphics context to draw to.</param>
        Public Overridable Sub DrawTracker(ByVal g As Graphics)
            ' A direct call on an unselected object draws nothing, even though DesignDraw already
            ' checks this.
            If (Not Selected) Then
                Return
            End If

            Dim solidbrush As New SolidBrush(Color.SteelBlue)
            Dim i As Integer
            ' Handles are numbered from 1 to HandleCount, not from 0, so GetHandle overrides must
            ' accept that range.
            For i = 1 To HandleCount
                g.FillRectangle(solidbrush, GetHandleRectangle(i))
            Next i
            ' One brush serves every handle in the call and is released after the last one is
            ' drawn.
            solidbrush.Dispose()
        End Sub


        ''' <summary>
        ''' Hit tests the selection.
        ''' </summary>
        ''' <param name="pointf">The point to test.</param>
        ''' <returns>Returns -1 if no hit.</returns>
        Public Overridable Function HitTest(ByVal pointf As PointF) As Integer
            ' return -1 for no hit
            Return -1
        End Function


        ''' <summary>
        ''' Whether the passed point object is within the selected object.
        ''' </summary>
        ''' <param name="pointf">The point to test.</param>
        Protected Overridable Function PointInObject(ByVal pointf As PointF) As Boolean
            ' The base never reports the point as inside the object.
            Return False
        End Function


        ''' <summary>
        ''' Gets the cursor corresponds to the selection handle.
        ''' </summary>
        ''' <param name="handleNumber">The selection handle.</param>
        ''' <returns>Returns the default cursor.</returns>
        Public Overridable Function GetHandleCursor(ByVal handleNumber As Integer) As Cursor
            Return Cursors.Default
        End Function


        ''' <summary>
        ''' Whether a rectangle intercepts with this report object.
        ''' </summary>
        ''' <param name="rectanglef">The rectangle to test against.</param>
        Public Overridable Function IntersectsWith(ByVal rectanglef As RectangleF) As Boolean
            ' A subclass that does not override this is never picked by SelectInRectangle.
            Return False
        End Function


        ''' <summary>
        ''' Moves the selected report object(s) by a specified units.
        ''' </summary>
        ''' <param name="deltaX">Horizontal distance.</param>
        ''' <param name="deltaY">Vertical distance.</param>
        Public Overridable Sub Move(ByVal deltaX As Single, ByVal deltaY As Single)
        End Sub


        ''' <summary>
        ''' Moves a selection handle to a point.
        ''' </summary>
        ''' <param name="pointf">The point to move the selection handle to.</param>
        ''' <param name="handleNumber">The selection handle.</param>
        Public Overridable Sub MoveHandleTo(ByVal pointf As PointF, ByVal handleNumber As Integer)
        End Sub


        ''' <summary>
        ''' Normalizes the selection.
        ''' </summary>
        Public Overridable Sub Normalize()
        End Sub

    End Class
End Namespace
