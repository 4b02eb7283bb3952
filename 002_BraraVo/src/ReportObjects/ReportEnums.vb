Namespace ReportObjects

    ''' <summary>
    ''' What a Text shows: its own text, a report parameter, or a "table.column" cell. The names
    ''' are shown in the text dialog and saved in the style XML.
    ''' </summary>
    Public Enum TextType
        文本
        参数
        表格数据
        ' The same "table.column" binding under the name the designer's 绑定表格字段 once used.
        字段 = 表格数据
    End Enum

    ''' <summary>How a group's stat column sums up its rows.</summary>
    Public Enum TableRowGroupStatType
        Sum
        Average
        Percentage
    End Enum

    ''' <summary>How grouped column heads are laid out.</summary>
    Public Enum TableColumnHeadGroupStyle
        Overlap
    End Enum

    ''' <summary>Handle numbers of a report object, as GetHandle counts them.</summary>
    Public Enum [Handles]
        eHandleBR = 5
    End Enum

End Namespace
