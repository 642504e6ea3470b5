' Stand-in for the MSHTML interop (Microsoft.mshtml) interfaces IHTMLDocument2 and IHTMLElement, with
' the members the program calls. Documents and elements of System.Windows.Forms.WebBrowser are
' adapted to them by HtmlDocumentAdapter and HtmlElementAdapter.
Namespace mshtml

    Public Interface IHTMLElement
        Sub click()
        Sub setAttribute(ByVal strAttributeName As String, ByVal AttributeValue As Object, ByVal lFlags As Integer)
        Function getAttribute(ByVal strAttributeName As String, ByVal lFlags As Integer) As Object
        Sub scrollIntoView(ByVal varargStart As Object)
        Property innerHTML() As String
        Property outerHTML() As String
    End Interface

    Public Interface IHTMLDocument2
        Function open(ByVal url As String, ByVal name As Object, ByVal features As Object, ByVal replace As Object) As Object
        Sub write(ByVal text As String)
        Sub close()
        ReadOnly Property body() As IHTMLElement
    End Interface

    ''' <summary>An IHTMLDocument2 over a WinForms HtmlDocument (open, write, close rewrite the page).</summary>
    Public Class HtmlDocumentAdapter
        Implements IHTMLDocument2

        Private ReadOnly _document As HtmlDocument

        Public Sub New(ByVal document As HtmlDocument)
            _document = document
        End Sub

        Public Function open(ByVal url As String, ByVal name As Object, ByVal features As Object, ByVal replace As Object) As Object Implements IHTMLDocument2.open
            ' Only replace is passed on, and url, name and features are ignored. In MSHTML, an
            ' open call with name and features opens a new window rather than rewriting this
            ' document.
            Return _document.OpenNew(replace IsNot Nothing AndAlso CBool(replace))
        End Function

        Public Sub write(ByVal text As String) Implements IHTMLDocument2.write
            _document.Write(text)
        End Sub

        ' HtmlDocument has no close; a written document is complete as it stands.
        Public Sub close() Implements IHTMLDocument2.close
        End Sub

        Public ReadOnly Property body() As IHTMLElement Implements IHTMLDocument2.body
            Get
                If _document.Body Is Nothing Then Return Nothing
                Return New HtmlElementAdapter(_document.Body)
            End Get
        End Property

        Public Function getElementById(ByVal id As String) As IHTMLElement
            Dim element As HtmlElement = _document.GetElementById(id)
            If element Is Nothing Then Return Nothing
            Return New HtmlElementAdapter(element)
        End Function
    End Class

    ''' <summary>An IHTMLElement over a WinForms HtmlElement.</summary>
    Public Class HtmlElementAdapter
        Implements IHTMLElement

        Private ReadOnly _element As HtmlElement

        Public Sub New(ByVal element As HtmlElement)
            _element = element
        End Sub

        Public Sub click() Implements IHTMLElement.click
            _element.InvokeMember("click")
        End Sub

        Public Sub setAttribute(ByVal strAttributeName As String, ByVal AttributeValue As Object, ByVal lFlags As Integer) Implements IHTMLElement.setAttribute
            ' lFlags is ignored here and in getAttribute below. In MSHTML it sets whether the
            ' attribute name matches case-sensitively and, for getAttribute, whether the value
            ' comes back as a string or as a full URL.
            _element.SetAttribute(strAttributeName, CStr(AttributeValue))
        End Sub

        Public Function getAttribute(ByVal strAttributeName As String, ByVal lFlags As Integer) As Object Implements IHTMLElement.getAttribute
            Return _element.GetAttribute(strAttributeName)
        End Function

        Public Sub scrollIntoView(ByVal varargStart As Object) Implements IHTMLElement.scrollIntoView
            _element.ScrollIntoView(varargStart Is Nothing OrElse CBool(varargStart))
        End Sub

        Public Property innerHTML() As String Implements IHTMLElement.innerHTML
            Get
                Return _element.InnerHtml
            End Get
            Set(ByVal value As String)
                _element.InnerHtml = value
            End Set
        End Property

        Public Property outerHTML() As String Implements IHTMLElement.outerHTML
            Get
                Return _element.OuterHtml
            End Get
            Set(ByVal value As String)
                _element.OuterHtml = value
            End Set
        End Property
    End Class

End Namespace
