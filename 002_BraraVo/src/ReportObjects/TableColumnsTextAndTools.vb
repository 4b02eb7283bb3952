' Defines the pieces a report designer works with: column and row-group settings for tables, a
' text box that prints fixed text, a report parameter or a table cell, and mouse tools that place,
' select, move and resize objects on a DrawArea. Text keeps its bounds in a RectangleF measured in
' millimetres. The pointer tool converts mouse pixels to that unit before it calls HitTest, Move
' and MoveHandleTo. Text saves itself as attributes of an XmlElement, and InputStyle parses back
' the same names that OutputStyle writes. ToolPointer keeps state across mouse down, move and up:
' the mode chosen on mouse down decides what each later move does, and mouse up finishes a net
' selection and normalizes a resized object.
Option Strict Off
Imports System.Drawing
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D

Imports System.Xml


Namespace ReportObjects
#Region "TableColumn"
    ''' <summary>
    ''' Settings for one table column: the field it shows (MapName), header text and fonts, value
    ''' format, width, and text alignment for the header and the rows. Only a change to Width does
    ''' anything more than store the value: it asks the owning Table to recompute its column widths.
    ''' </summary>
    Public Class TableColumn
        Implements ICloneable

        ''' <summary>
        ''' Owning table. It may be Nothing, and then a Width change triggers no recalculation.
        ''' </summary>
        Private _Table As Table
        Public Property Table() As Table
            Get
                Return _Table
            End Get
            Set(ByVal Value As Table)
                _Table = Value
            End Set
        End Property

        Private _MapName As String
        Public Property MapName() As String
            Get
                Return _MapName
            End Get
            Set(ByVal Value As String)
                _MapName = Value
            End Set
        End Property

        Private _HeadText As String
        Public Property HeadText() As String
            Get
                Return _HeadText
            End Get
            Set(ByVal Value As String)
                _HeadText = Value
            End Set
        End Property

        Private _ValueFormat As String
        Public Property ValueFormat() As String
            Get
                Return _ValueFormat
            End Get
            Set(ByVal Value As String)
                _ValueFormat = Value
            End Set
        End Property

        Private _Width As Integer
        Public Property Width() As Integer
            Get
                Return _Width
            End Get
            Set(ByVal Value As Integer)
                _Width = Value
                ' Recomputes the owning table's column layout after each width change. This is
                ' skipped while the column is not attached to a table, for example right after
                ' construction.
                If _Table IsNot Nothing Then _Table.CalColumnsWidth()
            End Set
        End Property

        Private _HeadFont As Font
        Public Property HeadFont() As Font
            Get
                Return _HeadFont
            End Get
            Set(ByVal Value As Font)
                _HeadFont = Value
            End Set
        End Property

        Private _ColumnFont As Font
        Public Property ColumnFont() As Font
            Get
                Return _ColumnFont
            End Get
            Set(ByVal Value As Font)
                _ColumnFont = Value
            End Set
        End Property

        Private _HeadGroupName As String
        Public Property HeadGroupName() As String
            Get
                Return _HeadGroupName
            End Get
            Set(ByVal Value As String)
                _HeadGroupName = Value
            End Set
        End Property
        Private _HeadGroupStyle As TableColumnHeadGroupStyle = TableColumnHeadGroupStyle.Overlap
        Public Property HeadGroupStyle() As TableColumnHeadGroupStyle
            Get
                Return _HeadGroupStyle
            End Get
            Set(ByVal Value As TableColumnHeadGroupStyle)
                _HeadGroupStyle = Value
            End Set
        End Property

        Private _RowLineWrap As Boolean = False
        Public Property RowLineWrap() As Boolean
            Get
                Return _RowLineWrap
            End Get
            Set(ByVal Value As Boolean)
                _RowLineWrap = Value
            End Set
        End Property
        Private _RowAlignment As StringAlignment = StringAlignment.Near
        Public Property RowAlignment() As StringAlignment
            Get
                Return _RowAlignment
            End Get
            Set(ByVal Value As StringAlignment)
                _RowAlignment = Value
            End Set
        End Property
        Private _RowLineAlignment As StringAlignment = StringAlignment.Near
        Public Property RowLineAlignment() As StringAlignment
            Get
                Return _RowLineAlignment
            End Get
            Set(ByVal Value As StringAlignment)
                _RowLineAlignment = Value
            End Set
        End Property

        Private _HeadLineWrap As Boolean = False
        Public Property HeadLineWrap() As Boolean
            Get
                Return _HeadLineWrap
            End Get
            Set(ByVal Value As Boolean)
                _HeadLineWrap = Value
            End Set
        End Property

        Private _HeadAlignment As StringAlignment = StringAlignment.Near
        Public Property HeadAlignment() As StringAlignment
            Get
                Return _HeadAlignment
            End Get
            Set(ByVal Value As StringAlignment)
                _HeadAlignment = Value
            End Set
        End Property
        Private _HeadLineAlignment As StringAlignment = StringAlignment.Near
        Public Property HeadLineAlignment() As StringAlignment
            Get
                Return _HeadLineAlignment
            End Get
            Set(ByVal Value As StringAlignment)
                _HeadLineAlignment = Value
            End Set
        End Property

        ''' <summary>
        ''' Builds the copy field by field through the public setters. Table is set before Width, so
        ''' assigning the copy's Width already calls CalColumnsWidth on the same owning table. Fonts
        ''' are copied by reference, so the copy and the original share one HeadFont object and one
        ''' ColumnFont object.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim c As New TableColumn
            c.Table = Table
            c.MapName = MapName
            c.HeadText = HeadText
            c.ValueFormat = ValueFormat
            c.Width = Width
            c.HeadFont = HeadFont
            c.ColumnFont = ColumnFont
            c.HeadGroupName = HeadGroupName
            c.HeadGroupStyle = HeadGroupStyle
            c.HeadLineWrap = HeadLineWrap
            c.HeadAlignment = HeadAlignment
            c.HeadLineAlignment = HeadLineAlignment

            c.RowLineWrap = RowLineWrap
            c.RowAlignment = RowAlignment
            c.RowLineAlignment = RowLineAlignment
            Return c
        End Function
    End Class
#End Region
#Region " TableColumnCollection "
    ''' <summary>
    ''' Typed list of columns. Add and Remove raise OnAddColumn and OnRemoveColumn after the list
    ''' has changed, so listeners see the updated contents. Replacing an entry through Item, and
    ''' reordering with MoveUp or MoveDown, raise no event.
    ''' </summary>
    Public Class TableColumnCollection
        Inherits CollectionBase
        Public Event OnAddColumn(ByVal Item As TableColumn)
        Public Event OnRemoveColumn(ByVal item As TableColumn)

        Public Sub Add(ByVal newObject As TableColumn)
            Me.List.Add(newObject)
            RaiseEvent OnAddColumn(newObject)
        End Sub
        Public Sub Remove(ByVal removeObject As TableColumn)
            Me.List.Remove(removeObject)
            RaiseEvent OnRemoveColumn(removeObject)
        End Sub
        Default Public Property Item(ByVal index As Integer) As TableColumn
            Get
                Return CType(Me.List.Item(index), TableColumn)
            End Get
            Set(ByVal Value As TableColumn)
                Me.List.Item(index) = Value
            End Set
        End Property
        Public Function IndexOf(ByVal Column As TableColumn) As Integer
            Return Me.List.IndexOf(Column)
        End Function
        ''' <summary>
        ''' Swaps the column with the one after it. With [A, B, C], MoveDown(A) finds index 0,
        ''' removal leaves [B, C], and inserting at 1 gives [B, A, C]. The last column stays where
        ''' it is.
        ''' </summary>
        Public Sub MoveDown(ByVal Column As TableColumn)
            Dim index As Integer = Me.List.IndexOf(Column)
            If index <> Me.List.Count - 1 Then
                Me.List.Remove(Column)
                Me.List.Insert(index + 1, Column)
            End If
        End Sub
        ''' <summary>
        ''' Swaps the column with the one before it. With [A, B, C], MoveUp(C) finds index 2,
        ''' removal leaves [A, B], and inserting at 1 gives [A, C, B]. The first column stays where
        ''' it is.
        ''' </summary>
        Public Sub MoveUp(ByVal Column As TableColumn)
            Dim index As Integer = Me.List.IndexOf(Column)
            If index <> 0 Then
                Me.List.Remove(Column)
                Me.List.Insert(index - 1, Column)
            End If
        End Sub

    End Class
#End Region

#Region " TableRowGroup "
    ''' <summary>
    ''' Grouping settings for table rows: the field to group by, a sort string, whether the group
    ''' head and foot are shown (both on by default), a record count, and the columns summarised for
    ''' each group.
    ''' </summary>
    Public Class TableRowGroup
        Implements ICloneable

        Private _MapName As String
        Public Property MapName() As String
            Get
                Return _MapName
            End Get
            Set(ByVal Value As String)
                _MapName = Value
            End Set
        End Property

        Private _Sort As String
        Public Property Sort() As String
            Get
                Return _Sort
            End Get
            Set(ByVal Value As String)
                _Sort = Value
            End Set
        End Property

        Private _GroupHead As Boolean = True
        Public Property GroupHead() As Boolean
            Get
                Return _GroupHead
            End Get
            Set(ByVal Value As Boolean)
                _GroupHead = Value
            End Set
        End Property

        Private _GroupFoot As Boolean = True
        Public Property GroupFoot() As Boolean
            Get
                Return _GroupFoot
            End Get
            Set(ByVal Value As Boolean)
                _GroupFoot = Value
            End Set
        End Property

        Private _Records As Integer
        Public Property Records() As Integer
            Get
                Return _Records
            End Get
            Set(ByVal Value As Integer)
                _Records = Value
            End Set
        End Property

        ''' <summary>
        ''' A public field rather than a property. Clone copies each entry, so a copy's list and its
        ''' StatValue totals are separate from the original's.
        ''' </summary>
        Public StatColumns As New List(Of TableRowGroupStatColumn)

        ''' <summary>
        ''' Copies the scalar settings, then clones each stat column in turn. A change to StatValue
        ''' in the copy therefore leaves the original's value untouched.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim c As New TableRowGroup
            c.MapName = MapName
            c.Sort = Sort
            c.GroupHead = GroupHead
            c.GroupFoot = GroupFoot
            c.Records = Records
            Dim sc As TableRowGroupStatColumn
            For i As Integer = 0 To StatColumns.Count - 1
                sc = CType(StatColumns(i).Clone, TableRowGroupStatColumn)
                c.StatColumns.Add(sc)
            Next
            Return c
        End Function
    End Class
#End Region
#Region " TableRowGroupStatColumn "
    ''' <summary>
    ''' One summary column of a row group: the data field, the kind of statistic, and StatValue, a
    ''' Decimal that only code in this assembly can set.
    ''' </summary>
    Public Class TableRowGroupStatColumn
        Implements ICloneable
        Public Sub New()
            MyBase.New()
        End Sub
        ''' <summary>
        ''' Sets the field and statistic kind in one step. StatValue starts at 0, the default for a
        ''' Decimal field.
        ''' </summary>
        Public Sub New(ByVal MapName As String, ByVal StatType As TableRowGroupStatType)
            MyBase.New()
            _MapName = MapName
            _StatType = StatType
        End Sub
        Private _MapName As String
        Public Property MapName() As String
            Get
                Return _MapName
            End Get
            Set(ByVal Value As String)
                _MapName = Value
            End Set
        End Property

        Private _StatType As TableRowGroupStatType
        Public Property StatType() As TableRowGroupStatType
            Get
                Return _StatType
            End Get
            Set(ByVal Value As TableRowGroupStatType)
                _StatType = Value
            End Set
        End Property

        Private _StatValue As Decimal
        Friend Property StatValue() As Decimal
            Get
                Return _StatValue
            End Get
            Set(ByVal Value As Decimal)
                _StatValue = Value
            End Set
        End Property

        ''' <summary>
        ''' Copies StatValue as well, so a clone taken partway through starts from the running value
        ''' rather than from 0.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim c As New TableRowGroupStatColumn
            c.MapName = MapName
            c.StatType = StatType
            c.StatValue = StatValue
            Return c
        End Function
    End Class
#End Region

#Region "Text 类"
    ''' <summary>
    ''' Report text box: bounds in _rectangle, font, colour, and a StringFormat that holds the
    ''' alignment. Type decides what Draw prints: the text itself, a parameter named by the text, or
    ''' a cell named by the text. DesignDraw always prints Content exactly as typed.
    ''' </summary>
    Public Class Text
        Inherits ReportObject
        Implements IDisposable

        ''' <summary>
        ''' Bounds of the box. Width, Height, Rectangle, the handles, the hit tests and moves all
        ''' read or write this one structure. It may hold a negative width or height while a handle
        ''' is being dragged.
        ''' </summary>
        Private _rectangle As RectangleF
        <Description("宽度"), Category("文本框属性")> _
        Public Property Width() As Single
            Get
                Return _rectangle.Width
            End Get
            Set(ByVal Value As Single)
                _rectangle.Width = Value
            End Set
        End Property
        Public Property Height() As Single
            Get
                Return _rectangle.Height
            End Get
            Set(ByVal Value As Single)
                _rectangle.Height = Value
            End Set
        End Property
        Private _TextFont As Font
        Private _FontColor As System.Drawing.Color

        Private _Text As String
        Property Content() As String
            Get
                Return _Text
            End Get
            Set(ByVal Value As String)
                _Text = Value
            End Set
        End Property

        Private _TextWrap As Boolean
        Public Property TextWrap() As Boolean
            Get
                Return _TextWrap
            End Get
            Set(ByVal Value As Boolean)
                _TextWrap = Value
            End Set
        End Property

        Property TextFont() As Font
            Get
                Return _TextFont
            End Get
            Set(ByVal Value As Font)
                _TextFont = Value
            End Set
        End Property
        Property FontColor() As Color
            Get
                Return _FontColor
            End Get
            Set(ByVal Value As Color)
                _FontColor = Value
            End Set
        End Property

        ''' <summary>
        ''' Created in both constructors and released in Dispose. Alignment and LineAlignment read
        ''' and write straight through it, so it must exist before either property is used.
        ''' </summary>
        Private _StringFormat As StringFormat

        Property Alignment() As StringAlignment
            Get
                Return _StringFormat.Alignment
            End Get
            Set(ByVal Value As StringAlignment)
                _StringFormat.Alignment = Value
            End Set
        End Property
        Property LineAlignment() As StringAlignment
            Get
                Return _StringFormat.LineAlignment
            End Get
            Set(ByVal Value As StringAlignment)
                _StringFormat.LineAlignment = Value
            End Set
        End Property

        Private _Report As MelleLio
        Friend Property Report() As MelleLio
            Get
                Return _Report
            End Get
            Set(ByVal Value As MelleLio)
                _Report = Value
            End Set
        End Property

        Private _Type As TextType = TextType.文本
        Public Property Type() As TextType
            Get
                Return _Type
            End Get
            Set(ByVal Value As TextType)
                _Type = Value
            End Set
        End Property

        ''' <summary>
        ''' Empty by default and passed to ToString in Draw. An empty format gives the default text
        ''' for a number or a date.
        ''' </summary>
        Private _ValueFormat As String = ""
        Public Property ValueFormat() As String
            Get
                Return _ValueFormat
            End Get
            Set(ByVal Value As String)
                _ValueFormat = Value
            End Set
        End Property

        Protected Property Rectangle() As RectangleF
            Get
                Return _rectangle
            End Get
            Set(ByVal Value As RectangleF)
                _rectangle = Value
            End Set
        End Property

        ' This class needs eight handles
        Public Overrides ReadOnly Property HandleCount() As Integer
            Get
                Return 8
            End Get
        End Property

        ''' <summary>
        ''' Default box at the origin, 10 by 6, in the same millimetre units the pointer tool uses
        ''' for mouse points.
        ''' </summary>
        Sub New()
            ' Set up the initial rectangle
            _rectangle.X = 0
            _rectangle.Y = 0
            _rectangle.Width = 10
            _rectangle.Height = 6

            _TextFont = New Font("宋体", 12, FontStyle.Regular)
            _FontColor = Color.Black
            _StringFormat = New StringFormat
        End Sub

        ''' <summary>
        ''' Sets Name and Content as well as the bounds. The font, colour and StringFormat are set
        ''' up exactly as in the parameterless constructor.
        ''' </summary>
        Sub New(ByVal Name As String, ByVal Value As String, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single)
            ' Set up the initial rectangle
            Me.Name = Name
            Content = Value
            _rectangle.X = x
            _rectangle.Y = y
            _rectangle.Width = width
            _rectangle.Height = height

            _TextFont = New Font("宋体", 12, FontStyle.Regular)
            _FontColor = Color.Black
            _StringFormat = New StringFormat
        End Sub

        ''' <summary>
        ''' Set by the first Dispose call, so repeat calls release nothing again.
        ''' </summary>
        Private disposed As Boolean = False
        ''' <summary>
        ''' With disposing True, releases the font and the string format this object created or
        ''' loaded. Later calls fail the disposed check and skip the release.
        ''' </summary>
        Private Sub Dispose(ByVal disposing As Boolean)
            If Not disposed Then
                If disposing Then
                    _TextFont.Dispose()
                    _StringFormat.Dispose()
                End If
            End If
            disposed = True
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        ''' <summary>
        ''' CellValue is an untyped Object because it may hold a String, a parameter value or a DataRow
        ''' cell. For TextType.表格数据 the text is "table.column". Only the first data row is read.
        ''' With no rows, or a null in that cell, CellValue stays Nothing, CStr turns that into an empty
        ''' string, and nothing visible is printed.
        ''' </summary>
        Friend Overrides Function Draw(ByVal g As Graphics) As Boolean
            ' A new brush is made on each call and released once the text has been drawn.
            Dim FontBrush As Brush = New SolidBrush(_FontColor)
            Dim CellValue
            Select Case _Type
                Case TextType.文本
                    CellValue = _Text
                Case TextType.参数
                    ' Looks up the report parameter whose name is the box's text.
                    CellValue = Report.ReportParameters(_Text)
                Case TextType.表格数据
                    ' Splits, for example, "Sales.Amount" into table "Sales" and column "Amount".
                    ' Any parts after a second dot are ignored.
                    Dim Names As String() = _Text.Split(CChar("."))
                    Dim Table As DataTable = Report.DataSource.Tables(Names(0))
                    If Table.Rows.Count > 0 AndAlso Not IsDBNull(Table.Rows(0)(Names(1))) Then
                        CellValue = Table.Rows(0)(Names(1))
                    End If
            End Select
            ' Conversion errors are ignored from here on. If CDec or CDate throws, the assignment
            ' is skipped and CellValue keeps its raw value, which CStr then prints. Numbers are
            ' tried first, so a string like "12.5" is formatted as a number, never as a date. With
            ' ValueFormat "0.00", 12.5 prints as "12.50".
            On Error Resume Next
            If IsNumeric(CellValue) Then
                CellValue = CDec(CellValue).ToString(_ValueFormat)
            Else
                If IsDate(CellValue) Then
                    CellValue = CDate(CellValue).ToString(_ValueFormat)
                End If
            End If
            ' Restores normal error handling before drawing, so a failure in DrawString is not
            ' skipped silently.
            On Error GoTo 0
            g.DrawString(CStr(CellValue), _TextFont, FontBrush, _rectangle, _StringFormat)
            FontBrush.Dispose()
        End Function

        ''' <summary>
        ''' Loads the box from the attributes OutputStyle writes. Every attribute read here must be
        ''' present, or the lookup yields Nothing and reading InnerText fails. Alignment,
        ''' LineAlignment and Type are parsed back from the enum names that OutputStyle wrote with
        ''' ToString.
        ''' </summary>
        Public Overrides Function InputStyle(ByRef Element As System.Xml.XmlElement) As Boolean
            Name = Element.Attributes("Name").InnerText
            _rectangle.X = CSng(Element.Attributes("Left").InnerText)
            _rectangle.Y = CSng(Element.Attributes("Top").InnerText)
            _rectangle.Width = CSng(Element.Attributes("Width").InnerText)
            _rectangle.Height = CSng(Element.Attributes("Height").InnerText)
            ' Releases the current font before replacing it. The loaded font is always regular
            ' style, whatever the Bold, Italic and Underline attributes hold.
            _TextFont.Dispose()
            _TextFont = New Font(Element.Attributes("FontName").InnerText, CSng(Element.Attributes("FontSize").InnerText), FontStyle.Regular)
            ' Color.FromName turns a colour name such as "Black", as written from Color.Name, back
            ' into a colour.
            _FontColor = Color.FromName(Element.Attributes("FontColor").InnerText)
            _StringFormat.Alignment = CInt([Enum].Parse(_StringFormat.Alignment.GetType, Element.Attributes("Alignment").InnerText))
            _StringFormat.LineAlignment = CInt([Enum].Parse(_StringFormat.LineAlignment.GetType, Element.Attributes("LineAlignment").InnerText))
            ' The element's inner text holds Content: fixed text, a parameter name
            ' or "table.column".
            _Text = Element.InnerText
            _Type = CInt([Enum].Parse(_Type.GetType, Element.Attributes("Type").InnerText))
            _ValueFormat = Element.Attributes("ValueFormat").InnerText
        End Function

        ''' <summary>
        ''' Writes position, size, font, colour, alignment, type and format as attributes, and
        ''' Content as the inner text. This is the same layout InputStyle reads.
        ''' </summary>
        Public Overrides Function OutputStyle(ByRef Element As System.Xml.XmlElement) As Boolean
            Element.SetAttribute("Name", Name)
            Element.SetAttribute("Left", CStr(_rectangle.Left))
            Element.SetAttribute("Top", CStr(_rectangle.Top))
            Element.SetAttribute("Width", CStr(_rectangle.Width))
            Element.SetAttribute("Height", CStr(_rectangle.Height))
            Element.SetAttribute("FontName", _TextFont.Name)
            Element.SetAttribute("FontSize", _TextFont.Size.ToString)
            Element.SetAttribute("FontColor", _FontColor.Name)
            Element.SetAttribute("Bold", CStr(_TextFont.Bold))
            Element.SetAttribute("Italic", CStr(_TextFont.Italic))
            Element.SetAttribute("Underline", CStr(_TextFont.Underline))
            Element.SetAttribute("Alignment", _StringFormat.Alignment.ToString)
            Element.SetAttribute("LineAlignment", _StringFormat.LineAlignment.ToString)
            Element.InnerText = Content
            Element.SetAttribute("Type", _Type.ToString)
            Element.SetAttribute("ValueFormat", _ValueFormat.ToString)
        End Function

        ''' <summary>
        ''' Designer view. It prints Content itself, not the resolved parameter or cell, so a
        ''' data-bound box shows its name or "table.column" text. The rectangle is normalized only
        ''' for drawing, so text still appears while a handle drag has left a negative width or
        ''' height.
        ''' </summary>
        Public Overrides Sub DesignDraw(ByVal g As Graphics)
            Dim FontBrush As Brush = New SolidBrush(_FontColor)
            Dim rect2 As RectangleF = GetNormalizedRectangle(_rectangle)
            g.DrawString(Me.Content, _TextFont, FontBrush, rect2, _StringFormat)
            FontBrush.Dispose()
        End Sub

        ''' <summary>
        ''' Stores the four values as given, including a negative width or height. Normalize
        ''' corrects them later.
        ''' </summary>
        Protected Sub SetRectangle(ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single)
            _rectangle.X = x
            _rectangle.Y = y
            _rectangle.Width = width
            _rectangle.Height = height
        End Sub

        ' Return the location of the indicated handle
        Public Overrides Function GetHandle(ByVal handleNumber As Integer) As PointF
            ' Handles are numbered clockwise from the top-left corner: 1 top-left, 2 top middle, 3
            ' top-right, 4 right middle, 5 bottom-right, 6 bottom middle, 7 bottom-left, 8 left
            ' middle. For a box at (10, 20) of size 40 by 6, xx is 30 and yy is 23, so handle 4
            ' sits at (50, 23). Any other number falls back to the top-left corner.
            Dim x, y As Single
            Dim xx As Single = _rectangle.X + _rectangle.Width / 2
            Dim yy As Single = _rectangle.Y + _rectangle.Height / 2
            x = _rectangle.X
            y = _rectangle.Y
            Select Case handleNumber
                Case 1
                    x = _rectangle.X
                    y = _rectangle.Y
                Case 2
                    x = xx
                    y = _rectangle.Y
                Case 3
                    x = _rectangle.Right
                    y = _rectangle.Y
                Case 4
                    x = _rectangle.Right
                    y = yy
                Case 5
                    x = _rectangle.Right
                    y = _rectangle.Bottom
                Case 6
                    x = xx
                    y = _rectangle.Bottom
                Case 7
                    x = _rectangle.X
                    y = _rectangle.Bottom
                Case 8
                    x = _rectangle.X
                    y = yy
            End Select
            Return New PointF(x, y)
        End Function

        ' Return the number of the handle at this location,
        ' 0 for the object itself or -1 for none.
        Public Overrides Function HitTest(ByVal pointf As PointF) As Integer
            ' Handles count only while the box is selected, and they are tested before the body. A
            ' click on a corner handle therefore returns its number rather than 0.
            If Selected Then
                For i As Integer = 1 To HandleCount
                    If GetHandleRectangle(i).Contains(pointf) Then Return i
                Next i
            End If

            If PointInObject(pointf) Then Return 0
            Return -1
        End Function

        ' Return true if the point is in this object.
        Protected Overrides Function PointInObject(ByVal pointf As PointF) As Boolean
            Return _rectangle.Contains(pointf)
        End Function

        ' Return the appropriate cursor for this handle.
        Public Overrides Function GetHandleCursor(ByVal handleNumber As Integer) As Cursor
            ' Opposite corners share a diagonal cursor (1 and 5, 3 and 7). The top and bottom
            ' middles share a vertical cursor, and the left and right middles a horizontal one.
            ' Any other number, such as 0 or -1, gives the default cursor.
            Select Case handleNumber
                Case 1
                    Return Cursors.SizeNWSE
                Case 2
                    Return Cursors.SizeNS
                Case 3
                    Return Cursors.SizeNESW
                Case 4
                    Return Cursors.SizeWE
                Case 5
                    Return Cursors.SizeNWSE
                Case 6
                    Return Cursors.SizeNS
                Case 7
                    Return Cursors.SizeNESW
                Case 8
                    Return Cursors.SizeWE
                Case Else
                    Return Cursors.Default
            End Select
        End Function

        ' Move this handle to this point.
        Public Overrides Sub MoveHandleTo(ByVal pointf As PointF, ByVal handleNumber As Integer)
            ' Moves only the edges the handle controls and keeps the others. For a box from x 10
            ' to 50, dragging handle 4 to x 5 gives width 5 - 10 = -5. The rectangle stays
            ' inverted until Normalize turns it into x 5, width 5.
            Dim x1 As Single = _rectangle.Left
            Dim y1 As Single = _rectangle.Top
            Dim x2 As Single = _rectangle.Right
            Dim y2 As Single = _rectangle.Bottom
            Select Case handleNumber
                Case 1
                    x1 = pointf.X
                    y1 = pointf.Y
                Case 2
                    y1 = pointf.Y
                Case 3
                    x2 = pointf.X
                    y1 = pointf.Y
                Case 4
                    x2 = pointf.X
                Case 5
                    x2 = pointf.X
                    y2 = pointf.Y
                Case 6
                    y2 = pointf.Y
                Case 7
                    x1 = pointf.X
                    y2 = pointf.Y
                Case 8
                    x1 = pointf.X
            End Select

            SetRectangle(x1, y1, x2 - x1, y2 - y1)
        End Sub


        Public Overrides Function IntersectsWith(ByVal rectanglef As RectangleF) As Boolean
            Return _rectangle.IntersectsWith(rectanglef)
        End Function

        ''' <summary>
        ''' Shifts the position only; the size stays the same.
        ''' </summary>
        Public Overrides Sub Move(ByVal deltaX As Single, ByVal deltaY As Single)
            _rectangle.X = _rectangle.X + deltaX
            _rectangle.Y = _rectangle.Y + deltaY
        End Sub

        ' Ensure that the rectangle's width
        ' and height are positive.
        Public Overrides Sub Normalize()
            _rectangle = GetNormalizedRectangle(_rectangle)
        End Sub

        ' Return a normalized RectangleF structure.
        Public Shared Overloads Function GetNormalizedRectangle( _
            ByVal x1 As Single, ByVal y1 As Single, _
            ByVal x2 As Single, ByVal y2 As Single) As RectangleF
            ' Swaps coordinates so the result always has a non-negative width and height. Points
            ' (30, 10) and (20, 40) give X 20, Y 10, width 10, height 30.
            Dim tmp As Single

            If x2 < x1 Then
                tmp = x2 : x2 = x1 : x1 = tmp
            End If

            If y2 < y1 Then
                tmp = y2 : y2 = y1 : y1 = tmp
            End If
            Return New RectangleF(x1, y1, x2 - x1, y2 - y1)
        End Function
        Public Shared Overloads Function GetNormalizedRectangle( _
            ByVal p1 As PointF, ByVal p2 As PointF) As RectangleF
            Return GetNormalizedRectangle(p1.X, p1.Y, p2.X, p2.Y)
        End Function
        Public Shared Overloads Function GetNormalizedRectangle( _
            ByVal r As RectangleF) As RectangleF
            ' Turns the rectangle into its two corners so the swap logic can flip a negative width
            ' or height.
            Return GetNormalizedRectangle(r.X, r.Y, r.X + r.Width, r.Y + r.Height)
        End Function

    End Class
#End Region

#Region "工具类"
    ''' <summary>
    ''' Base tool whose handlers do nothing, so each tool overrides only the mouse events it needs.
    ''' </summary>
    Public Class Tool
        Public Overridable Sub OnMouseDown( _
            ByVal drawArea As DrawArea, ByVal e As MouseEventArgs)

        End Sub
        Public Overridable Sub OnMouseMove( _
            ByVal drawArea As DrawArea, ByVal e As MouseEventArgs)

        End Sub
        Public Overridable Sub OnMouseUp( _
            ByVal drawArea As DrawArea, ByVal e As MouseEventArgs)

        End Sub
    End Class
    ''' <summary>
    ''' Base for tools that create objects. AddNewObject adds the object already selected and
    ''' captures the mouse, and OnMouseUp finishes the object and hands control back to the pointer
    ''' tool.
    ''' </summary>
    Public Class ToolObject
        Inherits Tool

        Private _cursor As Cursor
        Protected Property Cursor() As Cursor
            Get
                Return _cursor
            End Get
            Set(ByVal Value As Cursor)
                _cursor = Value
            End Set
        End Property

        ''' <summary>
        ''' Normalizes the object at index 0 of GraphicsList, where this step expects the one just
        ''' added, so a drag up or to the left still ends with a positive width and height.
        ''' Switching ActiveTool back to Pointer means each creation tool places one object per use.
        ''' </summary>
        Public Overrides Sub OnMouseUp( _
            ByVal drawArea As DrawArea, ByVal e As MouseEventArgs)
            ' Normalize the new object (so Width and Height are positive).
            drawArea.GraphicsList(0).Normalize()

            ' Set the Pointer Tool.
            drawArea.ActiveTool = DrawArea.DrawToolType.Pointer


            ' Release the mouse.
            drawArea.Capture = False

            ' Redraw to display the new object.
            drawArea.Refresh()
        End Sub

        Protected Sub AddNewObject(ByVal drawArea As DrawArea, ByVal o As ReportObject)
            ' Clears the old selection first, so the new object ends up as the only selected one.
            drawArea.GraphicsList.UnselectAll()
            o.Selected = True

            drawArea.GraphicsList.Add(o)

            ' Capture the mouse.
            drawArea.Capture = True
            drawArea.Refresh()
        End Sub
    End Class
    ''' <summary>
    ''' Selection tool. Mouse down chooses one mode: resize a handle of a selected object, move the
    ''' hit object together with the other selected ones, or draw a net rectangle. Mouse move acts
    ''' on that mode in millimetre coordinates, and mouse up ends it.
    ''' </summary>
    Public Class ToolPointer
        Inherits Tool

        Private Enum SelectionMode
            None
            NetSelection
            Move
            Size
        End Enum

        ''' <summary>
        ''' Set on each mouse down and read by the moves that follow. Mouse up resets it only after
        ''' a net selection.
        ''' </summary>
        Private selectMode As SelectionMode

        ''' <summary>
        ''' The object and handle number being dragged in Size mode. Mouse up normalizes the object
        ''' and clears this reference.
        ''' </summary>
        Private resizedObject As ReportObject
        Private resizedObjectHandle As Integer
        ''' <summary>
        ''' lastPoint advances with every drag step, which gives incremental deltas. startPoint
        ''' stays at the press point as the fixed corner of the net rectangle.
        ''' </summary>
        Private lastPoint, startPoint As PointF
        Public Overrides Sub OnMouseDown(ByVal drawArea As DrawArea, ByVal e As MouseEventArgs)
            selectMode = SelectionMode.None
            ' Converts mouse pixels to millimetres, the unit that object bounds and HitTest work
            ' in.
            Dim mousePoint As New PointF(UnitConvert.PixelToMM(e.X), UnitConvert.PixelToMM(e.Y))
            ' See if we've hit a selection handle.
            Dim selection_number, handle_number As Integer
            Dim num_selected As Integer = drawArea.GraphicsList.SelectionCount
            selection_number = 0
            ' Checks the handles of selected objects before anything else, so a handle lying over
            ' another object still starts a resize.
            Do While selection_number < num_selected
                Dim o As ReportObject = drawArea.GraphicsList.GetSelectedObject(selection_number)
                handle_number = o.HitTest(mousePoint)
                If handle_number > 0 Then
                    selectMode = SelectionMode.Size
                    resizedObject = o
                    resizedObjectHandle = handle_number

                    ' Start resizing with the first handle hit.
                    drawArea.GraphicsList.UnselectAll()
                    o.Selected = True
                    drawArea.RaiseSelectedItemEvent(o)
                    Exit Do
                End If
                selection_number = selection_number + 1
            Loop

            If selectMode = SelectionMode.None Then
                ' See if we've hit an object.
                Dim num_objects As Integer = drawArea.GraphicsList.Count
                Dim hit_object As ReportObject = Nothing
                ' DesignDraw paints index 0 last, so when objects overlap, the first hit is the one
                ' on top.
                For select_num As Integer = 0 To num_objects - 1
                    If drawArea.GraphicsList(select_num).HitTest(mousePoint) = 0 Then
                        ' We found a hit.
                        hit_object = drawArea.GraphicsList(select_num)
                        Exit For
                    End If
                Next select_num

                ' See if we clicked on an object.
                If hit_object IsNot Nothing Then
                    ' Without Ctrl, clicking an unselected object replaces the selection. Clicking
                    ' one that is already selected keeps the others, so a drag moves the whole
                    ' group. With Ctrl held, the hit object is added to the selection.
                    selectMode = SelectionMode.Move
                    ' See if the object is selected.
                    If ((Control.ModifierKeys And Keys.Control) = 0) AndAlso _
                        Not hit_object.Selected Then _
                        drawArea.GraphicsList.UnselectAll()
                    hit_object.Selected = True
                    drawArea.RaiseSelectedItemEvent(hit_object)

                    drawArea.Cursor = Cursors.SizeAll
                End If
            End If

            ' Nothing was hit, so a net selection starts at this point. With Ctrl held, the
            ' current selection is kept.
            If selectMode = SelectionMode.None Then
                ' We missed. Unselect everything unless Ctrl is down.
                If (Control.ModifierKeys And Keys.Control) = 0 Then
                    drawArea.GraphicsList.UnselectAll()
                    drawArea.RaiseUnSelectAllEvent()
                End If

                ' Start a netSelection.
                selectMode = SelectionMode.NetSelection
                drawArea.DrawNetRectangle = True

            End If

            ' Save this point.
            lastPoint.X = UnitConvert.PixelToMM(e.X)
            lastPoint.Y = UnitConvert.PixelToMM(e.Y)
            startPoint.X = UnitConvert.PixelToMM(e.X)
            startPoint.Y = UnitConvert.PixelToMM(e.Y)
            ' Capture the mouse.
            drawArea.Capture = True
            ' The net starts as a zero-size rectangle at the press point, because startPoint and
            ' lastPoint are equal here.
            drawArea.NetRectangle = Text.GetNormalizedRectangle(startPoint, lastPoint)
            drawArea.Refresh()
        End Sub
        Public Overrides Sub OnMouseMove(ByVal drawArea As DrawArea, ByVal e As MouseEventArgs)
            Dim dx, dy As Single
            Dim mousePoint As New PointF(UnitConvert.PixelToMM(e.X), UnitConvert.PixelToMM(e.Y))
            ' With no button held, only the cursor changes. Every object is tested and a later hit
            ' replaces an earlier one, so the last object in the list with a handle under the
            ' mouse decides the cursor. HitTest reports handles only for selected objects, so
            ' unselected ones leave the default cursor.
            If e.Button = MouseButtons.None Then
                Dim cur As Cursor = Nothing
                For i As Integer = 0 To drawArea.GraphicsList.Count - 1
                    Dim hand As Integer = drawArea.GraphicsList(i).HitTest(mousePoint)
                    If hand > 0 Then cur = drawArea.GraphicsList(i).GetHandleCursor(hand)
                Next i
                If cur Is Nothing Then cur = Cursors.Default
                drawArea.Cursor = cur

            ElseIf e.Button = MouseButtons.Left Then
                ' See how much we've moved the mouse.
                dx = UnitConvert.PixelToMM(e.X) - lastPoint.X
                dy = UnitConvert.PixelToMM(e.Y) - lastPoint.Y

                ' Save this point for the next time.
                lastPoint.X = UnitConvert.PixelToMM(e.X)
                lastPoint.Y = UnitConvert.PixelToMM(e.Y)

                ' Resizing puts the dragged handle at the absolute mouse point rather than adding
                ' dx and dy.
                If selectMode = SelectionMode.Size Then
                    ' We are resizing.
                    If Not resizedObject Is Nothing Then
                        ' Resize the selected object.
                        resizedObject.MoveHandleTo(mousePoint, resizedObjectHandle)
                        ' Redraw.
                        drawArea.Refresh()
                    End If
                End If

                If selectMode = SelectionMode.Move Then
                    ' See if we are moving any selected objects.
                    Dim num_selected As Integer = drawArea.GraphicsList.SelectionCount
                    Dim i As Integer = 0
                    Do While i < num_selected
                        ' Every selected object moves by the same delta, which keeps their
                        ' relative layout.
                        drawArea.GraphicsList.GetSelectedObject(i).Move(dx, dy)
                        i += 1
                    Loop
                    drawArea.Cursor = Cursors.SizeAll
                    ' Redraw.
                    drawArea.Refresh()
                End If
                If selectMode = SelectionMode.NetSelection Then
                    ' startPoint stays fixed while lastPoint follows the mouse, so the net can be
                    ' dragged in any direction and still gets a positive size.
                    drawArea.NetRectangle = Text.GetNormalizedRectangle(startPoint, lastPoint)
                    ' Redraw.
                    drawArea.Refresh()
                End If
            End If
        End Sub
        Public Overrides Sub OnMouseUp(ByVal drawArea As DrawArea, ByVal e As MouseEventArgs)
            ' Finish any current action.
            If selectMode = SelectionMode.NetSelection Then
                ' Selects the objects the net covers, then clears the mode and the flag for
                ' drawing the net.
                drawArea.GraphicsList.SelectInRectangle(drawArea.NetRectangle)

                selectMode = SelectionMode.None

                drawArea.DrawNetRectangle = False
            End If


            ' Normalizes after a resize, so a handle dragged past the opposite edge leaves a
            ' positive width and height. Clearing the reference stops a later mouse up from
            ' normalizing the object again.
            If Not resizedObject Is Nothing Then
                resizedObject.Normalize()
                resizedObject = Nothing
            End If


            ' Redraw.
            drawArea.Capture = False
            drawArea.Refresh()
        End Sub
    End Class

#End Region

End Namespace
