' Wraps an HTML editing surface with toolbar commands and keeps a list of DBImage records,
' mirrored into an ImageGallery window that is created on first use. Toolbar clicks are matched by
' caption text and sent to editing commands, dialogs or the gallery. Image upload and delete
' requests are only raised as events; the host does the work and then calls AddNewImage or
' DeleteImage to update the list and any open gallery. SetHtmlBody wraps a fragment in a full page
' before loading it, and GetHtmlBody reads back only the body's inner HTML.
Imports mshtml

Public Class MshtmlEditor
    Public Event InsertImageEvent()
    Public Event UploadImageEvent(ByVal FileName As String)
    Public Event DeleteImageEvent(ByVal FileID As Integer)

    Dim _DBImageList As New List(Of DBImage)
    Public ReadOnly Property DBImageList() As List(Of DBImage)
        Get
            Return _DBImageList
        End Get
    End Property
    Friend _imgGallery As ImageGallery
    ''' <summary>
    ''' All three toolstrips share this handler, and it matches on each item's exact Text. If a
    ''' caption is renamed, it matches no branch and its click silently does nothing.
    ''' </summary>
    Private Sub ToolStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked, ToolStrip2.ItemClicked, ToolStrip3.ItemClicked
        Dim caption As String = e.ClickedItem.Text
        If caption = "剪切" Then
            Me.Editor.Document.execCommand("cut", False)
        ElseIf caption = "复制" Then
            Me.Editor.Document.execCommand("copy", False)
        ElseIf caption = "粘贴" Then
            Me.Editor.Document.execCommand("paste", False)
        ElseIf caption = "撤销" Then
            Me.Editor.Document.execCommand("undo", False)
        ElseIf caption = "恢复" Then
            Me.Editor.Document.execCommand("redo", False)
        ElseIf caption = "打印" Then
            Me.Editor.Print(True, String.Empty)
        ElseIf caption = "加粗" Then
            Me.Editor.Document.execCommand("bold", False)
        ElseIf caption = "斜体" Then
            Me.Editor.Document.execCommand("italic", False)
        ElseIf caption = "底杠" Then
            Me.Editor.Document.execCommand("underline", False)
        ElseIf caption = "前景色" Then
            Dim cd As New ColorDialog
            If cd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Me.Editor.SelectionForeColor = cd.Color
            End If
        ElseIf caption = "背景色" Then
            Dim cd As New ColorDialog
            If cd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Me.Editor.SelectionBackColor = cd.Color
            End If
        ElseIf caption = "字体" Then
            Dim fd As New FontDialog
            fd.Font = Me.Editor.SelectionFont
            If fd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Me.Editor.SelectionFont = fd.Font
            End If
        ElseIf caption = "插入图片" Then
            OnInsertImage()
        End If
    End Sub
    ''' <summary>
    ''' The event is raised before the gallery is shown, so host handlers run first. The gallery is
    ''' built once, and later clicks show the same instance again.
    ''' </summary>
    Private Sub OnInsertImage()
        RaiseEvent InsertImageEvent()
        If _imgGallery Is Nothing Then
            Dim ig As New ImageGallery
            ig.Editor = Me
            ig.Show(Me)
            _imgGallery = ig
        Else
            _imgGallery.Show(Me)
        End If
    End Sub

    ''' <summary>
    ''' The image is appended as the last child of body, not at the caret or selection.
    ''' </summary>
    Friend Sub InsertImageToBody(ByVal imgsrc As String)
        Dim img As IHTMLImgElement = Editor.Document.createElement("img")
        img.src = imgsrc
        Dim imgNode As IHTMLDOMNode = img
        Dim bodyNode As IHTMLDOMNode = Editor.Document.body
        bodyNode.appendChild(imgNode)
    End Sub

    Friend Sub OnUploadFile(ByVal FileName As String)
        RaiseEvent UploadImageEvent(FileName)
    End Sub

    ''' <summary>
    ''' This only raises the event. DBImageList keeps the entry until the host calls DeleteImage.
    ''' </summary>
    Friend Sub OnDeleteFile(ByVal FileID As Integer)
        RaiseEvent DeleteImageEvent(FileID)
    End Sub
    Public Sub AddNewImage(ByVal img As DBImage)
        Me.DBImageList.Add(img)
        If _imgGallery IsNot Nothing Then
            _imgGallery.AddNewImage(img)
        End If
    End Sub
    Public Sub DeleteImage(ByVal FileID As Integer)
        ' Only the first entry with a matching ID is removed. Exit For also stops the loop before
        ' it indexes past the shortened list. The gallery is still told to delete even when
        ' nothing matched.
        For i As Integer = 0 To Me.DBImageList.Count - 1
            If Me.DBImageList(i).ID = FileID Then
                Me.DBImageList.Remove(Me.DBImageList(i))
                Exit For
            End If
        Next
        If _imgGallery IsNot Nothing Then
            _imgGallery.DeleteImage(FileID)
        End If
    End Sub
    Public Sub SetHtmlBody(ByVal body As String)
        Dim html As New Text.StringBuilder
        html.Append("<html><head>")
        html.Append("</head>")
        html.Append("<body>")
        html.Append(body)
        html.Append("</body></html>")
        Dim page As String = html.ToString

        ' The UTF-16 preamble bytes are decoded into a string and prepended, so the loaded text
        ' begins with the byte-order mark character.
        Dim buf() As Byte = System.Text.Encoding.Unicode.GetPreamble
        Dim bom As String = System.Text.Encoding.Unicode.GetString(buf, 0, buf.Length)

        Me.Editor.LoadDocument(bom & page)

    End Sub

    ''' <summary>
    ''' Only the body contents are returned, so the html and head wrapper added by SetHtmlBody is
    ''' dropped on a round trip.
    ''' </summary>
    Public Function GetHtmlBody() As String
        Dim doc As HTMLDocument = Me.Editor.Document
        Dim body As IHTMLElement = doc.body
        Return body.innerHTML
    End Function
End Class
