' Fills FR on load with a style file path, two named parameters and a DataSet of one generated
' table, then lets buttons drive it. Buttons step Zoom and StartPage, refresh, print, show a print
' dialog or preview on FR's Document, or open a BraraVo.ReportDesigner on FR; the preview and
' designer are created per click and disposed after closing.
Imports BraraVo
Imports System.Drawing.Printing

Public Class ReportForm

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

    End Sub

    Private Sub ReportForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.FR.BackColor = Color.SteelBlue
        Me.FR.StyleXmlFile = "c:\aa.xml"
        Me.FR.ReportParameters.Add("参数1", 122323.5)
        Me.FR.ReportParameters.Add("参数2", Now)

        Dim table As New DataTable("用户")
        table.Columns.Add(New DataColumn("姓名", GetType(String)))
        table.Columns.Add(New DataColumn("住址", GetType(String)))
        table.Columns.Add(New DataColumn("科目", GetType(String)))
        ' Rows pass the score as i.ToString, so this Double column converts it, for example "7" to
        ' 7.0.
        table.Columns.Add(New DataColumn("成绩", GetType(Double)))
        table.Columns.Add(New DataColumn("学期", GetType(String)))
        Dim i As Integer
        ' 0 To 60 is inclusive, giving 61 rows. Subject cycles via i Mod 4 and term via i Mod 3,
        ' so i = 7 gives 科目3 and 学期1.
        For i = 0 To 60
            ' Rows with i = 0, 3, ..., 60, 21 in all, get a long address, and each of them has
            ' term 0.
            If i Mod 3 = 0 Then
                table.Rows.Add(New Object() {"人员" & i.ToString, "住址112314124121241251251254125125151" & i.ToString, "科目" & (i Mod 4).ToString, i.ToString, (i Mod 3).ToString})
            Else
                table.Rows.Add(New Object() {"人员" & i.ToString, "住址" & i.ToString, "科目" & (i Mod 4).ToString, i.ToString, (i Mod 3).ToString})
            End If
        Next
        Dim dataset As New DataSet
        dataset.Tables.Add(table)
        Me.FR.DataSource = dataset

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.FR.Zoom += 0.25

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Zoom stays at least 0.25: from 0.5 it goes to 0.25, and from 0.25 or 0.1 the result
        ' would be zero or less, so it becomes 0.25.
        If Me.FR.Zoom - 0.25 <= 0 Then
            Me.FR.Zoom = 0.25
        Else
            Me.FR.Zoom -= 0.25
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.FR.AutoZoom = True
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' No upper limit is checked here.
        Me.FR.StartPage += 1
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' StartPage takes no value below zero, so the first page stays where it is.
        If Me.FR.StartPage > 0 Then Me.FR.StartPage -= 1
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Me.FR.RefreshReport()
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Me.PrintDialog1.Document = Me.FR.Document
        Me.PrintDialog1.ShowDialog()
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Me.FR.PrintReport()
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Dim d As New PrintPreviewDialog
        d.Document = Me.FR.Document
        d.ShowDialog()
        d.Dispose()
    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        Dim d As New BraraVo.ReportDesigner
        d.Report = Me.FR
        d.StartPosition = FormStartPosition.CenterParent
        d.ShowDialog()
        d.Dispose()
    End Sub
End Class
