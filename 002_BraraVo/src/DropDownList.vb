''' <summary>
''' A text box (TextBox1) with a drop button. The list itself belongs to the host: the button
''' raises DroppedDown, the host shows its choices and calls OnSelectedItem when one is taken.
''' Delete in the text box clears the value and raises ClearValue.
''' </summary>
Public Class DropDownList
    Inherits UserControl

    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents Button1 As Button

    Public Event SelectedChanged(ByVal sender As DropDownList)
    Public Event DroppedDown(ByVal sender As DropDownList)
    Public Event ClearValue(ByVal sender As DropDownList)

    Public Sub New()
        TextBox1 = New TextBox
        Button1 = New Button
        Button1.Dock = DockStyle.Right
        Button1.Width = 18
        Button1.TabStop = False
        Button1.Text = "▼"
        TextBox1.Dock = DockStyle.Fill
        Controls.Add(TextBox1)
        Controls.Add(Button1)
        Height = TextBox1.Height
    End Sub

    ''' <summary>The value: TextBox1's text, typed or set by the host.</summary>
    Public Overrides Property Text() As String
        Get
            Return TextBox1.Text
        End Get
        Set(ByVal value As String)
            TextBox1.Text = value
        End Set
    End Property

    Private _AllowDroppedDown As Boolean = True
    ''' <summary>
    ''' While False, opening the list does nothing.
    ''' </summary>
    Public Property AllowDroppedDown() As Boolean
        Get
            Return _AllowDroppedDown
        End Get
        Set(ByVal value As Boolean)
            _AllowDroppedDown = value
        End Set
    End Property

    Private _IsDroppedDown As Boolean = False
    ''' <summary>
    ''' Setting True opens the list (raises DroppedDown) when AllowDroppedDown is True.
    ''' </summary>
    Public Property IsDroppedDown() As Boolean
        Get
            Return _IsDroppedDown
        End Get
        Set(ByVal value As Boolean)
            If value AndAlso Not _AllowDroppedDown Then Exit Property
            _IsDroppedDown = value
            If value Then RaiseEvent DroppedDown(Me)
        End Set
    End Property

    ''' <summary>
    ''' Called when an item of the list has been taken: the list closes and SelectedChanged is raised.
    ''' </summary>
    Public Overridable Sub OnSelectedItem()
        _IsDroppedDown = False
        RaiseEvent SelectedChanged(Me)
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        ' The typing goes on in TextBox1.
        TextBox1.Focus()
        IsDroppedDown = Not _IsDroppedDown
    End Sub

    ''' <summary>
    ''' A key sent to the control itself (a grid hands its editor the key that starts the edit)
    ''' goes on into TextBox1, which takes the focus.
    ''' </summary>
    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        If e.Handled OrElse Char.IsControl(e.KeyChar) Then Exit Sub
        TextBox1.Focus()
        TextBox1.SelectedText = e.KeyChar
        e.Handled = True
    End Sub

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TextBox1.KeyDown
        If e.KeyCode = Keys.Delete Then
            TextBox1.Text = String.Empty
            RaiseEvent ClearValue(Me)
            e.Handled = True
        End If
    End Sub
End Class
