' Stand-in for onlyconnect.HtmlEditor, an editing control over Internet Explorer's MSHTML (no COM or
' Internet Explorer here): only the members that MshtmlEditor and its designer call, written from
' those callers. It keeps a document whose body holds HTML and shows that HTML as text.
Namespace onlyconnect

    Public Enum EncodingType
        Unicode
    End Enum

    Public Class ComposeSettings
        Public Property BackColor() As Color
        Public Property DefaultFont() As Font
        Public Property Enabled() As Boolean
        Public Property ForeColor() As Color
    End Class

    Public Class HtmlEditor
        Inherits Control

        Private WithEvents _document As New mshtml.HTMLDocument
        Private ReadOnly _defaultComposeSettings As New ComposeSettings
        ' The number of times Print was called.
        Friend Prints As Integer

        Public Sub New()
            BackColor = SystemColors.Window
            SetStyle(ControlStyles.ResizeRedraw, True)
        End Sub

        Public ReadOnly Property Document() As mshtml.HTMLDocument
            Get
                Return _document
            End Get
        End Property

        Public ReadOnly Property DefaultComposeSettings() As ComposeSettings
            Get
                Return _defaultComposeSettings
            End Get
        End Property

        Public Property DocumentEncoding() As EncodingType
        Public Property IsDesignMode() As Boolean
        Public Property OpenLinksInNewWindow() As Boolean
        Public Property SelectionAlignment() As HorizontalAlignment
        Public Property SelectionBackColor() As Color
        Public Property SelectionBullets() As Boolean
        Public Property SelectionFont() As Font
        Public Property SelectionForeColor() As Color
        Public Property SelectionNumbering() As Boolean

        ''' <summary>
        ''' Takes a whole page; what stands between its body tags becomes the body.
        ''' </summary>
        Public Sub LoadDocument(ByVal html As String)
            Dim body As String = html
            Dim i As Integer = html.IndexOf("<body", StringComparison.OrdinalIgnoreCase)
            If i >= 0 Then
                i = html.IndexOf(">"c, i) + 1
                Dim j As Integer = html.IndexOf("</body>", i, StringComparison.OrdinalIgnoreCase)
                body = If(j < 0, html.Substring(i), html.Substring(i, j - i))
            End If
            _document.body.innerHTML = body
        End Sub

        Public Sub Print(ByVal showUI As Boolean, ByVal printer As String)
            Prints += 1
        End Sub

        Private Sub _document_Changed() Handles _document.Changed
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            TextRenderer.DrawText(e.Graphics, _document.body.innerHTML, Font, ClientRectangle, ForeColor, TextFormatFlags.WordBreak)
        End Sub
    End Class
End Namespace
