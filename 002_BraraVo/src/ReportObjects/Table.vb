' Lays out and paints a data-bound grid on a report page and lets a designer place, resize and
' save it. Columns sit in a collection whose add and remove events link each column back to the
' table and recompute its width. RowGroups sort the bound rows and drive group headings and
' footers, and they carry running sums and averages. Draw reads the DataTable named by MapName
' from the owning report's DataSource and is called once per page: CurrentRowIndex carries the
' next row between calls, and the Boolean result says whether rows remain. CalTablePages predicts
' the page count with the same fitting rules, DesignDraw paints a preview without data, and
' InputStyle and OutputStyle move the layout to and from XML.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Xml

Namespace ReportObjects

    ''' <summary>
    ''' A report object that owns a font, so it is disposable, and that can be copied with its
    ''' columns and groups through Clone.
    ''' </summary>
    Public Class Table
        Inherits ReportObject
        Implements IDisposable, ICloneable

        ''' <summary>
        ''' Position and size of the table on the page. Width is normally the sum of the column
        ''' widths, because every column add or remove overwrites it. Height is the whole area for
        ''' header and rows and bounds how many rows fit on one page.
        ''' </summary>
        Private _rectangle As RectangleF

        ''' <summary>
        ''' Name of the DataTable in the report's DataSource that supplies the rows; Draw returns
        ''' False without drawing rows when no table has this name.
        ''' </summary>
        Private _MapName As String
        ''' <summary>
        ''' Font for all header, group and cell text; each constructor creates it, Clone does not
        ''' copy it and Dispose releases it.
        ''' </summary>
        Private _TextFont As Font
        ''' <summary>
        ''' Colour of the pen for every grid line in Draw and DesignDraw; the text itself is painted
        ''' with a black brush.
        ''' </summary>
        Private _FontColor As Color

        ''' <summary>
        ''' Line thickness in points; Draw and DesignDraw convert it with UnitConvert.PointToMM
        ''' before building the pen.
        ''' </summary>
        Private _BorderWidth As Single = 1
        ''' <summary>
        ''' Stored, cloned and written by OutputStyle; the pens in Draw and DesignDraw take their
        ''' colour from _FontColor.
        ''' </summary>
        Private _BorderColor As Color
        Private _GridSpace As Single = 2

        Private _BackColor As Color

        ''' <summary>
        ''' Height of one header band; when any column has a group name the header has two bands and
        ''' takes twice this.
        ''' </summary>
        Private _HeadHeight As Single = 6
        ''' <summary>
        ''' Minimum height of a data row and the fixed height of every group heading, group footer
        ''' and blank filler row; a wrapping column can make a data row taller.
        ''' </summary>
        Private _RowHeight As Single = 6

        ''' <summary>
        ''' When set, Draw fills the space under the last data row with empty ruled rows, but only
        ''' on a page that did not fill up.
        ''' </summary>
        Private _autoFillBlankRow As Boolean = False

        ''' <summary>
        ''' Owning report; Draw and CalTablePages take the bound data from its DataSource, so it has
        ''' to be set before either runs.
        ''' </summary>
        Private _Report As MelleLio

        ''' <summary>
        ''' Index of the next data row to draw. It is carried between Draw calls so each call
        ''' continues where the last page stopped, and it returns to 0 once the last row is drawn.
        ''' </summary>
        Private CurrentRowIndex As Integer = 0
        ''' <summary>
        ''' Column index where footer lookups start searching for a stat column's MapName; starts at
        ''' 0.
        ''' </summary>
        Private CurrentColumnIndex As Integer = 0

        Private PageStartRowIndex As Integer = 0    '页中数据起始行
        Private PageStartColumnIndex As Integer = 0 '页中数据起始列


        ''' <summary>
        ''' Columns in left-to-right order; the constructors hook its add and remove events so each
        ''' change resets Width to the sum of the column widths.
        ''' </summary>
        Public Columns As New TableColumnCollection
        ''' <summary>
        ''' Grouping levels, outermost first. Their order sets the sort order, the indent of the
        ''' headings and the nesting of the footers, and each level also holds the running totals
        ''' Draw accumulates.
        ''' </summary>
        Public RowGroups As New List(Of TableRowGroup)

        Public Property MapName() As String
            Get
                Return _MapName
            End Get
            Set(ByVal Value As String)
                _MapName = Value
            End Set
        End Property

        ''' <summary>
        ''' Width follows the columns: a value set here lasts only until the next column add or
        ''' remove replaces it with the sum of the column widths.
        ''' </summary>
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

        Public Property BorderWidth() As Single
            Get
                Return _BorderWidth
            End Get
            Set(ByVal Value As Single)
                _BorderWidth = Value
            End Set
        End Property

        Public Property BorderColor() As Color
            Get
                Return _BorderColor
            End Get
            Set(ByVal Value As Color)
                _BorderColor = Value
            End Set
        End Property

        Public Property HeadHeight() As Single
            Get
                Return _HeadHeight
            End Get
            Set(ByVal Value As Single)
                _HeadHeight = Value
            End Set
        End Property

        Public Property RowHeight() As Single
            Get
                Return _RowHeight
            End Get
            Set(ByVal Value As Single)
                _RowHeight = Value
            End Set
        End Property

        Public Property AutoFillBlankRow() As Boolean
            Get
                Return _autoFillBlankRow
            End Get
            Set(ByVal value As Boolean)
                _autoFillBlankRow = value
            End Set
        End Property

        ''' <summary>
        ''' The MelleLio object that contains Table object.
        ''' </summary>
        Friend Property Report() As MelleLio
            Get
                Report = _Report
            End Get
            Set(ByVal Value As MelleLio)
                _Report = Value
            End Set
        End Property

        ''' <summary>
        ''' Eight handles: the four corners and the midpoints of the four sides, numbered as in
        ''' GetHandle.
        ''' </summary>
        Public Overrides ReadOnly Property HandleCount() As Integer
            ' Override
            ' Return the number of grabber handles.
            Get
                Return 8
            End Get
        End Property

        ''' <summary>
        ''' Hooks the column events first, so columns added later are tied to this table and resize
        ''' it. The rectangle is left empty for callers such as Clone and InputStyle to fill.
        ''' </summary>
        Public Sub New()
            AddHandler Me.Columns.OnAddColumn, AddressOf OnAddTableColumn
            AddHandler Me.Columns.OnRemoveColumn, AddressOf OnRemoveTableColumn

            _TextFont = New Font("宋体", 12, FontStyle.Regular)
            _FontColor = Color.Black
        End Sub

        ''' <summary>
        ''' Sets name, data table and rectangle. The given width lasts only until the first column
        ''' is added, because the add handler recomputes it.
        ''' </summary>
        Public Sub New(ByVal Name As String, ByVal MapName As String, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single)
            AddHandler Me.Columns.OnAddColumn, AddressOf OnAddTableColumn
            AddHandler Me.Columns.OnRemoveColumn, AddressOf OnRemoveTableColumn

            Me.Name = Name
            _MapName = MapName
            _rectangle.X = x
            _rectangle.Y = y
            _rectangle.Width = width
            _rectangle.Height = height

            _TextFont = New Font("宋体", 12, FontStyle.Regular)
            _FontColor = Color.Black
        End Sub

        ''' <summary>
        ''' Runs for each column added to Columns: points the column back at this table and
        ''' recomputes the width.
        ''' </summary>
        Private Sub OnAddTableColumn(ByVal tc As TableColumn)
            tc.Table = Me
            CalColumnsWidth()
        End Sub

        ''' <summary>
        ''' A removed column no longer counts toward the width; its Table link is left as it was.
        ''' </summary>
        Private Sub OnRemoveTableColumn(ByVal tc As TableColumn)
            CalColumnsWidth()
        End Sub

        ''' <summary>
        ''' Width is rebuilt from scratch rather than adjusted, so it stays right whatever was added
        ''' or removed. Example: columns 20, 30 and 40 wide give 90; with no columns the width
        ''' becomes 0.
        ''' </summary>
        Friend Sub CalColumnsWidth()
            _rectangle.Width = 0
            For i As Integer = 0 To Columns.Count - 1
                _rectangle.Width += Columns.Item(i).Width
            Next
        End Sub

        ''' <summary>
        ''' Guards Dispose, so the font is released once even if Dispose is called again.
        ''' </summary>
        Private disposed As Boolean = False

        ''' <summary>
        ''' Only a call with disposing True, as Dispose() makes, releases the font; the flag is set
        ''' either way, so later calls do nothing.
        ''' </summary>
        Private Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposed Then
                If disposing Then
                    _TextFont.Dispose()
                End If
            End If
            Me.disposed = True
        End Sub


        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(Boolean disposing) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        ''' <summary>
        ''' Paints one page of the table at its rectangle. It returns True when the page filled up
        ''' with rows still to come, and False when the data ran out or nothing could be drawn. It
        ''' resumes from CurrentRowIndex, so a caller draws page after page until it gets False. The
        ''' header is repainted on each call that reaches it. Without columns only the outline is
        ''' drawn; without a DataSource or a table named MapName nothing is drawn.
        ''' </summary>
        Friend Overrides Function Draw(ByVal g As Graphics) As Boolean

            If Columns.Count = 0 Then
                g.DrawRectangle(Pens.Black, Me._rectangle.Left, Me._rectangle.Top, Me._rectangle.Width, Me._rectangle.Height)
                Return False
            End If

            If _Report.DataSource Is Nothing Then Return False
            If _Report.DataSource.Tables(_MapName) Is Nothing Then Return False

            ' x and y are the drawing cursor: x walks across the column edges and goes back to the
            ' left edge after each row, y only moves down.
            Dim x As Single = Me._rectangle.X
            Dim y As Single = Me._rectangle.Y

            ' The border width is given in points and converted for drawing: 1 pt = 25.4 / 72,
            ' about 0.353 mm. Horizontal lines reach LineWidth / 2 past each edge so the corners close
            ' over the vertical lines.
            Dim LineWidth As Single = UnitConvert.PointToMM(Me._BorderWidth)

            Dim pen As New Pen(Me._FontColor, LineWidth)
            Dim sf As New StringFormat
            Dim rect As New RectangleF(0, 0, 0, 0)

            Dim i As Integer

            '绘制表头上部横线段
            g.DrawLine(pen, x - LineWidth / 2, y, x + Me.Width + LineWidth / 2, y)
            ' Left edge of the first header band; each column's right edge follows in the loop
            ' below.
            g.DrawLine(pen, x, y, x, y + Me._HeadHeight)

            ' Header text is centred both ways; the data rows later switch to each column's own
            ' alignment.
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center

            ' HeadGroupWidth collects the width of the current run of same-named group columns;
            ' HasHeadGroups decides whether a second header band is drawn.
            Dim HeadGroupWidth As Single = 0
            Dim HasHeadGroups As Boolean = False

            ' Neighbouring columns with the same group name share one heading. HeadGroupWidth adds
            ' up their widths until the next column's name differs, and the name is then centred
            ' over that span. Example: widths 20 and 30 in one group give a 50-wide heading
            ' starting at x - 50. Only adjacent columns merge, and no divider is drawn inside a
            ' group's span in the first band.
            For i = 0 To Columns.Count - 1
                '如果表头列组名为空，不画表头，只画边界。否则画表头和边界
                If Columns(i).HeadGroupName = "" Then
                    ' An ungrouped column only gets its right divider in this band; its heading
                    ' text comes later and spans both bands.
                    x += Columns(i).Width
                    g.DrawLine(pen, x, y, x, y + Me._HeadHeight)
                Else
                    HasHeadGroups = True
                    HeadGroupWidth = HeadGroupWidth + Columns(i).Width

                    ' The last column always ends its run, because there is no next column to
                    ' compare it with.
                    If i = Columns.Count - 1 Then
                        x += Columns(i).Width
                        g.DrawLine(pen, x, y, x, y + Me._HeadHeight)
                        If Columns(i).HeadGroupName <> "" Then
                            rect.X = x - HeadGroupWidth
                            rect.Y = y
                            rect.Width = HeadGroupWidth
                            rect.Height = Me._HeadHeight
                            g.DrawString(Columns(i).HeadGroupName, Me._TextFont, Brushes.Black, rect, sf)
                        End If
                    Else
                        ' A run ends where the next column has another group name, an empty one
                        ' included.
                        If Columns(i).HeadGroupName <> Columns(i + 1).HeadGroupName Then
                            x += Columns(i).Width
                            g.DrawLine(pen, x, y, x, y + Me._HeadHeight)

                            rect.X = x - HeadGroupWidth
                            rect.Y = y
                            rect.Width = HeadGroupWidth
                            rect.Height = Me._HeadHeight
                            g.DrawString(Columns(i).HeadGroupName, Me._TextFont, Brushes.Black, rect, sf)

                            ' Reset so the next run measures its width from zero.
                            HeadGroupWidth = 0
                        Else
                            x += Columns(i).Width
                        End If
                    End If

                End If
            Next

            ' Back to the left edge for the band of column headings.
            x = Me._rectangle.Left

            ' With groups, the column headings go into a second band below the group names;
            ' without groups, they share the single band already ruled.
            If HasHeadGroups Then
                y += Me._HeadHeight
                g.DrawLine(pen, x, y, x, y + Me._HeadHeight)
            End If

            For i = 0 To Columns.Count - 1
                x += Columns(i).Width
                g.DrawLine(pen, x, y, x, y + Me._HeadHeight)

                rect.X = x - Columns(i).Width
                rect.Width = Columns(i).Width

                ' An ungrouped column has no group name above it, so its heading box covers both
                ' bands and the text is centred across them. Example: HeadHeight 6 gives a 12-high
                ' box that starts 6 above this band.
                If (HasHeadGroups And Columns(i).HeadGroupName = "") Then
                    rect.Height = Me._HeadHeight * 2
                    rect.Y = y - Me._HeadHeight
                Else
                    rect.Height = Me._HeadHeight
                    rect.Y = y
                End If

                g.DrawString(Columns(i).HeadText, Me._TextFont, Brushes.Black, rect, sf)

                ' Grouped columns get a line along the top of their second-band cell, which
                ' separates it from the group name above.
                If Not Columns(i).HeadGroupName Is Nothing Then
                    If Columns(i).HeadGroupName <> "" Then
                        g.DrawLine(pen, x - Columns(i).Width, y, x, y)
                    End If
                End If
            Next

            ' y now lies at the bottom of the header: Y + HeadHeight without groups, Y + 2 ×
            ' HeadHeight with them.
            x = Me._rectangle.Left
            y += Me._HeadHeight

            '绘制表头下部横线段
            g.DrawLine(pen, x - LineWidth / 2, y, x + Me.Width + LineWidth / 2, y)

            ' Near alignment is in effect when wrapped cells are measured; each cell then sets its
            ' column's own alignment before drawing.
            sf.Alignment = StringAlignment.Near
            sf.LineAlignment = StringAlignment.Near

            Dim row, column As Integer
            Dim CurrentRowHeight As Single

            ' startRow is the first row of this page. A later row may be pushed to the next page,
            ' but the first row never is.
            Dim startRow As Integer
            Dim pagefull As Boolean = False

            Dim rs As DataTable
            Dim ds As DataView
            Dim ds_sort As String = ""
            Dim groupColumn, groupSubColumn, groupCol As Integer

            rs = _Report.DataSource.Tables(_MapName)
            If rs Is Nothing Then Return pagefull

            ' Ungrouped path: rows are drawn in the DataTable's own order, starting at the row
            ' where the previous page stopped.
            If Me.RowGroups.Count = 0 Then  '如果没有分组
                startRow = CurrentRowIndex    '初始化分页标志变量

                For row = startRow To rs.Rows.Count - 1

                    ' A row starts at RowHeight and grows to the tallest wrapped text among
                    ' columns with RowLineWrap, measured at the column's width. Example: RowHeight
                    ' 6 and a cell needing two 5-high lines make the row 10 high.
                    CurrentRowHeight = Me._RowHeight

                    For column = 0 To Columns.Count - 1
                        If Columns(column).RowLineWrap = True Then
                            Dim newRowHeight As Single = g.MeasureString(rs.Rows(row)(Columns(column).MapName).ToString, _TextFont, Columns(column).Width, sf).Height
                            If newRowHeight > CurrentRowHeight Then CurrentRowHeight = newRowHeight
                        End If
                    Next

                    ' The fit test runs before any part of the row is drawn and before
                    ' CurrentRowIndex advances, so the row that does not fit becomes the first row
                    ' of the next page. Example: with Y = 20, Height = 100 and the header ending
                    ' at y = 26, a 6-high row fits while y + 6 - 20 <= 100, that is up to y = 114.
                    ' The first row of a page is drawn even when taller, so a page always moves on.
                    If row > startRow AndAlso y + CurrentRowHeight - _rectangle.Y > _rectangle.Height Then    '加上一行的高度超出数据区，就换页
                        pagefull = True
                        Exit For
                    End If

                    ' Left border of the row, then each column's right divider and its cell text.
                    g.DrawLine(pen, x, y, x, y + CurrentRowHeight)
                    For column = 0 To Columns.Count - 1
                        x += Columns(column).Width
                        g.DrawLine(pen, x, y, x, y + CurrentRowHeight)
                        rect.X = x - Columns(column).Width
                        rect.Y = y
                        rect.Width = Columns(column).Width
                        rect.Height = CurrentRowHeight
                        sf.Alignment = Columns(column).RowAlignment
                        sf.LineAlignment = Columns(column).RowLineAlignment

                        ' The cell value is looked up by the column's MapName; a name that is not
                        ' in the DataTable makes this lookup throw.
                        Dim t As Object = rs.Rows(row)(Columns(column).MapName)

                        ' A database null becomes 0 for Decimal, Integer, Double and Single
                        ' columns and an empty string otherwise. That 0 prints as plain 0, because
                        ' ValueFormat is applied only in the other branch.
                        If t.GetType Is GetType(System.DBNull) Then
                            If rs.Columns(Columns(column).MapName).DataType Is GetType(Decimal) Or rs.Columns(Columns(column).MapName).DataType Is GetType(Integer) Or rs.Columns(Columns(column).MapName).DataType Is GetType(Double) Or rs.Columns(Columns(column).MapName).DataType Is GetType(Single) Then
                                t = 0
                            Else
                                t = ""
                            End If
                        Else
                            ' Numbers go through Decimal and dates through Date so that
                            ' ValueFormat can be applied as a .NET format string. IsNumeric also
                            ' accepts numeric text, so a string column holding 12.5 is formatted
                            ' as well. Errors while converting or formatting are ignored, and
                            ' execution goes on with the next statement.
                            On Error Resume Next
                            If IsNumeric(t) Then
                                Dim tt As Decimal = CDec(t)
                                t = tt.ToString(Columns(column).ValueFormat)
                            ElseIf IsDate(t) Then
                                Dim tt As Date = CDate(t)
                                t = tt.ToString(Columns(column).ValueFormat)
                            End If
                            On Error GoTo 0

                        End If

                        g.DrawString(CStr(t), Me._TextFont, Brushes.Black, rect, sf)

                    Next

                    ' The next row starts at the left edge, below the tallest cell of this one,
                    ' and is closed by a full-width line.
                    x = Me._rectangle.Left
                    y = y + CurrentRowHeight
                    g.DrawLine(pen, x - LineWidth / 2, y, x + Me.Width + LineWidth / 2, y)

                    ' CurrentRowIndex follows the loop row by row; after the last row it goes back
                    ' to 0 so the next Draw starts again from the top.
                    If CurrentRowIndex = rs.Rows.Count - 1 Then
                        CurrentRowIndex = 0
                    Else
                        CurrentRowIndex += 1
                    End If

                Next

                ' Filler rows are added while one more fits. Example: Y 20, Height 100, RowHeight
                ' 6 and the data ending at y = 62 give nine empty rows, ending at y = 116, because
                ' a row at 116 would reach 102 past Y.
                If _autoFillBlankRow Then
                    If pagefull = False Then
                        While y + Me._RowHeight - _rectangle.Y <= Me.Height
                            g.DrawLine(pen, x, y, x, y + Me._RowHeight)
                            For column = 0 To Columns.Count - 1
                                x += Columns(column).Width
                                g.DrawLine(pen, x, y, x, y + Me._RowHeight)
                            Next
                            x = Me._rectangle.Left
                            y = y + Me._RowHeight
                            g.DrawLine(pen, x - LineWidth / 2, y, x + Me.Width + LineWidth / 2, y)
                        End While
                    End If
                End If
            Else    '有分组的情况

                ' Grouped path: rows are read through a DataView sorted by every level, outermost
                ' first, so rows with equal group values lie next to each other. Example: levels
                ' on A with Sort ASC and on B with Sort DESC give the sort string A ASC,B DESC.
                ds = New DataView(rs)
                For groupColumn = 0 To RowGroups.Count - 1
                    If groupColumn = 0 Then
                        ds_sort = RowGroups(groupColumn).MapName + " " + RowGroups(groupColumn).Sort
                    Else
                        ds_sort = ds_sort + "," + RowGroups(groupColumn).MapName + " " + RowGroups(groupColumn).Sort
                    End If
                Next
                ds.Sort = ds_sort

                startRow = CurrentRowIndex
                For row = startRow To ds.Count - 1
                    ' The changed level and the levels inside it get a footer and a heading.
                    Dim changed As Integer = ChangedGroup(ds, row)

                    ' Row height is measured as in the ungrouped path, but the values are read
                    ' through the sorted view.
                    CurrentRowHeight = Me._RowHeight
                    For column = 0 To Columns.Count - 1
                        If Columns(column).RowLineWrap = True Then
                            Dim newRowHeight As Single = g.MeasureString(ds(row).Item(Columns(column).MapName).ToString, _TextFont, Columns(column).Width, sf).Height
                            If newRowHeight > CurrentRowHeight Then CurrentRowHeight = newRowHeight
                        End If
                    Next

                    ' The row must fit with its own height, the footers and headings drawn before it
                    ' and, after the last row, every footer. The first row of a page is drawn whatever
                    ' it needs, so a page always moves the table on.
                    '如果加上一行的高度后超出数据区，则返回页数已满标忮
                    If row > startRow AndAlso y + CurrentRowHeight + _RowHeight * ((RowGroups.Count - changed) * 2 + If(row = ds.Count - 1, RowGroups.Count, 0)) - _rectangle.Y > _rectangle.Height Then
                        pagefull = True

                        Exit For
                    End If

                    ' Only the very first data row opens every level; a page that resumes in the
                    ' middle of the data gets headings only where a group changes. Each heading
                    ' spans the whole table width and is indented three spaces per level, so level
                    ' 2 starts with six spaces.
                    If row = 0 Then
                        For groupColumn = 0 To RowGroups.Count - 1
                            g.DrawLine(pen, x, y, x, y + _RowHeight)
                            g.DrawLine(pen, x + Me.Width, y, x + Me.Width, y + _RowHeight)
                            rect.X = x
                            rect.Y = y
                            rect.Width = _rectangle.Width
                            rect.Height = _RowHeight
                            Dim indent As String = ""
                            For groupCol = 0 To groupColumn - 1
                                indent += "   "
                            Next
                            g.DrawString(indent + ds(row).Item(RowGroups(groupColumn).MapName).ToString, _TextFont, Brushes.Black, rect, sf)

                            y = y + _RowHeight
                            g.DrawLine(pen, x - LineWidth / 2, y, x + Me.Width + LineWidth / 2, y)
                        Next
                    Else
                        ' Footers close the levels innermost first, from the innermost level out
                        ' to the changed one, before the new group's headings are drawn. They use
                        ' the totals of the rows before this one, because this row is added only
                        ' further down.
                        For groupColumn = RowGroups.Count - 1 To 0 Step -1
                            'Check if group or an outer one changes. If does then draw group aggretated value.
                            If groupColumn >= changed Then
                                g.DrawLine(pen, x, y, x, y + _RowHeight)
                                g.DrawLine(pen, x + Me.Width, y, x + Me.Width, y + _RowHeight)

                                ' Sum prints the running total, Average divides it by the rows
                                ' counted for this level (0 when none were counted), and
                                ' Percentage always prints 0. Example: 10, 20 and 30 give 60 as
                                ' Sum and 20 as Average.
                                Dim stat_value As Decimal = 0
                                Dim ValueFormat As String
                                For groupSubColumn = 0 To RowGroups(groupColumn).StatColumns.Count - 1
                                    Select Case RowGroups(groupColumn).StatColumns(groupSubColumn).StatType
                                        Case TableRowGroupStatType.Sum
                                            stat_value = RowGroups(groupColumn).StatColumns(groupSubColumn).StatValue
                                        Case TableRowGroupStatType.Average
                                            If RowGroups(groupColumn).Records = 0 Then
                                                stat_value = 0
                                            Else
                                                stat_value = RowGroups(groupColumn).StatColumns(groupSubColumn).StatValue / RowGroups(groupColumn).Records
                                            End If
                                        Case TableRowGroupStatType.Percentage
                                            stat_value = 0
                                    End Select
                                    ' Each footer value sits under the column whose MapName
                                    ' matches the stat column; stat_position adds up the widths of
                                    ' the columns passed on the way. Example: widths 20, 30 and 40
                                    ' with the match on the third give an offset of 50 and a width
                                    ' of 40.
                                    Dim stat_position As Single = 0
                                    Dim stat_width As Single = 0
                                    For groupCol = CurrentColumnIndex To Columns.Count - 1
                                        If Columns(groupCol).MapName = RowGroups(groupColumn).StatColumns(groupSubColumn).MapName Then
                                            stat_width = Columns(groupCol).Width
                                            ValueFormat = Columns(groupCol).ValueFormat
                                            sf.Alignment = Columns(groupCol).RowAlignment
                                            sf.LineAlignment = Columns(groupCol).RowLineAlignment
                                            Exit For
                                        Else
                                            stat_position += Columns(groupCol).Width
                                        End If
                                    Next
                                    rect.X = x + stat_position
                                    rect.Y = y
                                    rect.Width = stat_width
                                    rect.Height = _RowHeight
                                    ' Formatting errors are ignored here, as in the data cells.
                                    On Error Resume Next
                                    Dim tempstr As Object = stat_value.ToString(ValueFormat)
                                    On Error GoTo 0
                                    g.DrawString(tempstr, _TextFont, Brushes.Black, rect, sf)
                                Next
                                'Next group summary
                                RowGroups(groupColumn).Records = 0
                                ' Totals and count restart at zero, so the group that begins on
                                ' this row is summed on its own.
                                For groupSubColumn = 0 To RowGroups(groupColumn).StatColumns.Count - 1
                                    RowGroups(groupColumn).StatColumns(groupSubColumn).StatValue = 0
                                Next

                                y = y + _RowHeight
                                g.DrawLine(pen, x - LineWidth / 2, y, x + Me.Width + LineWidth / 2, y)
                            End If
                        Next
                        ' Headings open the levels outermost first, starting at the changed level,
                        ' and each shows this row's value for its level.
                        For groupColumn = 0 To RowGroups.Count - 1
                            If groupColumn >= changed Then
                                g.DrawLine(pen, x, y, x, y + _RowHeight)
                                g.DrawLine(pen, x + Me.Width, y, x + Me.Width, y + _RowHeight)

                                rect.X = x
                                rect.Y = y
                                rect.Width = _rectangle.Width
                                rect.Height = _RowHeight
                                ' Alignment is reset because the footers above set it from their
                                ' stat columns.
                                sf.Alignment = StringAlignment.Near
                                sf.LineAlignment = StringAlignment.Near

                                Dim indent As String = ""
                                For groupCol = 0 To groupColumn - 1
                                    indent += "   "
                                Next

                                g.DrawString(indent + ds(row).Item(RowGroups(groupColumn).MapName).ToString, _TextFont, Brushes.Black, rect, sf)

                                y = y + _RowHeight
                                g.DrawLine(pen, x - LineWidth / 2, y, x + Me.Width + LineWidth / 2, y)
                            End If
                        Next
                    End If

                    '====Add statistic values calculate
                    For groupColumn = 0 To RowGroups.Count - 1
                        ' Every level adds this row's stat values. Null cells add nothing, but the
                        ' row still counts in Records, so averages divide by all rows. Example:
                        ' 10, null and 20 give Sum 30 and Average 10.
                        For groupSubColumn = 0 To RowGroups(groupColumn).StatColumns.Count - 1
                            If ds(row).Item(RowGroups(groupColumn).StatColumns(groupSubColumn).MapName).GetType IsNot GetType(System.DBNull) Then
                                RowGroups(groupColumn).StatColumns(groupSubColumn).StatValue += ds(row).Item(RowGroups(groupColumn).StatColumns(groupSubColumn).MapName)
                            End If
                        Next
                        RowGroups(groupColumn).Records += 1
                    Next
                    '====Add statistic values calculate end
                    '====Draw Fields
                    g.DrawLine(pen, x, y, x, y + CurrentRowHeight)
                    For column = 0 To Columns.Count - 1
                        x += Columns(column).Width
                        g.DrawLine(pen, x, y, x, y + CurrentRowHeight)
                        rect.X = x - Columns(column).Width
                        rect.Y = y
                        rect.Width = Columns(column).Width
                        rect.Height = CurrentRowHeight
                        sf.Alignment = Columns(column).RowAlignment
                        sf.LineAlignment = Columns(column).RowLineAlignment

                        ' Cells are formatted exactly as in the ungrouped path; the value comes
                        ' from the sorted view, while the null test still checks the DataTable's
                        ' column types.
                        Dim t As Object = ds(row).Item(Columns(column).MapName)

                        If t.GetType Is GetType(System.DBNull) Then
                            If rs.Columns(Columns(column).MapName).DataType Is GetType(Decimal) Or rs.Columns(Columns(column).MapName).DataType Is GetType(Integer) Or rs.Columns(Columns(column).MapName).DataType Is GetType(Double) Or rs.Columns(Columns(column).MapName).DataType Is GetType(Single) Then
                                t = 0
                            Else
                                t = ""
                            End If
                        Else
                            On Error Resume Next
                            If IsNumeric(t) Then
                                Dim tt As Decimal = CDec(t)
                                t = tt.ToString(Columns(column).ValueFormat)
                            ElseIf IsDate(t) Then
                                Dim tt As Date = CDate(t)
                                t = tt.ToString(Columns(column).ValueFormat)
                            End If
                            On Error GoTo 0
                        End If

                        g.DrawString(CStr(t), Me._TextFont, Brushes.Black, rect, sf)
                    Next

                    x = Me._rectangle.Left
                    y += CurrentRowHeight
                    g.DrawLine(pen, x - LineWidth / 2, y, x + Me.Width + LineWidth / 2, y)

                    '===== last row before print footer so we calculate it as a special case 
                    If CurrentRowIndex = ds.Count - 1 Then
                        ' After the last row every level is closed, innermost first, with the
                        ' totals left from the loop, and CurrentRowIndex then goes back to 0 for
                        ' the next run.
                        For groupColumn = RowGroups.Count - 1 To 0 Step -1
                            g.DrawLine(pen, x, y, x, y + _RowHeight)
                            g.DrawLine(pen, x + Me.Width, y, x + Me.Width, y + _RowHeight)

                            Dim stat_value As Decimal = 0
                            Dim ValueFormat As String
                            For groupSubColumn = 0 To RowGroups(groupColumn).StatColumns.Count - 1
                                Select Case RowGroups(groupColumn).StatColumns(groupSubColumn).StatType
                                    Case TableRowGroupStatType.Sum
                                        stat_value = RowGroups(groupColumn).StatColumns(groupSubColumn).StatValue
                                    Case TableRowGroupStatType.Average
                                        If RowGroups(groupColumn).Records = 0 Then
                                            stat_value = 0
                                        Else
                                            stat_value = RowGroups(groupColumn).StatColumns(groupSubColumn).StatValue / RowGroups(groupColumn).Records
                                        End If
                                    Case TableRowGroupStatType.Percentage
                                        stat_value = 0
                                End Select
                                Dim stat_position As Single = 0
                                Dim stat_width As Single = 0
                                For groupCol = CurrentColumnIndex To Columns.Count - 1
                                    If Columns(groupCol).MapName = RowGroups(groupColumn).StatColumns(groupSubColumn).MapName Then
                                        stat_width = Columns(groupCol).Width
                                        ValueFormat = Columns(groupCol).ValueFormat
                                        sf.Alignment = Columns(groupCol).RowAlignment
                                        sf.LineAlignment = Columns(groupCol).RowLineAlignment
                                        Exit For
                                    Else
                                        stat_position += Columns(groupCol).Width
                                    End If
                                Next
                                rect.X = x + stat_position
                                rect.Y = y
                                rect.Width = stat_width
                                rect.Height = _RowHeight
                                On Error Resume Next
                                Dim tempstr As Object = stat_value.ToString(ValueFormat)
                                On Error GoTo 0
                                g.DrawString(tempstr, _TextFont, Brushes.Black, rect, sf)
                            Next
                            'Next group summary
                            RowGroups(groupColumn).Records = 0
                            For groupSubColumn = 0 To RowGroups(groupColumn).StatColumns.Count - 1
                                RowGroups(groupColumn).StatColumns(groupSubColumn).StatValue = 0
                            Next

                            y = y + _RowHeight
                            g.DrawLine(pen, x - LineWidth / 2, y, x + Me.Width + LineWidth / 2, y)
                        Next
                        CurrentRowIndex = 0
                    Else
                        CurrentRowIndex += 1
                    End If
                    '===== last row before print footer so we calculate it as a special case end
                Next

                ' Blank filler rows follow the same rule as in the ungrouped path.
                If _autoFillBlankRow Then
                    If pagefull = False Then
                        While y + Me._RowHeight - _rectangle.Y <= Me.Height
                            g.DrawLine(pen, x, y, x, y + Me._RowHeight)
                            For column = 0 To Columns.Count - 1
                                x += Columns(column).Width
                                g.DrawLine(pen, x, y, x, y + Me._RowHeight)
                            Next
                            x = Me._rectangle.Left
                            y = y + Me._RowHeight
                            g.DrawLine(pen, x - LineWidth / 2, y, x + Me.Width + LineWidth / 2, y)
                        End While
                    End If
                End If
            End If

            ' The pen and the string format are released here, on the normal way out.
            pen.Dispose()
            sf.Dispose()
            Return pagefull

        End Function

        ''' <summary>
        ''' Reads the layout written by OutputStyle back into this table. Every attribute read here
        ''' must be present, because each is used through InnerText. Numbers and Booleans are
        ''' converted implicitly from their text under the current culture, which matches the
        ''' ToString output of OutputStyle. Columns and groups are appended to the lists already
        ''' there.
        ''' </summary>
        Public Overrides Function InputStyle(ByRef Element As XmlElement) As Boolean
            ' Load the object's properties.

            Dim elem As XmlElement
            Dim groupElem As XmlElement
            Dim statElem As XmlElement
            Dim Column As TableColumn
            Dim RowGroup As TableRowGroup
            Dim StatColumn As TableRowGroupStatColumn

            Name = Element.Attributes("Name").InnerText
            _MapName = Element.Attributes("MapName").InnerText
            _BorderWidth = Element.Attributes("BorderWidth").InnerText
            _BorderColor = Color.FromName(Element.Attributes("BorderColor").InnerText)
            _rectangle.X = Element.Attributes("Left").InnerText
            _rectangle.Y = Element.Attributes("Top").InnerText
            _rectangle.Width = Element.Attributes("Width").InnerText
            _rectangle.Height = Element.Attributes("Height").InnerText
            _HeadHeight = Element.Attributes("HeadHeight").InnerText
            _RowHeight = Element.Attributes("RowHeight").InnerText
            _autoFillBlankRow = Element.Attributes("AutoFillBlankRow").InnerText

            ' Adding each column resets Width to the sum of the loaded column widths, so once
            ' there are columns the Width attribute read above is replaced.
            For Each elem In Element("Columns").ChildNodes
                Column = New TableColumn
                Column.MapName = elem.Attributes("MapName").InnerText
                Column.HeadText = elem.Attributes("HeadText").InnerText
                Column.ValueFormat = elem.Attributes("ValueFormat").InnerText
                Column.HeadGroupName = elem.Attributes("HeadGroupName").InnerText
                ' The enumeration values are read back by name through Parse(Type, String), the
                ' reverse of the ToString used when saving; an unknown name throws.
                Column.HeadGroupStyle = TableColumnHeadGroupStyle.Parse(Column.HeadGroupStyle.GetType, elem.Attributes("HeadGroupStyle").InnerText)
                Column.Width = elem.Attributes("Width").InnerText
                Column.HeadAlignment = System.Drawing.StringAlignment.Parse(Column.HeadAlignment.GetType, elem.Attributes("HeadAlignment").InnerText)
                Column.HeadLineAlignment = System.Drawing.StringAlignment.Parse(Column.HeadLineAlignment.GetType, elem.Attributes("HeadLineAlignment").InnerText)
                Column.HeadLineWrap = elem.Attributes("HeadLineWrap").InnerText
                Column.RowAlignment = System.Drawing.StringAlignment.Parse(Column.RowAlignment.GetType, elem.Attributes("RowAlignment").InnerText)
                Column.RowLineAlignment = System.Drawing.StringAlignment.Parse(Column.RowLineAlignment.GetType, elem.Attributes("RowLineAlignment").InnerText)
                Column.RowLineWrap = elem.Attributes("RowLineWrap").InnerText
                ' Add raises the add event, which links the column to this table and recomputes
                ' Width.
                Me.Columns.Add(Column)
            Next

            For Each groupElem In Element("RowGroups").ChildNodes
                RowGroup = New TableRowGroup
                RowGroup.MapName = groupElem.Attributes("MapName").InnerText
                RowGroup.Sort = groupElem.Attributes("Sort").InnerText
                RowGroup.GroupHead = groupElem.Attributes("GroupHead").InnerText
                RowGroup.GroupFoot = groupElem.Attributes("GroupFoot").InnerText
                Me.RowGroups.Add(RowGroup)

                ' Each child node of a group element is read as one stat column of that group.
                For Each statElem In groupElem.ChildNodes
                    StatColumn = New TableRowGroupStatColumn
                    StatColumn.MapName = statElem.Attributes("MapName").InnerText
                    StatColumn.StatType = TableRowGroupStatType.Parse(StatColumn.StatType.GetType, statElem.Attributes("StatType").InnerText)
                    RowGroup.StatColumns.Add(StatColumn)
                Next
            Next
        End Function

        ''' <summary>
        ''' Writes the table's layout into Element. Scalar settings become attributes, followed by a
        ''' Columns element with one TableColumn child per column and a RowGroups element with one
        ''' RowGroup per level, whose StatColumn children hold the statistics. Paging state, font
        ''' and font colour are not written.
        ''' </summary>
        Public Overrides Function OutputStyle(ByRef Element As XmlElement) As Boolean
            ' Save the object's properties.

            Dim NewNode As XmlElement
            Dim subnode As XmlElement
            Dim subnode1 As XmlElement

            Dim number As Integer
            Dim i As Integer

            Element.SetAttribute("Name", Name)
            Element.SetAttribute("MapName", _MapName)
            Element.SetAttribute("BorderWidth", _BorderWidth.ToString())
            Element.SetAttribute("BorderColor", _BorderColor.Name)

            Element.SetAttribute("Left", _rectangle.Left.ToString)
            Element.SetAttribute("Top", _rectangle.Top.ToString)
            Element.SetAttribute("Width", _rectangle.Width.ToString)
            Element.SetAttribute("Height", _rectangle.Height.ToString)
            Element.SetAttribute("HeadHeight", _HeadHeight.ToString)
            Element.SetAttribute("RowHeight", _RowHeight.ToString)
            Element.SetAttribute("AutoFillBlankRow", _autoFillBlankRow.ToString)

            ' Only the element names Columns and RowGroups are looked up again by InputStyle; the
            ' names of their children are not checked when reading.
            NewNode = Element.OwnerDocument.CreateNode(XmlNodeType.Element, "Columns", "")
            Element.AppendChild(NewNode)
            For number = 0 To Me.Columns.Count - 1
                subnode = Element.OwnerDocument.CreateNode(XmlNodeType.Element, "TableColumn", "")
                subnode.SetAttribute("MapName", Columns.Item(number).MapName)
                subnode.SetAttribute("HeadText", Columns.Item(number).HeadText)
                subnode.SetAttribute("ValueFormat", Columns.Item(number).ValueFormat)
                subnode.SetAttribute("HeadGroupName", Columns.Item(number).HeadGroupName)
                subnode.SetAttribute("HeadGroupStyle", Columns.Item(number).HeadGroupStyle.ToString)
                subnode.SetAttribute("Width", Columns.Item(number).Width.ToString)
                subnode.SetAttribute("HeadAlignment", Columns.Item(number).HeadAlignment.ToString)
                subnode.SetAttribute("HeadLineAlignment", Columns.Item(number).HeadLineAlignment.ToString)
                subnode.SetAttribute("HeadLineWrap", Columns.Item(number).HeadLineWrap)
                subnode.SetAttribute("RowAlignment", Columns.Item(number).RowAlignment.ToString)
                subnode.SetAttribute("RowLineAlignment", Columns.Item(number).RowLineAlignment.ToString)
                subnode.SetAttribute("RowLineWrap", Columns.Item(number).RowLineWrap)
                NewNode.AppendChild(subnode)
            Next

            NewNode = Element.OwnerDocument.CreateNode(XmlNodeType.Element, "RowGroups", "")
            Element.AppendChild(NewNode)
            For number = 0 To Me.RowGroups.Count - 1
                subnode = Element.OwnerDocument.CreateNode(XmlNodeType.Element, "RowGroup", "")
                subnode.SetAttribute("MapName", RowGroups.Item(number).MapName)
                subnode.SetAttribute("Sort", RowGroups.Item(number).Sort)
                subnode.SetAttribute("GroupHead", RowGroups.Item(number).GroupHead)
                subnode.SetAttribute("GroupFoot", RowGroups.Item(number).GroupFoot)
                NewNode.AppendChild(subnode)
                For i = 0 To RowGroups.Item(number).StatColumns.Count - 1
                    subnode1 = Element.OwnerDocument.CreateNode(XmlNodeType.Element, "StatColumn", "")
                    subnode1.SetAttribute("MapName", RowGroups.Item(number).StatColumns.Item(i).MapName)
                    subnode1.SetAttribute("StatType", RowGroups.Item(number).StatColumns.Item(i).StatType.ToString)
                    subnode.AppendChild(subnode1)
                Next
            Next
        End Function

        Friend Function CalTablePages(ByVal g As Graphics) As Integer
            '计算表格占用页数
            ' Lays the rows out as Draw does, without drawing: each page starts below the header
            ' and a row that does not fit opens the next page; group headings and footers take
            ' one RowHeight each. Example: Height 240, header 8 and rows 6 high give 38 rows a
            ' page, so 61 rows take 2 pages.
            If Columns.Count = 0 Then Return 1
            If _Report.DataSource.Tables(_MapName) Is Nothing Then Return 1

            ' The header counts double as soon as one column has a group name, just as Draw adds
            ' the second band.
            Dim head As Single = _HeadHeight
            For Each c As TableColumn In Columns
                If c.HeadGroupName <> "" Then head = _HeadHeight * 2
            Next
            ' The sort matches the one in Draw, so groups break on the same rows; with no groups
            ' the Sort stays empty and the table order is kept.
            Dim ds As New DataView(_Report.DataSource.Tables(_MapName))
            For i As Integer = 0 To RowGroups.Count - 1
                ds.Sort &= IIf(i = 0, "", ",") & RowGroups(i).MapName & " " & RowGroups(i).Sort
            Next
            Dim sf As New StringFormat
            Dim pages As Integer = 1
            ' y is measured from the table's top, so it is compared with Height directly, without
            ' subtracting Y.
            Dim y As Single = head
            For row As Integer = 0 To ds.Count - 1
                Dim h As Single = _RowHeight
                For Each c As TableColumn In Columns
                    If c.RowLineWrap Then h = Math.Max(h, g.MeasureString(ds(row)(c.MapName).ToString, _TextFont, c.Width, sf).Height)
                Next
                ' As in Draw: the outermost changed level and those inside it take a footer and a
                ' heading (the first row headings only), the last row every footer; they go with
                ' the row, and the first row of a page stays on it.
                Dim changed As Integer = ChangedGroup(ds, row)
                ' Example with two levels and RowHeight 6: row 0 adds 2 headings, 12; a later row
                ' that changes only the inner level adds 1 × 2, also 12; a last row with no change
                ' adds its 2 footers, again 12. With no groups the extra is 0.
                Dim extra As Single = _RowHeight * ((RowGroups.Count - changed) * If(row = 0, 1, 2) + If(row = ds.Count - 1, RowGroups.Count, 0))
                ' When a row does not fit, the page count goes up and y restarts below the header,
                ' and the row is counted on the new page.
                If y > head AndAlso y + extra + h > _rectangle.Height Then pages += 1 : y = head
                y += extra + h
            Next
            Return pages
        End Function

        ''' <summary>
        ''' A change at one level closes and reopens every level inside it, so this is the outermost
        ''' group level whose value differs from the row before (0 for the first row), or
        ''' RowGroups.Count when none does.
        ''' </summary>
        Private Function ChangedGroup(ByVal ds As DataView, ByVal row As Integer) As Integer
            Dim changed As Integer = RowGroups.Count
            For i As Integer = RowGroups.Count - 1 To 0 Step -1
                ' Walking from the innermost level outward, the last match wins, so the smallest
                ' changed index is kept. Example: rows (A, 1) then (A, 2) give 1; (A, 2) then (B,
                ' 2) give 0.
                If row = 0 OrElse ds(row)(RowGroups(i).MapName) <> ds(row - 1)(RowGroups(i).MapName) Then changed = i
            Next
            Return changed
        End Function

        ''' <summary>
        ''' Paints a preview without data for the designer: the same header as Draw, one heading row
        ''' per group, as many empty ruled rows as fit, and one footer row per group with a label
        ''' for each statistic under its column. Only the columns and groups are needed, not the
        ''' report or its data.
        ''' </summary>
        Public Overrides Sub DesignDraw(ByVal g As Graphics)

            If Columns.Count = 0 Then
                g.DrawRectangle(Pens.Black, Me._rectangle.Left, Me._rectangle.Top, Me._rectangle.Width, Me._rectangle.Height)
                Return
            End If

            Dim x As Single = Me._rectangle.Left
            Dim y As Single = Me._rectangle.Top

            Dim LineWidth As Single = UnitConvert.PointToMM(Me._BorderWidth)

            Dim pen As New Pen(Me._FontColor, LineWidth)
            Dim sf As New StringFormat
            Dim rect As New RectangleF(0, 0, 0, 0)

            Dim i As Integer

            '绘制表头上部横线段
            g.DrawLine(pen, x - LineWidth / 2, y, x + Me.Width + LineWidth / 2, y)
            g.DrawLine(pen, x, y, x, y + Me._HeadHeight)

            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center

            Dim HeadGroupWidth As Single = 0
            Dim HasHeadGroups As Boolean = False

            For i = 0 To Columns.Count - 1
                '如果表头列组名为空，不画表头，只画边界。否则画表头和边界
                If Columns(i).HeadGroupName = "" Then
                    x += Columns(i).Width
                    g.DrawLine(pen, x, y, x, y + Me._HeadHeight)
                Else
                    HasHeadGroups = True
                    HeadGroupWidth = HeadGroupWidth + Columns(i).Width

                    If i = Columns.Count - 1 Then
                        x += Columns(i).Width
                        g.DrawLine(pen, x, y, x, y + Me._HeadHeight)
                        If Columns(i).HeadGroupName <> "" Then
                            rect.X = x - HeadGroupWidth
                            rect.Y = y
                            rect.Width = HeadGroupWidth
                            rect.Height = Me._HeadHeight
                            g.DrawString(Columns(i).HeadGroupName, Me._TextFont, Brushes.Black, rect, sf)
                        End If
                    Else
                        If Columns(i).HeadGroupName <> Columns(i + 1).HeadGroupName Then
                            x += Columns(i).Width
                            g.DrawLine(pen, x, y, x, y + Me._HeadHeight)

                            rect.X = x - HeadGroupWidth
                            rect.Y = y
                            rect.Width = HeadGroupWidth
                            rect.Height = Me._HeadHeight
                            g.DrawString(Columns(i).HeadGroupName, Me._TextFont, Brushes.Black, rect, sf)

                            HeadGroupWidth = 0
                        Else
                            x += Columns(i).Width
                        End If
                    End If

                End If
            Next

            x = Me._rectangle.Left

            If HasHeadGroups Then
                y += Me._HeadHeight
                g.DrawLine(pen, x, y, x, y + Me._HeadHeight)
            End If

            For i = 0 To Columns.Count - 1
                x += Columns(i).Width
                g.DrawLine(pen, x, y, x, y + Me._HeadHeight)

                rect.X = x - Columns(i).Width
                rect.Width = Columns(i).Width

                If (HasHeadGroups And Columns(i).HeadGroupName = "") Then
                    rect.Height = Me._HeadHeight * 2
                    rect.Y = y - Me._HeadHeight
                Else
                    rect.Height = Me._HeadHeight
                    rect.Y = y
                End If

                g.DrawString(Columns(i).HeadText, Me._TextFont, Brushes.Black, rect, sf)

                If Not Columns(i).HeadGroupName Is Nothing Then
                    If Columns(i).HeadGroupName <> "" Then
                        g.DrawLine(pen, x - Columns(i).Width, y, x, y)
                    End If
                End If
            Next

            x = Me._rectangle.Left
            y += Me._HeadHeight

            '绘制表头下部横线段
            g.DrawLine(pen, x - LineWidth / 2, y, x + Me.Width + LineWidth / 2, y)

            sf.Alignment = StringAlignment.Near
            sf.LineAlignment = StringAlignment.Near

            ' tHeadHeight is the height of the header just drawn, one band or two.
            Dim tHeadHeight As Single = Me.HeadHeight
            If HasHeadGroups Then tHeadHeight += Me.HeadHeight

            ' Example: Height 100 and HeadHeight 6 with group names in the header give (100 − 12)
            ' / 6 = 14.67, which Fix cuts to 14; two groups then keep 4 rows for headings and
            ' footers, leaving 10. A negative result draws no empty rows.
            Dim rowcount As Integer = CInt(Fix((_rectangle.Height - tHeadHeight) / RowHeight))

            rowcount -= Me.RowGroups.Count * 2

            Dim group, groupcolumn As Integer
            Dim row, column As Integer
            For group = 0 To RowGroups.Count - 1
                ' Each heading is a bordered full-width box holding a fixed label and the level's
                ' MapName, indented three spaces per level.
                g.DrawRectangle(pen, x, y, _rectangle.Width, _RowHeight)
                Dim indent As String = ""
                For i = 0 To group - 1
                    indent += "   "
                Next
                g.DrawString(indent + "组：" + Me.RowGroups(group).MapName, Me._TextFont, Brushes.Black, New RectangleF(x, y, _rectangle.Width, _RowHeight), sf)
                y += _RowHeight
            Next

            ' Empty rows with column dividers only; no cell text is drawn.
            For row = 0 To rowcount - 1
                g.DrawLine(pen, x, y, x, y + Me.RowHeight)
                For column = 0 To Columns.Count - 1
                    x += Columns(column).Width
                    g.DrawLine(pen, x, y, x, y + Me.RowHeight)
                    rect.X = x - Columns(column).Width
                    rect.Y = y
                    rect.Width = Columns(column).Width
                    rect.Height = Me.RowHeight
                    sf.Alignment = Columns(column).RowAlignment
                    sf.LineAlignment = Columns(column).RowLineAlignment
                Next
                x = Me._rectangle.Left
                y = y + Me.RowHeight
                g.DrawLine(pen, x - LineWidth / 2, y, x + Me.Width + LineWidth / 2, y)
            Next

            Dim groupStartX As Single = _rectangle.X

            ' Footers come innermost first, as in Draw. Each stat column gets a fixed label for
            ' its statistic type, in the column with the same MapName.
            For group = Me.RowGroups.Count - 1 To 0 Step -1
                g.DrawRectangle(pen, x, y, _rectangle.Width, _RowHeight)
                For groupcolumn = 0 To RowGroups(group).StatColumns.Count - 1
                    ' groupStartX restarts at the left edge for each stat column and moves on by
                    ' every column width, matched or not, so the label lands at the matching
                    ' column's left edge.
                    groupStartX = _rectangle.X
                    For column = 0 To Columns.Count - 1
                        If Columns(column).MapName = RowGroups(group).StatColumns(groupcolumn).MapName Then
                            Select Case RowGroups(group).StatColumns(groupcolumn).StatType
                                Case TableRowGroupStatType.Sum
                                    g.DrawString("组合计", Me._TextFont, Brushes.Black, New RectangleF(groupStartX, y, Columns(column).Width, _RowHeight), sf)
                                Case TableRowGroupStatType.Average
                                    g.DrawString("组平均", Me._TextFont, Brushes.Black, New RectangleF(groupStartX, y, Columns(column).Width, _RowHeight), sf)
                                Case TableRowGroupStatType.Percentage
                                    g.DrawString("组百分比", Me._TextFont, Brushes.Black, New RectangleF(groupStartX, y, Columns(column).Width, _RowHeight), sf)
                            End Select
                        End If
                        groupStartX += Columns(column).Width
                    Next
                Next

                y = y + _RowHeight
            Next
            pen.Dispose()
            sf.Dispose()
        End Sub

        ''' <summary>
        ''' Replaces position and size as given, without normalizing, so the width or height may be
        ''' negative until Normalize runs.
        ''' </summary>
        Protected Sub SetRectangle(ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single)
            _rectangle.X = x
            _rectangle.Y = y
            _rectangle.Width = width
            _rectangle.Height = height
        End Sub

        ''' <summary>
        ''' Handles run clockwise from the top-left corner: 1, 3, 5 and 7 are the corners, and 2, 4,
        ''' 6 and 8 are the midpoints of the top, right, bottom and left sides. Any other number
        ''' gives the top-left corner. Example: rectangle (10, 10, 40, 20) puts handle 4 at (50,
        ''' 20).
        ''' </summary>
        Public Overrides Function GetHandle(ByVal handleNumber As Integer) As PointF
            ' Override
            ' Return the location of this handle.
            Dim cx As Single = _rectangle.X + _rectangle.Width / 2
            Dim cy As Single = _rectangle.Y + _rectangle.Height / 2
            Dim x As Single = _rectangle.X
            Dim y As Single = _rectangle.Y

            Select Case handleNumber
                Case 1
                    x = _rectangle.X
                    y = _rectangle.Y
                Case 2
                    x = cx
                    y = _rectangle.Y
                Case 3
                    x = _rectangle.Right
                    y = _rectangle.Y
                Case 4
                    x = _rectangle.Right
                    y = cy
                Case 5
                    x = _rectangle.Right
                    y = _rectangle.Bottom
                Case 6
                    x = cx
                    y = _rectangle.Bottom
                Case 7
                    x = _rectangle.X
                    y = _rectangle.Bottom
                Case 8
                    x = _rectangle.X
                    y = cy
            End Select

            Return New PointF(x, y)
        End Function

        ''' <summary>
        ''' Handles are tested before the body, and only while the object is selected, so a handle
        ''' lying inside the rectangle wins over the body; the first handle whose rectangle contains
        ''' the point is returned.
        ''' </summary>
        Public Overrides Function HitTest(ByVal pointf As PointF) As Integer
            ' Override
            ' Return values:
            ' -1 Not found
            ' 0 In Object
            ' 1-8 Handle Number

            Debug.WriteLine("Text.HitTest TestPoint:" + pointf.X.ToString + " " + pointf.Y.ToString)

            If Selected Then
                Dim i As Integer
                For i = 1 To HandleCount
                    If GetHandleRectangle(i).Contains(pointf) Then Return i
                Next
            End If

            If PointInObject(pointf) Then
                Debug.WriteLine("Text.HitTest Point In Object:" + pointf.X.ToString + " " + pointf.Y.ToString)
                Return 0
            End If

            Return -1
        End Function

        ''' <summary>
        ''' RectangleF.Contains leaves out the right and bottom edges and finds nothing inside a
        ''' rectangle with negative size.
        ''' </summary>
        Protected Overrides Function PointInObject(ByVal pointf As PointF) As Boolean
            ' Override
            ' Return True if the point is in the object

            Return _rectangle.Contains(pointf)
        End Function

        ''' <summary>
        ''' The cursors follow the handle positions of GetHandle: diagonal arrows on the corners,
        ''' vertical arrows on the top and bottom midpoints, horizontal arrows on the side
        ''' midpoints, and the default cursor for any other number.
        ''' </summary>
        Public Overrides Function GetHandleCursor(ByVal handleNumber As Integer) As System.Windows.Forms.Cursor
            ' Override
            ' Return the cursor for this handle.
            Select Case handleNumber
                Case 1
                    Return System.Windows.Forms.Cursors.SizeNWSE
                Case 2
                    Return System.Windows.Forms.Cursors.SizeNS
                Case 3
                    Return System.Windows.Forms.Cursors.SizeNESW
                Case 4
                    Return System.Windows.Forms.Cursors.SizeWE
                Case 5
                    Return System.Windows.Forms.Cursors.SizeNWSE
                Case 6
                    Return System.Windows.Forms.Cursors.SizeNS
                Case 7
                    Return System.Windows.Forms.Cursors.SizeNESW
                Case 8
                    Return System.Windows.Forms.Cursors.SizeWE
                Case Else
                    Return System.Windows.Forms.Cursors.Default
            End Select
        End Function

        ''' <summary>
        ''' Each handle moves only the edges it sits on, and the other edges stay put. Dragging past
        ''' the opposite edge leaves a negative size that Normalize turns round. Example: rectangle
        ''' (10, 10, 50, 20) with handle 4 moved to x = 5 gets width −5, and Normalize makes it (5,
        ''' 10, 5, 20).
        ''' </summary>
        Public Overrides Sub MoveHandleTo(ByVal pointf As System.Drawing.PointF, ByVal handleNumber As Integer)
            ' Override
            ' Move this handle to the given point.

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

        Public Overrides Function IntersectsWith(ByVal rectanglef As System.Drawing.RectangleF) As Boolean
            ' Override
            ' Return True if the object intersects the indicated rectangle.
            Return _rectangle.IntersectsWith(rectanglef)
        End Function

        ''' <summary>
        ''' Shifts the position only; size, columns and groups are unchanged.
        ''' </summary>
        Public Overrides Sub Move(ByVal deltaX As Single, ByVal deltaY As Single)
            ' Override
            ' Move the object.
            _rectangle.X += deltaX
            _rectangle.Y += deltaY
        End Sub

        Public Overrides Sub Normalize()
            ' Override
            ' Make the width and height positive.
            _rectangle = GetNormalizedRectangle(_rectangle)
        End Sub

        ''' <summary>
        ''' Swaps coordinates so that the first pair becomes the top-left corner. Example: (30, 5)
        ''' and (10, 25) give X 10, Y 5, width 20 and height 20.
        ''' </summary>
        Public Shared Function GetNormalizedRectangle(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single) As RectangleF
            ' Return a normalized RectangleF.
            Dim X As Single

            If x2 < x1 Then
                X = x2
                x2 = x1
                x1 = X
            End If
            If y2 < y1 Then
                X = y2
                y2 = y1
                y1 = X
            End If

            Return New RectangleF(x1, y1, x2 - x1, y2 - y1)
        End Function

        Public Shared Function GetNormalizedRectangle(ByVal p1 As PointF, ByVal p2 As PointF) As RectangleF
            ' Return a normalized RectangleF.
            Return GetNormalizedRectangle(p1.X, p1.Y, p2.X, p2.Y)
        End Function

        ''' <summary>
        ''' Converts to corner form first, so a rectangle with negative width or height comes back
        ''' with its corners swapped.
        ''' </summary>
        Public Shared Function GetNormalizedRectangle(ByVal r As RectangleF) As RectangleF
            ' Return a normalized RectangleF.
            Return GetNormalizedRectangle(r.X, r.Y, r.X + r.Width, r.Y + r.Height)
        End Function

        ''' <summary>
        ''' Builds a separate table with the same settings, cloned columns and cloned groups, and
        ''' the same Report. The new table gets its own font from the constructor and starts paging
        ''' at row 0. Width is set here but recomputed from the cloned columns as each one is added,
        ''' and each add also links the column clone to the new table.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim NewTable As New Table
            Dim i As Integer
            NewTable.Name = Me.Name
            NewTable.MapName = Me.MapName
            NewTable._rectangle.X = Me._rectangle.X
            NewTable._rectangle.Y = Me._rectangle.Y
            NewTable.Width = Me.Width
            NewTable.Height = Me.Height
            NewTable.BorderWidth = Me.BorderWidth
            NewTable.BorderColor = Me.BorderColor
            NewTable.HeadHeight = Me.HeadHeight
            NewTable.RowHeight = Me.RowHeight
            NewTable.AutoFillBlankRow = Me.AutoFillBlankRow
            NewTable.Report = Me.Report

            Dim TempColumn As TableColumn
            For i = 0 To Me.Columns.Count - 1
                TempColumn = Me.Columns.Item(i).Clone
                NewTable.Columns.Add(TempColumn)
            Next

            Dim TempRowGroup As TableRowGroup
            For i = 0 To Me.RowGroups.Count - 1
                TempRowGroup = Me.RowGroups.Item(i).Clone
                NewTable.RowGroups.Add(TempRowGroup)
            Next

            Return NewTable
        End Function
    End Class

End Namespace
