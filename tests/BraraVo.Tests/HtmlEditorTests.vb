Imports System.IO

''' <summary>
''' TestHTMLEditor: the HTML editor's body and toolbar, its image gallery, and the OutlookBar.
''' </summary>
Public Class HtmlEditorTests

    Private Shared Sub WaitFor(ByVal done As Func(Of Boolean))
        Dim sw As Stopwatch = Stopwatch.StartNew()
        ' The loop keeps pumping messages for up to ten seconds so background loading and UI
        ' updates can finish. On timeout it returns quietly, and the following assertion fails
        ' instead.
        Do Until done() OrElse sw.ElapsedMilliseconds > 10000
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>
    ''' Presses OK on the next modal dialog (colour or font) once it is open.
    ''' </summary>
    Private Shared Sub PressOkOnDialog()
        ' This is a Windows Forms timer. Its Tick still arrives while a modal dialog runs its own
        ' message loop, and that is why it must be started before the click that opens the dialog.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               ' The open forms are copied first because pressing OK closes a form
                               ' and changes the collection.
                               For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                   If f.Modal Then
                                       ' The timer is disposed before the press, so each call
                                       ' handles one dialog only. The test therefore arms it again
                                       ' before each click.
                                       t.Dispose()
                                       ' If the dialog has no OK button, FindOk returns Nothing
                                       ' and PerformClick throws.
                                       FindOk(f).PerformClick()
                                   End If
                               Next
                           End Sub
        t.Start()
    End Sub

    ''' <summary>
    ''' The search is depth first and returns the first button whose text is exactly "OK".
    ''' </summary>
    Private Shared Function FindOk(ByVal c As Control) As Button
        For Each k As Control In c.Controls
            If TypeOf k Is Button AndAlso k.Text = "OK" Then Return CType(k, Button)
            Dim b As Button = FindOk(k)
            If b IsNot Nothing Then Return b
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The program's form, its gallery list holding two local pictures (IDs 1 and 2) in place of the
    ''' sample http addresses.
    ''' </summary>
    Private Shared Function NewForm() As TestControls.TestHTMLEditor
        Dim f As New TestControls.TestHTMLEditor
        f.Show()
        ' The sample entries are removed, so every gallery picture comes from a local file.
        f.MshtmlEditor1.DBImageList.Clear()
        For id As Integer = 1 To 2
            ' Each entry gets a fresh 8 by 6 picture, with IDs 1 and 2.
            f.MshtmlEditor1.DBImageList.Add(New DBImage(id, "图" & id, NewPicture(), "8*6", 100))
        Next
        Return f
    End Function

    Private Shared Function NewPicture() As String
        ' GetTempFileName creates an empty file. Saving the PNG overwrites it.
        Dim file As String = Path.GetTempFileName()
        Using b As New Bitmap(8, 6)
            b.Save(file, Imaging.ImageFormat.Png)
        End Using
        Return file
    End Function

    Private Shared Function OpenGallery(ByVal f As TestControls.TestHTMLEditor) As ImageGallery
        Click(f.MshtmlEditor1.ToolStripButton8)
        Dim g As ImageGallery = f.MshtmlEditor1._imgGallery
        ' Pictures load in the background, so the helper waits until the panel holds one picture
        ' per list entry.
        WaitFor(Function() g.ImagePanel.Controls.Count = f.MshtmlEditor1.DBImageList.Count)
        Return g
    End Function

    ''' <summary>
    ''' Calls a control's protected On... method as a click does (Mono's ToolStripItem.PerformClick
    ''' raises no ItemClicked, and a PictureBox has no PerformClick).
    ''' </summary>
    Private Shared Sub Raise(ByVal c As Control, ByVal method As String, ByVal e As EventArgs)
        ' The method is looked up on the control's own type, so the handler of the actual strip or
        ' picture box runs.
        c.GetType().GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {e})
    End Sub

    Private Shared Sub Click(ByVal item As ToolStripItem)
        ' The ItemClicked handler of the owning strip receives the item, as a real click would
        ' deliver it.
        Raise(item.Owner, "OnItemClicked", New ToolStripItemClickedEventArgs(item))
    End Sub

    Private Shared Sub ClickPicture(ByVal g As ImageGallery, ByVal index As Integer)
        ' The panel's pictures follow the order of DBImageList, so index 1 is the second image.
        Raise(g.ImagePanel.Controls(index), "OnClick", EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub SetHtmlBodyThenGetHtmlBodyGivesBodyBack()
        Using f As New TestControls.TestHTMLEditor
            f.Show()
            f.MshtmlEditor1.SetHtmlBody("<p>你好 <b>world</b></p>")
            ' The body comes back exactly as it was set, with its non-ASCII text and markup
            ' unchanged.
            Assert.Equal("<p>你好 <b>world</b></p>", f.MshtmlEditor1.GetHtmlBody())
        End Using
    End Sub

    <Fact>
    Public Sub ToolbarCommandsReachEditor()
        Using f As New TestControls.TestHTMLEditor
            f.Show()
            Dim ed As MshtmlEditor = f.MshtmlEditor1
            For Each b As ToolStripButton In {ed.ToolStripButton1, ed.ToolStripButton2, ed.ToolStripButton3, ed.ToolStripButton4, ed.ToolStripButton5, ed.ToolStripButton13, ed.ToolStripButton14, ed.ToolStripButton15, ed.ToolStripButton16}
                Click(b)
            Next
            ' One of the nine buttons prints instead of issuing a command, so eight commands are
            ' recorded in click order and one print is counted.
            Assert.Equal({"cut", "copy", "paste", "undo", "redo", "bold", "italic", "underline"}, ed.Editor.Document.Commands)
            Assert.Equal(1, ed.Editor.Prints)
        End Using
    End Sub

    <Fact>
    Public Sub ColourAndFontDialogsSetSelection()
        Using f As New TestControls.TestHTMLEditor
            f.Show()
            Dim ed As MshtmlEditor = f.MshtmlEditor1
            PressOkOnDialog()
            Click(ed.ToolStripButton11)
            PressOkOnDialog()
            Click(ed.ToolStripButton12)
            PressOkOnDialog()
            Click(ed.ToolStripButton6)
            ' Pressing OK on each dialog's first choice leaves black in both colours, and a font
            ' is set.
            Assert.Equal(Color.Black.ToArgb(), ed.Editor.SelectionForeColor.ToArgb())
            Assert.Equal(Color.Black.ToArgb(), ed.Editor.SelectionBackColor.ToArgb())
            Assert.NotNull(ed.Editor.SelectionFont)
        End Using
    End Sub

    <Fact>
    Public Sub InsertImageOpensOneGalleryWhoseInsertPutsImgIntoBody()
        Using f As TestControls.TestHTMLEditor = NewForm()
            Dim raised As Integer = 0
            AddHandler f.MshtmlEditor1.InsertImageEvent, Sub() raised += 1
            Dim g As ImageGallery = OpenGallery(f)
            ' Opening the gallery raises InsertImageEvent once.
            Assert.Equal(1, raised)
            Assert.True(g.Visible)
            ' Each picture's Tag is the matching DBImage from the list, in the same order.
            Assert.Equal(f.MshtmlEditor1.DBImageList, g.ImagePanel.Controls.Cast(Of PictureBox)().Select(Function(p) CType(p.Tag, DBImage)))

            ClickPicture(g, 1)
            Assert.Equal("图2", g.SelectedPicTB.Text)
            ' The picture's original width and height, 8 and 6, are shown as text.
            Assert.Equal("8", g.OrWidthTB.Text)
            Assert.Equal("6", g.OrHeightTB.Text)
            ' Button4 inserts the chosen picture and hides the gallery.
            g.Button4.PerformClick()
            Assert.False(g.Visible)
            ' The body then holds only an img tag pointing at that entry's ImageUrl.
            Assert.Equal("<img src=""" & f.MshtmlEditor1.DBImageList(1).ImageUrl & """>", f.MshtmlEditor1.GetHtmlBody())

            ' The next click shows the same gallery again and tells the host once more.
            Click(f.MshtmlEditor1.ToolStripButton8)
            ' The editor keeps the hidden gallery and shows the same instance again.
            Assert.Same(g, f.MshtmlEditor1._imgGallery)
            Assert.True(g.Visible)
            Assert.Equal(2, raised)
            ' The gallery is disposed directly by the test.
            g.Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub GalleryTellsWhyAPictureDidNotLoad()
        Using f As TestControls.TestHTMLEditor = NewForm()
            ' The entry inserted at index 1 points at a file that does not exist.
            f.MshtmlEditor1.DBImageList.Insert(1, New DBImage(9, "无", "/tmp/无此图.png", "8*6", 100))
            Click(f.MshtmlEditor1.ToolStripButton8)
            Dim g As ImageGallery = f.MshtmlEditor1._imgGallery
            ' The wait ends once loading has finished and the info label no longer shows its
            ' starting text.
            WaitFor(Function() Not g.BackWorker.IsBusy AndAlso g.Info.Text <> "提示信息")
            ' The message names the missing file.
            Assert.Contains("无此图.png", g.Info.Text)
            ' Only one picture is shown: the one before the missing file loads, and the one after
            ' it does not.
            Assert.Equal(1, g.ImagePanel.Controls.Count)
            g.Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub GalleryUploadAndDeleteRaiseEditorEvents()
        Using f As TestControls.TestHTMLEditor = NewForm()
            Dim uploaded As New List(Of String)
            Dim deleted As New List(Of Integer)
            AddHandler f.MshtmlEditor1.UploadImageEvent, Sub(name) uploaded.Add(name)
            AddHandler f.MshtmlEditor1.DeleteImageEvent, Sub(id) deleted.Add(id)
            Dim g As ImageGallery = OpenGallery(f)

            ' Nothing chosen: neither button asks the host.
            g.Button1.PerformClick()
            ' With no path typed and no picture chosen, neither Button1 nor Button2 raises an
            ' event.
            g.Button2.PerformClick()
            Assert.Empty(uploaded)
            Assert.Empty(deleted)

            g.TextBox1.Text = "/tmp/新图.png"
            ' Button1 passes the typed path to UploadImageEvent.
            g.Button1.PerformClick()
            ClickPicture(g, 1)
            ' Button2 passes the ID of the selected picture, 2 for the second entry.
            g.Button2.PerformClick()
            Assert.Equal({"/tmp/新图.png"}, uploaded)
            Assert.Equal({2}, deleted)
            ' Asking is all: the picture stays until the host calls DeleteImage.
            Assert.Equal(2, g.ImagePanel.Controls.Count)
            g.Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub AddNewImageAndDeleteImageUpdateListAndOpenGallery()
        Using f As TestControls.TestHTMLEditor = NewForm()
            Dim ed As MshtmlEditor = f.MshtmlEditor1
            Dim g As ImageGallery = OpenGallery(f)
            ' AddNewImage adds the entry to the list and to the open gallery's panel.
            ed.AddNewImage(New DBImage(3, "图3", NewPicture(), "8*6", 100))
            Assert.Equal({1, 2, 3}, ed.DBImageList.Select(Function(i) i.ID))
            Assert.Equal({1, 2, 3}, g.ImagePanel.Controls.Cast(Of PictureBox)().Select(Function(p) CType(p.Tag, DBImage).ID))

            ' DeleteImage removes the entry from both the list and the open gallery.
            ed.DeleteImage(2)
            Assert.Equal({1, 3}, ed.DBImageList.Select(Function(i) i.ID))
            Assert.Equal({1, 3}, g.ImagePanel.Controls.Cast(Of PictureBox)().Select(Function(p) CType(p.Tag, DBImage).ID))
            g.Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub DeleteImageRemovesOnlyFirstWithThatIdAndNeedsNoGallery()
        ' The program's two sample images both have ID 1.
        Using f As New TestControls.TestHTMLEditor
            f.Show()
            Dim ed As MshtmlEditor = f.MshtmlEditor1
            ' Only the first entry with ID 1 is removed, leaving the second sample.
            ed.DeleteImage(1)
            Assert.Equal({"测试图片2"}, ed.DBImageList.Select(Function(i) i.Name))
            ' An unknown ID leaves the list as it was.
            ed.DeleteImage(7)
            Assert.Single(ed.DBImageList)
            ed.AddNewImage(New DBImage(7, "图7", "x.png", "1*1", 1))
            Assert.Equal(2, ed.DBImageList.Count)
            ' Neither call creates a gallery.
            Assert.Null(ed._imgGallery)
        End Using
    End Sub

    <Fact>
    Public Sub ClosingGalleryDropsItHidingKeepsIt()
        Using f As TestControls.TestHTMLEditor = NewForm()
            Dim g As ImageGallery = OpenGallery(f)
            ' Button3 hides the gallery, and the editor keeps it.
            g.Button3.PerformClick()
            Assert.False(g.Visible)
            Assert.Same(g, f.MshtmlEditor1._imgGallery)

            Click(f.MshtmlEditor1.ToolStripButton8)
            ' Closing the gallery, unlike hiding it, makes the editor drop its reference.
            g.Close()
            Assert.Null(f.MshtmlEditor1._imgGallery)
            Dim g2 As ImageGallery = OpenGallery(f)
            Assert.NotSame(g, g2)
            ' The new gallery loads both pictures again from the list.
            Assert.Equal(2, g2.ImagePanel.Controls.Count)
            g2.Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub OutlookBarShowsFirstCategoryAndSwitchesOnHeaderClick()
        Using f As New TestControls.TestHTMLEditor
            f.Show()
            Dim bar As OutlookBar = f.OutlookBar1
            ' The bar holds one panel for the items of the selected category and one header button
            ' per category.
            Dim body As FlowLayoutPanel = bar.Controls.OfType(Of FlowLayoutPanel)().Single()
            Dim headers As List(Of Button) = bar.Controls.OfType(Of Button)().ToList()
            Assert.Equal({"日常工作", "邮件管理"}, headers.Select(Function(h) h.Text))
            Assert.Equal({"工作任务", "文档库"}, body.Controls.Cast(Of Label)().Select(Function(l) l.Text))
            Assert.Equal({0, 1}, body.Controls.Cast(Of Label)().Select(Function(l) l.ImageIndex))
            ' A header below the selected category docks to the bottom.
            Assert.Equal(DockStyle.Bottom, headers(1).Dock)

            headers(1).PerformClick()
            ' Clicking a header makes its category the selected one and refills the item panel.
            Assert.Equal("邮件管理", bar.SelectedCategory.Text)
            Assert.Equal({"收件箱", "发件箱"}, body.Controls.Cast(Of Label)().Select(Function(l) l.Text))
            ' Item image indexes continue across categories: the second category uses 2 and 3.
            Assert.Equal({2, 3}, body.Controls.Cast(Of Label)().Select(Function(l) l.ImageIndex))
            Assert.Same(f.ImageList1, body.Controls.Cast(Of Label)().First().ImageList)
            ' The newly selected header docks to the top, under the first one.
            Assert.Equal(DockStyle.Top, headers(1).Dock)
            Assert.True(headers(1).Top > headers(0).Top)

            headers(0).PerformClick()
            Assert.Equal("日常工作", bar.SelectedCategory.Text)
            ' Selecting the first category again sends the second header back to the bottom.
            Assert.Equal(DockStyle.Bottom, headers(1).Dock)
        End Using
    End Sub
End Class
