''' <summary>
''' A text box (TextBox1) with a drop button for a tree the host shows: the button raises
''' DroppedDown, the host calls OnSelectedItem when a node is taken. Delete in the text box clears
''' the value and raises ClearValue.
''' </summary>
Public Class DropDownTreeList
    Inherits UserControl

    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents Button1 As Button

    Public Event SelectedChanged(ByVal sender As DropDownTreeList)
    Public Event DroppedDown(ByVal sender As DropDownTreeList)
    Public Event ClearValue(ByVal sender As DropDownTreeList)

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

    Private _Dropped As Boolean = False
    ''' <summary>
    ''' Setting True opens the tree (raises DroppedDown).
    ''' </summary>
    Public Property Dropped() As Boolean
        Get
            Return _Dropped
        End Get
        Set(ByVal value As Boolean)
            _Dropped = value
            If value Then RaiseEvent DroppedDown(Me)
        End Set
    End Property

    ''' <summary>
    ''' Called when a node has been taken: the tree closes and SelectedChanged is raised.
    ''' </summary>
    Public Overridable Sub OnSelectedItem()
        _Dropped = False
        RaiseEvent SelectedChanged(Me)
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        ' The typing goes on in TextBox1.
        TextBox1.Focus()
        Dropped = Not _Dropped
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
