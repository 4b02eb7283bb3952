Namespace VBPowerPack

    ''' <summary>How the top corners of a TaskPane's frames are painted.</summary>
    Public Enum TaskFrameCornerStyle
        Rounded
        Square
    End Enum

    ''' <summary>
    ''' A scrolling panel of TaskFrames. Frames added to TaskFrames stack top-down in their order,
    ''' a margin apart, each as wide as the client area and as high as its own Height; they are laid
    ''' out again whenever the pane or a frame changes size.
    ''' </summary>
    Public Class TaskPane
        Inherits Panel

        Private Const FrameMargin As Integer = 8
        Private _CornerStyle As TaskFrameCornerStyle = TaskFrameCornerStyle.Rounded
        Private _TaskFrames As TaskFrameCollection

        Public Sub New()
            _TaskFrames = New TaskFrameCollection(Me)
            AutoScroll = True
            AutoScrollMargin = New Size(0, FrameMargin)
        End Sub

        Public ReadOnly Property TaskFrames() As TaskFrameCollection
            Get
                Return _TaskFrames
            End Get
        End Property

        Public Property CornerStyle() As TaskFrameCornerStyle
            Get
                Return _CornerStyle
            End Get
            Set(ByVal Value As TaskFrameCornerStyle)
                _CornerStyle = Value
                Invalidate(True)
            End Set
        End Property

        Protected Overrides Sub OnLayout(ByVal levent As LayoutEventArgs)
            ' When the frames overflow, the vertical scroll bar takes its width from them (whether
            ' or not ClientSize has lost it yet; Mono's never does).
            Dim h As Integer = FrameMargin
            For Each f As TaskFrame In _TaskFrames
                h += f.Height + FrameMargin
            Next
            Dim w As Integer = ClientSize.Width
            If h > ClientSize.Height Then w = Math.Min(w, Width - SystemInformation.VerticalScrollBarWidth)
            Dim y As Integer = AutoScrollPosition.Y + FrameMargin
            For Each f As TaskFrame In _TaskFrames
                f.SetBounds(AutoScrollPosition.X, y, w, f.Height)
                y += f.Height + FrameMargin
            Next
            MyBase.OnLayout(levent)
        End Sub
    End Class

    ''' <summary>The frames of a TaskPane, in their order; Add puts a frame in the pane.</summary>
    Public Class TaskFrameCollection
        Inherits CollectionBase
        Private _Pane As TaskPane

        Friend Sub New(ByVal pane As TaskPane)
            _Pane = pane
        End Sub

        Public Sub Add(ByVal frame As TaskFrame)
            List.Add(frame)
            _Pane.Controls.Add(frame)
        End Sub
    End Class

End Namespace
