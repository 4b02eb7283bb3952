Imports System.IO
Imports BraraVo.ReportObjects

Public Class ReportFormTests

    <Fact>
    Public Sub ProgramStartLoadsSampleStyle()
        Using f As New TestControls.ReportForm
            f.Show()
            ' The sample style holds one text and one table. The table is mapped to a data table
            ' of 61 rows.
            Assert.Equal(2, f.FR.ReportObjects.Count)
            Assert.Single(f.FR.ReportObjects.OfType(Of Text)())
            Dim t As Table = f.FR.ReportObjects.OfType(Of Table)().Single()
            Assert.Equal("用户", t.MapName)
            Assert.Equal(5, t.Columns.Count)
            Assert.Equal(61, f.FR.DataSource.Tables("用户").Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub StyleRoundTripKeepsObjectsAndPage()
        Dim file As String = Path.GetTempFileName()
        Using r As New MelleLio
            ' The sample style is read from a file under the test's base directory.
            r.StyleXmlFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "c:", "aa.xml")
            r.PageSetting.Landscape = True
            r.PageSetting.Margins.Left = 55
            ' The file that is written carries the page settings as well as the objects.
            r.OutputXmlFile(file)

            Using r2 As New MelleLio
                ' Loading the written file back gives the same page settings, objects, table
                ' column order and width.
                r2.StyleXmlFile = file
                Assert.True(r2.PageSetting.Landscape)
                Assert.Equal(55, r2.PageSetting.Margins.Left)
                Assert.Equal(827, r2.PageSetting.PaperSize.Width)
                Assert.Equal(2, r2.ReportObjects.Count)
                Assert.Equal("用户成绩表", r2.ReportObjects.OfType(Of Text)().Single().Content)
                Dim t As Table = r2.ReportObjects.OfType(Of Table)().Single()
                Assert.Equal({"姓名", "住址", "科目", "成绩", "学期"}, Enumerable.Range(0, 5).Select(Function(i) t.Columns(i).MapName).ToArray())
                Assert.Equal(180.0F, t.Width)
            End Using
        End Using
        ' The temporary file is deleted after both reports are disposed.
        IO.File.Delete(file)
    End Sub
End Class
