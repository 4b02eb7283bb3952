Imports System.Collections.ObjectModel
Imports System.Collections.Specialized

''' <summary>
''' 侧边栏: a header for each category; the selected category (the first when none is set) shows
''' its buttons with their ImageList images under its header, the headers after it sit at the
''' bottom. A click on a header selects that category.
''' </summary>
Public Class OutlookBar
    Inherits UserControl

    Private _AnimationSpeed As Integer
    Private _ImageList As ImageList
    Private _SelectedCategory As OutlookBarCategory
    Private WithEvents _Categories As New ObservableCollection(Of OutlookBarCategory)

    Public Property AnimationSpeed() As Integer
        Get
            Return _AnimationSpeed
        End Get
        Set(ByVal value As Integer)
            _AnimationSpeed = value
        End Set
    End Property

    Public Property ImageList() As ImageList
        Get
            Return _ImageList
        End Get
        Set(ByVal value As ImageList)
            _ImageList = value
            ShowCategories()
        End Set
    End Property

    Public Property SelectedCategory() As OutlookBarCategory
        Get
            Return _SelectedCategory
        End Get
        Set(ByVal value As OutlookBarCategory)
            _SelectedCategory = value
            ShowCategories()
        End Set
    End Property

    Public ReadOnly Property Categories() As ObservableCollection(Of OutlookBarCategory)
        Get
            Return _Categories
        End Get
    End Property

    Private Sub Categories_CollectionChanged(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs) Handles _Categories.CollectionChanged
        ShowCategories()
    End Sub

    ''' <summary>
    ''' Builds the headers and the selected category's buttons again.
    ''' </summary>
    Private Sub ShowCategories()
        SuspendLayout()
        Do While Controls.Count > 0
            Controls(0).Dispose()
        Loop
        Dim selected As OutlookBarCategory = _SelectedCategory
        If selected Is Nothing AndAlso _Categories.Count > 0 Then selected = _Categories(0)
        Dim index As Integer = _Categories.IndexOf(selected)

        ' A docked control added later is placed first: the body fills what the headers leave,
        ' headers up to the selected one stack from the top, the others from the bottom.
        Dim body As New FlowLayoutPanel
        body.Dock = DockStyle.Fill
        body.FlowDirection = FlowDirection.TopDown
        body.WrapContents = False
        body.AutoScroll = True
        Controls.Add(body)
        If selected IsNot Nothing Then
            For Each b As OutlookBarButton In selected.Buttons
                Dim item As New Label
                item.Text = b.Text
                item.ImageList = _ImageList
                item.ImageIndex = b.ImageIndex
                item.ImageAlign = ContentAlignment.TopCenter
                item.TextAlign = ContentAlignment.BottomCenter
                item.Size = New Size(Width - 8, 40)
                body.Controls.Add(item)
            Next
        End If
        For i As Integer = index To 0 Step -1
            Controls.Add(NewHeader(_Categories(i), DockStyle.Top))
        Next
        For i As Integer = index + 1 To _Categories.Count - 1
            Controls.Add(NewHeader(_Categories(i), DockStyle.Bottom))
        Next
        ResumeLayout()
    End Sub

    Private Function NewHeader(ByVal cate As OutlookBarCategory, ByVal dock As DockStyle) As Button
        Dim header As New Button
        header.Text = cate.Text
        header.Tag = cate
        header.Dock = dock
        header.Height = 25
        AddHandler header.Click, AddressOf Header_Click
        Return header
    End Function

    Private Sub Header_Click(ByVal sender As Object, ByVal e As EventArgs)
        SelectedCategory = CType(CType(sender, Button).Tag, OutlookBarCategory)
    End Sub
End Class

''' <summary>
''' 侧边栏的一个分类: its header text and its buttons.
''' </summary>
Public Class OutlookBarCategory
    Private _Text As String
    Private _Buttons As New List(Of OutlookBarButton)

    Public Property Text() As String
        Get
            Return _Text
        End Get
        Set(ByVal value As String)
            _Text = value
        End Set
    End Property

    Public ReadOnly Property Buttons() As List(Of OutlookBarButton)
        Get
            Return _Buttons
        End Get
    End Property
End Class

''' <summary>
''' 侧边栏分类中的一个按钮: its text and the index of its image in the bar's ImageList.
''' </summary>
Public Class OutlookBarButton
    Private _Text As String
    Private _ImageIndex As Integer = -1

    Public Property Text() As String
        Get
            Return _Text
        End Get
        Set(ByVal value As String)
            _Text = value
        End Set
    End Property

    Public Property ImageIndex() As Integer
        Get
            Return _ImageIndex
        End Get
        Set(ByVal value As Integer)
            _ImageIndex = value
        End Set
    End Property
End Class
