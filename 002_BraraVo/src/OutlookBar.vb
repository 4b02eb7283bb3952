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
    Private _Headers As New List(Of Button)
    Private _Body As New FlowLayoutPanel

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

    Public Sub New()
        _Body.Dock = DockStyle.Fill
        _Body.FlowDirection = FlowDirection.TopDown
        _Body.WrapContents = False
        _Body.AutoScroll = True
        Controls.Add(_Body)
    End Sub

    ''' <summary>
    ''' Makes a header for each category.
    ''' </summary>
    Private Sub Categories_CollectionChanged(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs) Handles _Categories.CollectionChanged
        For Each header As Button In _Headers
            header.Dispose()
        Next
        _Headers.Clear()
        For Each category As OutlookBarCategory In _Categories
            Dim header As New Button
            header.Text = category.Text
            header.Tag = category
            header.Height = 25
            AddHandler header.Click, AddressOf Header_Click
            _Headers.Add(header)
            Controls.Add(header)
        Next
        ShowCategories()
    End Sub

    ''' <summary>
    ''' Puts the headers in place and shows the selected category's buttons.
    ''' </summary>
    Private Sub ShowCategories()
        Dim selected As OutlookBarCategory = _SelectedCategory
        If selected Is Nothing AndAlso _Categories.Count > 0 Then selected = _Categories(0)
        Dim index As Integer = _Categories.IndexOf(selected)
        SuspendLayout()
        ' A docked control later in Controls is placed first: headers up to the selected one stack
        ' from the top, the others from the bottom, and the body (first) fills what is left.
        Dim pos As Integer = 1
        For i As Integer = index To 0 Step -1
            _Headers(i).Dock = DockStyle.Top
            Controls.SetChildIndex(_Headers(i), pos)
            pos += 1
        Next
        For i As Integer = index + 1 To _Headers.Count - 1
            _Headers(i).Dock = DockStyle.Bottom
            Controls.SetChildIndex(_Headers(i), pos)
            pos += 1
        Next
        Do While _Body.Controls.Count > 0
            _Body.Controls(0).Dispose()
        Loop
        If selected IsNot Nothing Then
            For Each b As OutlookBarButton In selected.Buttons
                Dim item As New Label
                item.Text = b.Text
                item.ImageList = _ImageList
                item.ImageIndex = b.ImageIndex
                item.ImageAlign = ContentAlignment.TopCenter
                item.TextAlign = ContentAlignment.BottomCenter
                item.Size = New Size(Width - 8, 40)
                _Body.Controls.Add(item)
            Next
        End If
        ResumeLayout()
    End Sub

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
