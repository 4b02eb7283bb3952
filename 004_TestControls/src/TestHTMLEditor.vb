' On load, starts an asynchronous picture download, adds two image entries to the editor's
' DBImageList, and fills the OutlookBar with two categories of two buttons each. CalculateUri
' turns a string into a Uri and falls back to treating it as a local file path.
Imports BraraVo
Public Class TestHTMLEditor

    Private Sub TestHTMLEditor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' LoadAsync returns at once, so the form keeps loading and the picture shows when the
        ' download finishes.
        PictureBox1.LoadAsync("http://localhost/sample/filehandler.ashx?ID=17")

        MshtmlEditor1.DBImageList.Add(New DBImage(1, "测试图片", "http://localhost/sample/images/NewsImages/kaiye.jpg", "16*16", 124))
        MshtmlEditor1.DBImageList.Add(New DBImage(1, "测试图片2", "http://www.sample.example/images/NewsImages/kaiye.jpg", "16*16", 124))

        ' This must be set so that button ImageIndex values 0 to 3 pick images from ImageList1.
        OutlookBar1.ImageList = ImageList1
        Dim cate As OutlookBarCategory
        Dim btn As OutlookBarButton
        ' cate and btn are reused, but each New makes a fresh object, so items already added stay
        ' unchanged.
        cate = New OutlookBarCategory
        cate.Text = "日常工作"
        btn = New OutlookBarButton
        btn.Text = "工作任务"
        btn.ImageIndex = 0
        cate.Buttons.Add(btn)
        btn = New OutlookBarButton
        btn.Text = "文档库"
        btn.ImageIndex = 1
        cate.Buttons.Add(btn)
        OutlookBar1.Categories.Add(cate)

        cate = New OutlookBarCategory
        cate.Text = "邮件管理"
        btn = New OutlookBarButton
        btn.Text = "收件箱"
        btn.ImageIndex = 2
        cate.Buttons.Add(btn)
        btn = New OutlookBarButton
        btn.Text = "发件箱"
        btn.ImageIndex = 3
        cate.Buttons.Add(btn)
        OutlookBar1.Categories.Add(cate)


    End Sub

    Private Function CalculateUri(ByVal _path As String) As Uri

        Dim _uri As Uri
        Try
            _uri = New Uri(_path)
        Catch ex As UriFormatException
            ' May be a local path has been given
            _path = System.IO.Path.GetFullPath(_path)
            _uri = New Uri(_path)
        End Try
        Return _uri
    End Function
End Class
