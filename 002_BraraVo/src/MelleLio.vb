' Report control built on the print preview: it holds the report objects, the DataSet they draw
' from and the page settings of an internal print document, which it also shows as its preview
' document. Setting StyleXmlFile loads a style file at once into page settings and a fresh object
' list, and OutputXmlFile writes the same layout back. Printing and preview both run through
' PrintPage, which draws the objects on each page and asks for another page while any of them
' reports more to draw, counting pages in CurrentPage.
Imports BraraVo.ReportObjects
Imports System.Xml
Imports System.Data

Public Class MelleLio
    Inherits System.Windows.Forms.PrintPreviewControl
#Region "报表属性定义"
    Private _DataSource As DataSet
    Private _StyleXML As XmlDocument
    Private _StyleXmlFile As String
#Region "属性相关原始属性的重载"
    ''' <summary>
    ''' Inside a getter, assigning to the property's name sets the return value, so the field is
    ''' returned, with an empty DataSet made the first time it is read while unset.
    ''' </summary>
    Public Shadows Property DataSource As DataSet
        Get
            If _DataSource Is Nothing Then _DataSource = New DataSet
            DataSource = _DataSource
        End Get
        Set(ByVal Value As DataSet)
            _DataSource = Value
        End Set
    End Property
    Public Property StyleXML As System.Xml.XmlDocument
        Get
            Return _StyleXML
        End Get
        Set(ByVal Value As System.Xml.XmlDocument)
            _StyleXML = Value
        End Set
    End Property
    ''' <summary>
    ''' Setting the path loads the file at once, replacing page settings and report objects; an
    ''' empty path or an unreadable file leaves them unchanged.
    ''' </summary>
    Public Property StyleXmlFile() As String
        Get
            Return _StyleXmlFile
        End Get
        Set(ByVal Value As String)
            _StyleXmlFile = Value
            InputXmlFile()
        End Set
    End Property
    ''' <summary>
    ''' These are the print document's own default settings, so changes here reach both printing and
    ''' preview.
    ''' </summary>
    Public Shadows Property PageSetting() As System.Drawing.Printing.PageSettings
        Get
            Return _PrintDocument.DefaultPageSettings
        End Get
        Set(ByVal Value As System.Drawing.Printing.PageSettings)
            ' As on the .NET Framework, Nothing gives new default page settings.
            If Value Is Nothing Then Value = New System.Drawing.Printing.PageSettings
            _PrintDocument.DefaultPageSettings = Value
        End Set
    End Property
#End Region
    ''' <summary>
    ''' Owned by this control; its item order is the order in which objects are loaded, saved and
    ''' drawn.
    ''' </summary>
    Public ReportObjects As New ReportObjectCollection(Me)
    Public ReportParameters As New Hashtable
    ''' <summary>
    ''' Largest table page count, renewed by CalAllPages on every printed page.
    ''' </summary>
    Public Pages As Integer = 0
    ''' <summary>
    ''' Zero-based index of the page being printed; PrintPage advances it, and BeginPrint and
    ''' RefreshReport reset it.
    ''' </summary>
    Dim CurrentPage As Integer = 0
    Dim HasCalPages As Boolean = False
#End Region
#Region "打印相关变量"
    Private _PrintDocument As New System.Drawing.Printing.PrintDocument()
#End Region
#Region "打印事件声明"
    Public Sub New()
        MyBase.New()
        AddHandler _PrintDocument.PrintPage, AddressOf PrintPage
        ' Every print or preview run counts its pages from the first.
        AddHandler _PrintDocument.BeginPrint, Sub() CurrentPage = 0
        ' Mono's preview leaves its own controller on the document, so that printing and the
        ' preview dialogs would draw into it. As on the .NET Framework, the document gets its
        ' first controller back once a run is over (posted, as the run still ends through it).
        Dim Controller As System.Drawing.Printing.PrintController = _PrintDocument.PrintController
        AddHandler _PrintDocument.EndPrint, Sub() If IsHandleCreated Then BeginInvoke(New MethodInvoker(Sub() _PrintDocument.PrintController = Controller))
        ' Handing the document to the base preview control makes the preview render through
        ' PrintPage as well.
        Me.Document = _PrintDocument
    End Sub
#End Region
#Region "XML文件样式输入输出处理"
    Public Sub InputXmlFile()
        InputStyle()
    End Sub
    Public Sub OutputXmlFile(ByVal FileName As String)
        OutputStyle(FileName)
    End Sub
    Private Sub InputStyle()
        ' A Nothing string compares equal to the empty string here, so an unset path exits too.
        If _StyleXmlFile = Nothing Or _StyleXmlFile = "" Then Exit Sub
        If _StyleXML Is Nothing Then
            _StyleXML = New XmlDocument
        Else
            _StyleXML.RemoveAll()
        End If
        ' With no resolver, Load does not fetch external DTDs or entities the file refers to.
        _StyleXML.XmlResolver = Nothing
        ' A file that cannot be read or parsed ends the load quietly: the document is already
        ' emptied, but objects and page settings keep their old values.
        Try
            _StyleXML.Load(_StyleXmlFile)
        Catch ex As Exception
            Exit Sub
        End Try
        ' From here the file must follow the layout OutputStyle writes; the XmlNode indexer yields
        ' Nothing for a missing element, so its InnerText throws after the objects were cleared.
        ReportObjects.Clear()
        ' Page Setting
        PageSetting.PaperSize = New Printing.PaperSize( _
            _StyleXML("MelleLio")("PageSetting")("PaperKind").InnerText, _
            CInt(_StyleXML("MelleLio")("PageSetting")("PaperWidth").InnerText), _
            CInt(_StyleXML("MelleLio")("PageSetting")("PaperHeight").InnerText))
        ' PaperKind becomes the new size's name and the sizes are hundredths of an inch; LandScape
        ' and the margins must be text CBool and CInt accept, such as True and 100.
        PageSetting.Landscape = CBool(_StyleXML("MelleLio")("PageSetting")("LandScape").InnerText)
        PageSetting.Margins.Left = CInt(_StyleXML("MelleLio")("PageSetting")("MarginsLeft").InnerText)
        PageSetting.Margins.Top = CInt(_StyleXML("MelleLio")("PageSetting")("MarginsTop").InnerText)
        PageSetting.Margins.Right = CInt(_StyleXML("MelleLio")("PageSetting")("MarginsRight").InnerText)
        PageSetting.Margins.Bottom = CInt(_StyleXML("MelleLio")("PageSetting")("MarginsBottom").InnerText)

        ' InputReportObjects
        Dim Element As XmlElement
        ' PageBody's children become report objects in document order; Text and Table build their
        ' state from the element, while Line, PageNumber and unknown names add nothing.
        For Each Element In _StyleXML("MelleLio")("PageBody").ChildNodes
            Select Case Element.Name
                Case "Text"
                    Dim Text As New Text
                    Text.InputStyle(Element)
                    ReportObjects.Add(Text)
                Case "Line"
                Case "Table"
                    Dim Table As New Table
                    Table.InputStyle(Element)
                    ReportObjects.Add(Table)
                Case "PageNumber"
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds the document from scratch on each call, so nothing of a loaded file survives; the
    ''' gb2312 declaration also sets the encoding in which Save writes the file.
    ''' </summary>
    Private Sub OutputStyle(ByVal FileName As String)
        If _StyleXML Is Nothing Then
            _StyleXML = New XmlDocument
        Else
            _StyleXML.RemoveAll()
        End If
        _StyleXML.LoadXml("<?xml version='1.0' encoding='gb2312'?><MelleLio></MelleLio>")
        Dim Element As XmlNode

        ' Page Setting
        Dim PageSettingNode As XmlNode = _StyleXML.CreateNode(XmlNodeType.Element, "PageSetting", "")
        _StyleXML("MelleLio").AppendChild(PageSettingNode)

        Element = _StyleXML.CreateNode(XmlNodeType.Element, "LandScape", "")
        Element.InnerText = PageSetting.Landscape.ToString
        PageSettingNode.AppendChild(Element)

        Element = _StyleXML.CreateNode(XmlNodeType.Element, "PaperKind", "")
        Element.InnerText = PageSetting.PaperSize.Kind.ToString
        PageSettingNode.AppendChild(Element)

        Element = _StyleXML.CreateNode(XmlNodeType.Element, "PaperWidth", "")
        Element.InnerText = PageSetting.PaperSize.Width.ToString
        PageSettingNode.AppendChild(Element)

        Element = _StyleXML.CreateNode(XmlNodeType.Element, "PaperHeight", "")
        Element.InnerText = PageSetting.PaperSize.Height.ToString
        PageSettingNode.AppendChild(Element)

        Element = _StyleXML.CreateNode(XmlNodeType.Element, "MarginsLeft", "")
        Element.InnerText = PageSetting.Margins.Left.ToString
        PageSettingNode.AppendChild(Element)

        Element = _StyleXML.CreateNode(XmlNodeType.Element, "MarginsTop", "")
        Element.InnerText = PageSetting.Margins.Top.ToString
        PageSettingNode.AppendChild(Element)

        Element = _StyleXML.CreateNode(XmlNodeType.Element, "MarginsRight", "")
        Element.InnerText = PageSetting.Margins.Right.ToString
        PageSettingNode.AppendChild(Element)

        Element = _StyleXML.CreateNode(XmlNodeType.Element, "MarginsBottom", "")
        Element.InnerText = PageSetting.Margins.Bottom.ToString
        PageSettingNode.AppendChild(Element)

        ' PageBody
        Dim PageBodyNode As XmlNode = _StyleXML.CreateNode(XmlNodeType.Element, "PageBody", "")
        _StyleXML("MelleLio").AppendChild(PageBodyNode)

        ' ChildNodes
        Dim Item As ReportObject
        For Each Item In ReportObjects
            ' Each object becomes an element named after its runtime type, e.g. Text or Table, the
            ' names InputStyle turns back into objects; the object fills in the element itself.
            Element = _StyleXML.CreateNode(XmlNodeType.Element, Item.GetType.Name, "")
            Item.OutputStyle(Element)
            PageBodyNode.AppendChild(Element)
        Next
        _StyleXML.Save(FileName)
    End Sub
    ''' <summary>
    ''' Takes the printer's paper size whose name matches PaperKind; the loop does not stop at a
    ''' match, so the last one wins, and with none a size named Custom is built from PaperWidth and
    ''' PaperHeight.
    ''' </summary>
    Private Sub SettingPrinter(ByVal ps As XmlNode)
        _PrintDocument.DefaultPageSettings.Landscape = Boolean.Parse(ps("LandScape").InnerText)
        Dim PaperName As String = ps("PaperKind").InnerText
        Dim hasPaper As Boolean = False
        For Each p As System.Drawing.Printing.PaperSize In _PrintDocument.PrinterSettings.PaperSizes
            If PaperName = p.PaperName Then
                _PrintDocument.DefaultPageSettings.PaperSize = p
                hasPaper = True
            End If
        Next
        If hasPaper = False Then
            _PrintDocument.DefaultPageSettings.PaperSize = New Printing.PaperSize("Custom", Integer.Parse(ps("PaperWidth").InnerText), Integer.Parse(ps("PaperHeight").InnerText))
        End If
    End Sub
#End Region
#Region "报表输出到打印（预览）处理部分"
    Public Sub PrintReport()
        ' Printing runs through the same PrintPage handler as the preview.
        _PrintDocument.Print()
    End Sub
    Public Sub RefreshReport()
        ' Counts pages from the first again and renders the preview anew from the current report
        ' objects and data.
        CurrentPage = 0
        HasCalPages = False
        InvalidatePreview()
    End Sub
    Private Sub PrintPage(ByVal s As Object, ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
        ' Returning here leaves HasMorePages False, so a report with no objects ends after one
        ' empty page.
        If ReportObjects.Count = 0 Then Exit Sub
        Dim g As Graphics = ev.Graphics

        ' 改变默认的绘图单位
        g.PageUnit = System.Drawing.GraphicsUnit.Millimeter

        Dim HasMorePages As Boolean = False
        ' The page count is renewed on each page with this run's graphics, which table measurement
        ' needs.
        CalAllPages(g)

        Dim hasprintinfo As Boolean = False
        For Each reportobject As ReportObject In ReportObjects
            ' A table is drawn on its own pages only, so one that has ended does not start over
            ' on the pages of a longer table.
            If reportobject.GetType Is GetType(ReportObjects.Table) AndAlso CurrentPage >= CType(reportobject, ReportObjects.Table).CalTablePages(g) Then Continue For
            ' Objects other than tables are drawn on every page. Draw returns True while an object
            ' has more to print, and any True asks for another page. E.g. with tables of 3 and 1
            ' pages, on page index 1 only the longer table is drawn.
            hasprintinfo = reportobject.Draw(g)
            If hasprintinfo = True Then
                HasMorePages = True
            End If
        Next
        ' The index advances only when another page follows.
        If HasMorePages Then CurrentPage += 1
        ev.HasMorePages = HasMorePages
    End Sub
    ''' <summary>
    ''' Pages becomes the largest page count of any table, or 1 with none; e.g. tables of 2 and 5
    ''' pages give 5.
    ''' </summary>
    Private Sub CalAllPages(ByVal g As Graphics)
        Dim max As Integer = 1
        Dim tablepages As Integer
        Dim intElement As Integer
        For intElement = 0 To ReportObjects.Count - 1
            If ReportObjects(intElement).GetType Is GetType(ReportObjects.Table) Then
                tablepages = CType(ReportObjects(intElement), ReportObjects.Table).CalTablePages(g)
                If tablepages > max Then max = tablepages
            End If
        Next
        Pages = max
    End Sub
    ''' <summary>
    ''' Works out how many pages a table's data rows fill from attributes of its style element;
    ''' returns 0 while no DataSet is set.
    ''' </summary>
    Private Function CalTablePages(ByVal g As Graphics, ByVal element As XmlNode) As Integer
        If _DataSource Is Nothing Then Return 0

        Dim datatable As DataTable

        ' get Table Information
        Dim tablerows As Integer = 0
        Dim fontsize As Single
        Dim fontname As String
        Dim borderwidth As Single = UnitConvert.PointToMM(Single.Parse(element.Attributes("BorderWidth").InnerText))
        Dim gridSpace As Single = Single.Parse(element.Attributes("GridSpace").InnerText)
        Dim tw As Single = element.Attributes("Width").InnerText
        Dim th As Single = element.Attributes("Height").InnerText
        Dim x As Single = Single.Parse(element.Attributes("X").InnerText)
        Dim y As Single = Single.Parse(element.Attributes("Y").InnerText)
        Dim cx, cy As Single

        cx = x
        cy = y
        Dim MapName As String = element.Attributes("MapName").InnerText
        Dim HasCross As Boolean = element.Attributes("IsCross").InnerText
        fontname = element.Attributes("FontName").InnerText
        fontsize = element.Attributes("FontSize").InnerText
        Dim tablefont As New Font(fontname, fontsize, FontStyle.Regular, GraphicsUnit.Point)
        Dim RowHeight As Single = tablefont.GetHeight(g)
        datatable = _DataSource.Tables(MapName)

        Dim RowAllHeight As Single
        ' One row takes the font height in g's page unit, the grid space above and below, and one
        ' border width, the latter converted from points to millimeters.
        RowAllHeight = RowHeight + gridSpace * 2 + borderwidth
        Dim rows As Integer = _DataSource.Tables(MapName).Rows.Count

        ' One row fewer than fit in the table height is used for data. E.g. Height 100, border 0.5
        ' and a row of 9.5 give Fix(99.5 / 9.5) - 1 = 9 rows per page; 20 rows then give 2 full
        ' pages plus one for the remaining 2, so 3.
        Dim AllTableRows As Integer = Fix((th - borderwidth) / RowAllHeight) - 1
        tablerows = Fix(rows / AllTableRows)

        ' tablerows为分页数，不为整数的要在分页数上加1
        If rows Mod AllTableRows > 0 Then tablerows += 1

        tablefont.Dispose()
        Return tablerows
    End Function
#End Region
End Class
