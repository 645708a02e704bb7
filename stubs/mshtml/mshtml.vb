' Stand-in for Internet Explorer's MSHTML document object model (the mshtml interop types),
' which only exists on Windows. It declares only the members that the help viewer calls on the
' document of its WebBrowser pages (title, links, text ranges, anchors, example blocks). Mono's
' WebBrowser renders no page and hands out no document, so nothing implements them here: the
' viewer's code that uses them compiles and runs up to the point where a page would be read.
Namespace mshtml

    Public Interface IHTMLElementCollection
        Inherits System.Collections.IEnumerable
    End Interface

    Public Interface IHTMLDocument2
        ReadOnly Property title() As String
        ReadOnly Property body() As IHTMLElement
        ReadOnly Property links() As IHTMLElementCollection
    End Interface

    Public Interface IHTMLDOMNode
        ReadOnly Property nodeName() As String
        ReadOnly Property firstChild() As IHTMLDOMNode
        ReadOnly Property nextSibling() As IHTMLDOMNode
    End Interface

    Public Interface IHTMLElement
        ReadOnly Property parentElement() As IHTMLElement
        Property className() As String
        ReadOnly Property innerText() As String
        Property outerHTML() As String
    End Interface

    Public Interface IHTMLTxtRange
        ReadOnly Property text() As String
        Function duplicate() As IHTMLTxtRange
        Function findText(ByVal [String] As String, ByVal count As Integer, ByVal Flags As Integer) As Boolean
        Sub pasteHTML(ByVal html As String)
        Sub setEndPoint(ByVal how As String, ByVal SourceRange As IHTMLTxtRange)
        Function moveStart(ByVal Unit As String, ByVal Count As Integer) As Integer
    End Interface

    Public Interface IHTMLBodyElement
        Function createTextRange() As IHTMLTxtRange
    End Interface

    Public Interface HTMLAnchorElement
        Inherits IHTMLElement, IHTMLDOMNode
        ReadOnly Property href() As String
        ReadOnly Property hash() As String
        ReadOnly Property nameProp() As String
        ReadOnly Property name() As String
    End Interface

    Public Interface HTMLDivElement
        Inherits IHTMLElement, IHTMLDOMNode
    End Interface

    Public Interface HTMLBlockElement
        Inherits IHTMLElement, IHTMLDOMNode
    End Interface

    ''' <summary>The class behind HTMLDivElement, as a type test asks for it.</summary>
    Public MustInherit Class HTMLDivElementClass
        Implements HTMLDivElement
        Public MustOverride ReadOnly Property parentElement() As IHTMLElement Implements IHTMLElement.parentElement
        Public MustOverride Property className() As String Implements IHTMLElement.className
        Public MustOverride ReadOnly Property innerText() As String Implements IHTMLElement.innerText
        Public MustOverride Property outerHTML() As String Implements IHTMLElement.outerHTML
        Public MustOverride ReadOnly Property nodeName() As String Implements IHTMLDOMNode.nodeName
        Public MustOverride ReadOnly Property firstChild() As IHTMLDOMNode Implements IHTMLDOMNode.firstChild
        Public MustOverride ReadOnly Property nextSibling() As IHTMLDOMNode Implements IHTMLDOMNode.nextSibling
    End Class

End Namespace
