' Builds flow chart nodes in fcp on load: a top-level node added first, then two new nodes added
' as its children.
Imports BraraVo

Public Class TestFlowChart

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

    End Sub

    Private Sub TestFlowChart_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim fc As New FlowChartNode
        fcp.FlowChartNodes.Add(fc)
        Dim c As New FlowChartNode
        fc.ChildNodes.Add(c)
        c = New FlowChartNode
        fc.ChildNodes.Add(c)
    End Sub
End Class
