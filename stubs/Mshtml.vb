' Stand-in for the mshtml interop types (Internet Explorer's MSHTML, not available here): only the
' members that MshtmlEditor calls, written from its callers. The document keeps its body as HTML text.
Namespace mshtml

    Public Interface IHTMLElement
        Property innerHTML() As String
    End Interface

    Public Interface IHTMLImgElement
        Property src() As String
    End Interface

    Public Interface IHTMLDOMNode
        Function appendChild(ByVal newChild As IHTMLDOMNode) As IHTMLDOMNode
    End Interface

    Public Class HTMLDocument
        Private ReadOnly _body As New HTMLElement("body", Me)
        ' The commands execCommand took, in order.
        Friend ReadOnly Commands As New List(Of String)
        ' Raised when the body changes, so that the editor shows it again.
        Friend Event Changed()

        Public ReadOnly Property body() As IHTMLElement
            Get
                Return _body
            End Get
        End Property

        Public Function createElement(ByVal eTag As String) As IHTMLElement
            Return New HTMLElement(eTag, Me)
        End Function

        Public Function execCommand(ByVal cmdID As String, Optional ByVal showUI As Boolean = False, Optional ByVal value As Object = Nothing) As Boolean
            Commands.Add(cmdID)
            Return True
        End Function

        Friend Sub OnChanged()
            RaiseEvent Changed()
        End Sub
    End Class

    Friend Class HTMLElement
        Implements IHTMLElement, IHTMLImgElement, IHTMLDOMNode

        Private ReadOnly _tag As String
        Private ReadOnly _doc As HTMLDocument
        Private _innerHTML As String = ""
        Private _src As String

        Public Sub New(ByVal tag As String, ByVal doc As HTMLDocument)
            _tag = tag
            _doc = doc
        End Sub

        Public Property innerHTML() As String Implements IHTMLElement.innerHTML
            Get
                Return _innerHTML
            End Get
            Set(ByVal value As String)
                _innerHTML = value
                _doc.OnChanged()
            End Set
        End Property

        Public Property src() As String Implements IHTMLImgElement.src
            Get
                Return _src
            End Get
            Set(ByVal value As String)
                _src = value
            End Set
        End Property

        Public Function appendChild(ByVal newChild As IHTMLDOMNode) As IHTMLDOMNode Implements IHTMLDOMNode.appendChild
            innerHTML &= CType(newChild, HTMLElement).OuterHTML()
            Return newChild
        End Function

        ' Only images are appended, so a child is written as an empty tag with its src.
        Private Function OuterHTML() As String
            Return "<" & _tag & " src=""" & _src & """>"
        End Function
    End Class
End Namespace
