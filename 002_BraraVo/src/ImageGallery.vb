''' <summary>
''' Shows the editor's image list as clickable 90x90 thumbnails in a panel. A background worker
''' builds each box and reports it to the UI thread, which adds it to the panel, sets its tooltip
''' and attaches the click handler. Clicking a thumbnail makes it the single selection, marked by a
''' 3D border, and fills in the width, height and name boxes. The selection is then passed to the
''' editor, either to be deleted by ID or to have its URL inserted into the body. AddNewImage and
''' DeleteImage add a single thumbnail or remove one by ID. Editor must be assigned before the form
''' loads.
''' </summary>
Public Class ImageGallery
    Friend Editor As MshtmlEditor
    Friend SelectedPicBox As PictureBox
    ''' <summary>
    ''' 装载图片
    ''' </summary>
    Private Sub ImageGallery_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ImagePanel.Controls.Clear()

        '装载图片
        LoadBar.Minimum = 0
        ' The worker reports i + 1 for each image, so with 3 images it reports 1, 2 and 3, and the
        ' bar is full after the last one.
        LoadBar.Maximum = Editor.DBImageList.Count
        BackWorker.RunWorkerAsync()
    End Sub
    ''' <summary>
    ''' 关闭页面
    ''' </summary>
    Private Sub ImageGallery_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Editor._imgGallery = Nothing
    End Sub
    ''' <summary>
    ''' 装载图片
    ''' </summary>
    Private Sub BackWorker_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackWorker.DoWork
        For i As Integer = 0 To Editor.DBImageList.Count - 1
            Dim img As DBImage = Editor.DBImageList.Item(i)
            '创建图片
            Dim pic As New PictureBox
            pic.Tag = img
            pic.Width = 90
            pic.Height = 90
            pic.BorderStyle = BorderStyle.FixedSingle
            ' Load reads the image synchronously, so images are fetched one after another on the
            ' worker thread.
            pic.Load(img.ImageUrl)
            pic.SizeMode = PictureBoxSizeMode.Zoom
            ' The box is handed to ProgressChanged, which adds it to the panel and sets its tooltip,
            ' rather than this being done here on the worker thread.
            BackWorker.ReportProgress(i + 1, pic)
        Next
    End Sub

    Private Sub BackWorker_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackWorker.ProgressChanged
        ' ProgressPercentage holds a running count rather than a percentage, which matches the
        ' Maximum set in Load.
        LoadBar.Value = e.ProgressPercentage
        Dim pic As PictureBox = CType(e.UserState, PictureBox)
        ImagePanel.Controls.Add(pic)
        ToolTip1.SetToolTip(pic, CType(pic.Tag, DBImage).Name)
        ' Every thumbnail shares ImgClick, which tells the boxes apart by sender.
        AddHandler pic.Click, AddressOf ImgClick
    End Sub
    ''' <summary>
    ''' 完成后事件
    ''' </summary>
    Private Sub BackWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackWorker.RunWorkerCompleted
        LoadBar.Visible = False
        ' An image that fails to load ends the loading; its error is shown in the status bar.
        If e.Error IsNot Nothing Then Info.Text = e.Error.Message
    End Sub
    ''' <summary>
    ''' 选择图片
    ''' </summary>
    Private Sub ImgClick(ByVal sender As Object, ByVal e As System.EventArgs)
        '还原前一个选中的图片
        If SelectedPicBox IsNot Nothing Then
            ' Resetting the previous box keeps at most one thumbnail showing the 3D border.
            SelectedPicBox.BorderStyle = BorderStyle.FixedSingle
        End If
        Dim Pic As PictureBox = CType(sender, PictureBox)
        '设置当前图片的边框样式
        Pic.BorderStyle = BorderStyle.Fixed3D
        SelectedPicBox = Pic
        Dim img As DBImage = CType(Pic.Tag, DBImage)
        ' Dimensions is split as "width*height", so "640*480" gives 640 and 480. A value without
        ' '*' throws when index 1 is read.
        OrWidthTB.Text = img.Dimensions.Split("*"c)(0)
        OrHeightTB.Text = img.Dimensions.Split("*"c)(1)
        SelectedPicTB.Text = img.Name

    End Sub
    ''' <summary>
    ''' 浏览图片
    ''' </summary>
    Private Sub BrowserBT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowserBT.Click
        Dim ofd As New OpenFileDialog
        ofd.Multiselect = False
        If ofd.ShowDialog = Windows.Forms.DialogResult.OK Then
            TextBox1.Text = ofd.FileName
        End If
    End Sub
    ''' <summary>
    ''' 上传图片
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' In VB, comparing a string with Nothing is also true for "", so an empty path returns
        ' here.
        If TextBox1.Text = Nothing Then
            Return
        End If
        Editor.OnUploadFile(TextBox1.Text)
    End Sub

    ''' <summary>
    ''' 删除图片
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If SelectedPicBox Is Nothing Then
            Return
        End If
        '取得选中的图片
        Dim img As DBImage = CType(SelectedPicBox.Tag, DBImage)
        ' Only the deletion request is sent here. The thumbnail stays in the panel until
        ' DeleteImage is called with this ID.
        Editor.OnDeleteFile(img.ID)
    End Sub
    ''' <summary>
    ''' 关闭浏览
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Hiding does not raise FormClosing, so the form, its thumbnails and the editor's
        ' reference to it are all kept.
        Me.Visible = False
    End Sub
    ''' <summary>
    ''' 选择当前图片
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If SelectedPicBox Is Nothing Then
            Return
        End If
        Dim img As DBImage = CType(SelectedPicBox.Tag, DBImage)
        ' Only the image URL is passed to the editor, not the image data.
        Editor.InsertImageToBody(img.ImageUrl)
        '关闭
        Me.Visible = False
    End Sub
    ''' <summary>
    ''' 添加新图片
    ''' </summary>
    ''' <param name="img">新图片</param>
    Friend Sub AddNewImage(ByVal img As DBImage)
        '创建图片
        Dim pic As New PictureBox
        pic.Tag = img
        pic.Width = 90
        pic.Height = 90
        pic.BorderStyle = BorderStyle.FixedSingle
        ' This builds the box the same way as DoWork, but on the caller's thread, so it is added
        ' to the panel directly.
        pic.Load(img.ImageUrl)
        pic.SizeMode = PictureBoxSizeMode.Zoom
        ImagePanel.Controls.Add(pic)
        ToolTip1.SetToolTip(pic, img.Name)
        AddHandler pic.Click, AddressOf ImgClick
    End Sub
    ''' <summary>
    ''' 删除图片
    ''' </summary>
    ''' <param name="ImageID">图片ID</param>
    Friend Sub DeleteImage(ByVal ImageID As Integer)
        ' Every control in the panel is cast to a PictureBox tagged with a DBImage. Returning
        ' after the first match removes only one box when IDs repeat, and the loop stops before it
        ' moves on through the shortened collection.
        For i As Integer = 0 To ImagePanel.Controls.Count - 1
            Dim pic As PictureBox = CType(ImagePanel.Controls(i), PictureBox)
            Dim img As DBImage = CType(pic.Tag, DBImage)
            If img.ID = ImageID Then
                ImagePanel.Controls.Remove(pic)
                pic.Dispose()
                Return
            End If
        Next
    End Sub
End Class
